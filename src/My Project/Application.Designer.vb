Namespace My
    ' The start: My.Application opens frmLANBENO as the main form.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.LANBENO.frmLANBENO
        End Sub
    End Class
End Namespace
