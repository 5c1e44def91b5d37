Module mLANBENO
    ''' <summary>
    ''' An empty string means no open or save folder has been remembered yet.
    ''' </summary>
    Public sOpenDir As String = ""
    Public sSaveDir As String = ""

    ''' <summary>
    ''' Shows dlg with sTitle, a filter of the comma-separated extensions sExt, starting in sDir
    ''' with sFileName. Returns the path that the user picks, and its folder in sDir; "" on cancel,
    ''' with sDir left as it was.
    ''' </summary>
    Public Function GetOpenFileName(ByVal sTitle As String, ByVal sExt As String, ByVal dlg As FileDialog, ByRef sDir As String, ByVal sFileName As String) As String
        dlg.Title = sTitle
        dlg.Filter = sExt & " files|*." & Replace(sExt, ",", ";*.")
        dlg.InitialDirectory = sDir
        dlg.FileName = sFileName
        If dlg.ShowDialog() <> DialogResult.OK Then Return ""
        sDir = IO.Path.GetDirectoryName(dlg.FileName)
        Return dlg.FileName
    End Function

    ''' <summary>
    ''' GetOpenFileName for a SaveFileDialog: the same title, filter, folder and answer.
    ''' </summary>
    Public Function GetSaveFileName(ByVal sTitle As String, ByVal sExt As String, ByVal dlg As FileDialog, ByRef sDir As String, ByVal sFileName As String) As String
        Return GetOpenFileName(sTitle, sExt, dlg, sDir, sFileName)
    End Function
End Module
