<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgOpen2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnBrowseGeoFile = New System.Windows.Forms.Button()
        Me.txtTreeFile = New System.Windows.Forms.TextBox()
        Me.lblGeoFile = New System.Windows.Forms.Label()
        Me.btnBrowseTreeFile = New System.Windows.Forms.Button()
        Me.txtGeoFile = New System.Windows.Forms.TextBox()
        Me.lblTreeFile = New System.Windows.Forms.Label()
        Me.btnHelpFileFormat = New System.Windows.Forms.Button()
        Me.chkNameMatch = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(587, 130)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'btnBrowseGeoFile
        '
        Me.btnBrowseGeoFile.Location = New System.Drawing.Point(654, 44)
        Me.btnBrowseGeoFile.Name = "btnBrowseGeoFile"
        Me.btnBrowseGeoFile.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseGeoFile.TabIndex = 13
        Me.btnBrowseGeoFile.Text = "Browse"
        Me.btnBrowseGeoFile.UseVisualStyleBackColor = True
        '
        'txtTreeFile
        '
        Me.txtTreeFile.Location = New System.Drawing.Point(193, 6)
        Me.txtTreeFile.Name = "txtTreeFile"
        Me.txtTreeFile.Size = New System.Drawing.Size(455, 20)
        Me.txtTreeFile.TabIndex = 12
        '
        'lblGeoFile
        '
        Me.lblGeoFile.AutoSize = True
        Me.lblGeoFile.Location = New System.Drawing.Point(12, 49)
        Me.lblGeoFile.Name = "lblGeoFile"
        Me.lblGeoFile.Size = New System.Drawing.Size(159, 13)
        Me.lblGeoFile.TabIndex = 11
        Me.lblGeoFile.Text = "Geographic data file (see below)"
        '
        'btnBrowseTreeFile
        '
        Me.btnBrowseTreeFile.Location = New System.Drawing.Point(654, 6)
        Me.btnBrowseTreeFile.Name = "btnBrowseTreeFile"
        Me.btnBrowseTreeFile.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseTreeFile.TabIndex = 10
        Me.btnBrowseTreeFile.Text = "Browse"
        Me.btnBrowseTreeFile.UseVisualStyleBackColor = True
        '
        'txtGeoFile
        '
        Me.txtGeoFile.Location = New System.Drawing.Point(193, 46)
        Me.txtGeoFile.Name = "txtGeoFile"
        Me.txtGeoFile.Size = New System.Drawing.Size(455, 20)
        Me.txtGeoFile.TabIndex = 9
        '
        'lblTreeFile
        '
        Me.lblTreeFile.AutoSize = True
        Me.lblTreeFile.Location = New System.Drawing.Point(12, 9)
        Me.lblTreeFile.Name = "lblTreeFile"
        Me.lblTreeFile.Size = New System.Drawing.Size(175, 13)
        Me.lblTreeFile.TabIndex = 8
        Me.lblTreeFile.Text = "NEXUS/PAUP or PHYPLIP tree file"
        '
        'btnHelpFileFormat
        '
        Me.btnHelpFileFormat.Location = New System.Drawing.Point(15, 125)
        Me.btnHelpFileFormat.Name = "btnHelpFileFormat"
        Me.btnHelpFileFormat.Size = New System.Drawing.Size(114, 23)
        Me.btnHelpFileFormat.TabIndex = 14
        Me.btnHelpFileFormat.Text = "Help on file format"
        Me.btnHelpFileFormat.UseVisualStyleBackColor = True
        '
        'chkNameMatch
        '
        Me.chkNameMatch.AutoSize = True
        Me.chkNameMatch.Location = New System.Drawing.Point(15, 88)
        Me.chkNameMatch.Name = "chkNameMatch"
        Me.chkNameMatch.Size = New System.Drawing.Size(315, 17)
        Me.chkNameMatch.TabIndex = 15
        Me.chkNameMatch.Text = "OTU names in the tree file and the Geo data file are the same"
        Me.chkNameMatch.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'dlgOpen2
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(745, 171)
        Me.Controls.Add(Me.chkNameMatch)
        Me.Controls.Add(Me.btnHelpFileFormat)
        Me.Controls.Add(Me.btnBrowseGeoFile)
        Me.Controls.Add(Me.txtTreeFile)
        Me.Controls.Add(Me.lblGeoFile)
        Me.Controls.Add(Me.btnBrowseTreeFile)
        Me.Controls.Add(Me.txtGeoFile)
        Me.Controls.Add(Me.lblTreeFile)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgOpen2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Open NEXUS/PAUP or Phylip tree and Geo data in two separate files"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents btnBrowseGeoFile As System.Windows.Forms.Button
    Friend WithEvents txtTreeFile As System.Windows.Forms.TextBox
    Friend WithEvents lblGeoFile As System.Windows.Forms.Label
    Friend WithEvents btnBrowseTreeFile As System.Windows.Forms.Button
    Friend WithEvents txtGeoFile As System.Windows.Forms.TextBox
    Friend WithEvents lblTreeFile As System.Windows.Forms.Label
    Friend WithEvents btnHelpFileFormat As System.Windows.Forms.Button
    Friend WithEvents chkNameMatch As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog


End Class
