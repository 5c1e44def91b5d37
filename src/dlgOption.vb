''' <summary>
''' Modal options dialog for the drag mouse button and the input and output folders. SetOptions
''' seeds the radio choice and shows the form, and Load fills the folder boxes from the shared
''' mLANBENO fields. OK checks that both folders exist, stores them back into mLANBENO, saves them
''' to LANBENO.ini beside the executable and sets mDone. SetOptions then hands the chosen button to
''' its caller only when mDone is set, so Cancel or closing the window changes nothing.
''' </summary>
Public Class dlgOption

    ''' <summary>
    ''' Working copy of the drag-button choice, changed by the radio handlers and copied out only
    ''' after a validated OK.
    ''' </summary>
    Private mDragMouseButtonLeft As Boolean = False
    Private mDone As Boolean = False

    ''' <summary>
    ''' Shows the dialog modally, its drag button set from bDragMouseButtonLeft. Returns True and
    ''' writes bDragMouseButtonLeft only when OK passed validation; on cancel or close the argument
    ''' keeps its value.
    ''' </summary>
    Public Function SetOptions(ByRef bDragMouseButtonLeft As Boolean) As Boolean

        ' Reset so that an OK from an earlier showing of the same instance doesn't count for this
        ' call.
        mDone = False
        If bDragMouseButtonLeft Then rbLeftMouseButton.Checked = True Else rbRightMouseButton.Checked = True
        ' Set after the radio so the value passed in wins over whatever the CheckedChanged
        ' handlers wrote.
        mDragMouseButtonLeft = bDragMouseButtonLeft

        ShowDialog()

        If mDone Then
            bDragMouseButtonLeft = mDragMouseButtonLeft
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click


        ' On failure the dialog stays open with focus on the bad box, so the user can correct it.
        If Not IO.Directory.Exists(txtInDir.Text) Then
            MsgBox("The specified input directory: " & txtInDir.Text & " does not exist.")
            txtInDir.Focus()
            Exit Sub
        End If

        If Not IO.Directory.Exists(txtOutDir.Text) Then
            MsgBox("The specified output directory: " & txtOutDir.Text & " does not exist.")
            txtOutDir.Focus()
            Exit Sub
        End If
        ' The folders are taken only once both exist.
        mLANBENO.sOpenDir = txtInDir.Text
        mLANBENO.sSaveDir = txtOutDir.Text

        Dim s As String
        ' Example text: "OpenDir=C:\In", a newline, then "SaveDir=C:\Out"; the file is rewritten
        ' on each accepted OK.
        s = "OpenDir=" & mLANBENO.sOpenDir & vbNewLine & "SaveDir=" & mLANBENO.sSaveDir
        IO.File.WriteAllText(IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "LANBENO.ini"), s)

        Me.DialogResult = Windows.Forms.DialogResult.OK

        ' Set before Close so SetOptions sees it once ShowDialog returns.
        mDone = True

        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub dlgOption_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        txtInDir.Text = mLANBENO.sOpenDir
        txtOutDir.Text = mLANBENO.sSaveDir
    End Sub

    Private Sub btnBrowseInDir_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowseInDir.Click
        With Me.FolderBrowserDialog1
            ' If the browser is cancelled, SelectedPath keeps this start value, so a typed path
            ' that doesn't exist gets replaced by the stored folder.
            If IO.Directory.Exists(txtInDir.Text) Then
                .SelectedPath = txtInDir.Text
            Else
                .SelectedPath = mLANBENO.sOpenDir
            End If
            .Description = "Input directory"
            .ShowDialog()
            txtInDir.Text = .SelectedPath
        End With
    End Sub

    Private Sub btnBrowseOutDir_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowseOutDir.Click
        With Me.FolderBrowserDialog1
            If IO.Directory.Exists(txtOutDir.Text) Then
                .SelectedPath = txtOutDir.Text
            Else
                .SelectedPath = mLANBENO.sSaveDir
            End If
            .ShowNewFolderButton = True
            .Description = "Result directory"
            .ShowDialog()
            txtOutDir.Text = .SelectedPath
        End With
    End Sub

    Private Sub rbLeftMouseButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbLeftMouseButton.CheckedChanged
        mDragMouseButtonLeft = True
    End Sub

    Private Sub rbRightMouseButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbRightMouseButton.CheckedChanged
        mDragMouseButtonLeft = False
    End Sub
End Class
