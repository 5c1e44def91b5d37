''' <summary>
''' Modal dialog that collects a tree file path and a geographic data file path and hands them to
''' the caller of GetTreeGeoInput. ShowDialog blocks until OK or Cancel closes the form.
''' OK_Button_Click checks the name-match confirmation and that both files exist, and sets the
''' shared mDone flag only when every check passes. GetTreeGeoInput reads mDone after the dialog
''' closes and copies mTreeFile and mGeoFile out. The browse buttons only fill the text boxes.
''' </summary>
Public Class dlgOpen2
    Dim mTreeFile As String
    Dim mGeoFile As String
    Dim mDone As Boolean

    'PURPOSE: Get tree and geo data
    'RETURN; True if successful, false if not.  TreeFile and GeoFile will be set to respective file names
    Public Function GetTreeGeoInput(ByRef sTreeFile As String, ByRef sGeoFile As String) As Boolean
        ' Reset so that an earlier successful run cannot make a cancelled or closed dialog report
        ' success.
        mDone = False
        ShowDialog()
        ' Success comes only from mDone; the dialog stays open while the checks below stop early.
        If mDone = True Then
            sTreeFile = mTreeFile
            sGeoFile = mGeoFile
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' With the box unticked, the user must answer Yes to continue; No returns with nothing
        ' stored and the dialog still open.
        If Not chkNameMatch.Checked Then
            If MsgBox("Have you checked that the OTU names in the tree file perfectly match those in the Geo data file?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If

        End If
        ' The paths are stored before they are checked, so a missing file leaves rejected values
        ' here, but they are never returned because mDone stays False.
        mTreeFile = txtTreeFile.Text
        mGeoFile = txtGeoFile.Text
        If Not IO.File.Exists(mTreeFile) Then
            MsgBox("Your input tree file " & mTreeFile & " does not exist.")
            mDone = False
            Exit Sub
        End If
        If Not IO.File.Exists(mGeoFile) Then
            MsgBox("Your input geogrpahic data file " & mGeoFile & " does not exist.")
            mDone = False
            Exit Sub
        End If

        mDone = True

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub btnHelpFileFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpFileFormat.Click
        frmHelp.Show()
    End Sub

    Private Sub dlgOpen2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each load starts with the confirmation unticked, so the name-match question is asked
        ' again.
        If chkNameMatch.Checked Then
            chkNameMatch.Checked = False
        End If
    End Sub

    Private Sub btnBrowseTreeFile_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowseTreeFile.Click
        txtTreeFile.Text = GetOpenFileName("Open tree file", _
        "NEXUS,Nexus,Nex,nexus,nex,PAUP,Paup,PAU,paup,DND,Dnd,dnd,Tre,tre", _
        OpenFileDialog1, mLANBENO.sOpenDir, "")
    End Sub

    Private Sub btnBrowseGeoFile_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowseGeoFile.Click
        txtGeoFile.Text = GetOpenFileName("Open Geo data file", _
            "CSV,TSV,Csv,Tsv,csv,tsv,Dat,dat,TXT,Txt,txt", _
            OpenFileDialog1, mLANBENO.sOpenDir, "")
    End Sub
End Class
