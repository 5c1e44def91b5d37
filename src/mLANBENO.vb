Module mLANBENO
    ''' <summary>
    ''' An empty string means no open or save folder has been remembered yet.
    ''' </summary>
    Public sOpenDir As String = ""
    Public sSaveDir As String = ""
End Module
