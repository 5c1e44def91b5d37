Module mConsole

    ' Runs executable and pipes any feedback into strings that are passed in by reference.
    ' Writing stdout, stderr into variables
    ' source: http://support.microsoft.com/kb/815620
    Function RunExeAndWait(ByVal sProgFull As String, _
                           ByVal sArg As String, _
                           ByVal sWorkDir As String, _
                           ByVal bGetStdOut As Boolean, _
                           ByVal bGetStdErr As Boolean, _
                           Optional ByRef sOut As String = "", _
                           Optional ByRef sErr As String = "") As Boolean
        Dim p As New Process()
        p.StartInfo.FileName = sProgFull
        p.StartInfo.Arguments = sArg
        p.StartInfo.WorkingDirectory = sWorkDir
        ' UseShellExecute must be False for stdout or stderr redirection to work.
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = bGetStdOut
        p.StartInfo.RedirectStandardError = bGetStdErr
        p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        p.StartInfo.CreateNoWindow = True
        p.Start()
        ' Read before WaitForExit so a full pipe cannot stall the child; stderr is read alongside
        ' stdout, so neither pipe fills while the other is read. Uncaptured sOut and sErr keep
        ' their passed-in values.
        Dim tErr As Threading.Tasks.Task(Of String) = Nothing
        If bGetStdErr = True Then tErr = p.StandardError.ReadToEndAsync
        If bGetStdOut = True Then sOut = p.StandardOutput.ReadToEnd
        If bGetStdErr = True Then sErr = tErr.Result
        p.WaitForExit()
        p.Close()
        ' Always True; a failed start throws instead.
        Return True
    End Function
End Module
