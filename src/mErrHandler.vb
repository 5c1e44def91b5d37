Module mErrHandler
    ''' <summary>
    ''' Tells the user of an error in procedure sProc. The caller goes on and returns its own value.
    ''' </summary>
    Public Sub RaiseErr(ByVal sProc As String, ByVal sMsg As String)
        MsgBox(sMsg, MsgBoxStyle.Exclamation, "Error in " & sProc)
    End Sub
End Module
