<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgOption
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
        Me.lblInDir = New System.Windows.Forms.Label()
        Me.txtOutDir = New System.Windows.Forms.TextBox()
        Me.btnBrowseInDir = New System.Windows.Forms.Button()
        Me.lblOutDir = New System.Windows.Forms.Label()
        Me.txtInDir = New System.Windows.Forms.TextBox()
        Me.btnBrowseOutDir = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.gbMouseDrag = New System.Windows.Forms.GroupBox()
        Me.rbLeftMouseButton = New System.Windows.Forms.RadioButton()
        Me.rbRightMouseButton = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbMouseDrag.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(573, 132)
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
        'lblInDir
        '
        Me.lblInDir.AutoSize = True
        Me.lblInDir.Location = New System.Drawing.Point(2, 17)
        Me.lblInDir.Name = "lblInDir"
        Me.lblInDir.Size = New System.Drawing.Size(83, 13)
        Me.lblInDir.TabIndex = 1
        Me.lblInDir.Text = "Read data from:"
        '
        'txtOutDir
        '
        Me.txtOutDir.Location = New System.Drawing.Point(102, 54)
        Me.txtOutDir.Name = "txtOutDir"
        Me.txtOutDir.Size = New System.Drawing.Size(536, 20)
        Me.txtOutDir.TabIndex = 2
        '
        'btnBrowseInDir
        '
        Me.btnBrowseInDir.Location = New System.Drawing.Point(644, 14)
        Me.btnBrowseInDir.Name = "btnBrowseInDir"
        Me.btnBrowseInDir.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseInDir.TabIndex = 3
        Me.btnBrowseInDir.Text = "Browse"
        Me.btnBrowseInDir.UseVisualStyleBackColor = True
        '
        'lblOutDir
        '
        Me.lblOutDir.AutoSize = True
        Me.lblOutDir.Location = New System.Drawing.Point(2, 57)
        Me.lblOutDir.Name = "lblOutDir"
        Me.lblOutDir.Size = New System.Drawing.Size(80, 13)
        Me.lblOutDir.TabIndex = 4
        Me.lblOutDir.Text = "Save results to:"
        '
        'txtInDir
        '
        Me.txtInDir.Location = New System.Drawing.Point(102, 14)
        Me.txtInDir.Name = "txtInDir"
        Me.txtInDir.Size = New System.Drawing.Size(536, 20)
        Me.txtInDir.TabIndex = 5
        '
        'btnBrowseOutDir
        '
        Me.btnBrowseOutDir.Location = New System.Drawing.Point(644, 52)
        Me.btnBrowseOutDir.Name = "btnBrowseOutDir"
        Me.btnBrowseOutDir.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseOutDir.TabIndex = 6
        Me.btnBrowseOutDir.Text = "Browse"
        Me.btnBrowseOutDir.UseVisualStyleBackColor = True
        '
        'gbMouseDrag
        '
        Me.gbMouseDrag.Controls.Add(Me.rbLeftMouseButton)
        Me.gbMouseDrag.Controls.Add(Me.rbRightMouseButton)
        Me.gbMouseDrag.Location = New System.Drawing.Point(5, 91)
        Me.gbMouseDrag.Name = "gbMouseDrag"
        Me.gbMouseDrag.Size = New System.Drawing.Size(299, 47)
        Me.gbMouseDrag.TabIndex = 7
        Me.gbMouseDrag.TabStop = False
        Me.gbMouseDrag.Text = "Drag map with"
        '
        'rbLeftMouseButton
        '
        Me.rbLeftMouseButton.AutoSize = True
        Me.rbLeftMouseButton.Location = New System.Drawing.Point(173, 21)
        Me.rbLeftMouseButton.Name = "rbLeftMouseButton"
        Me.rbLeftMouseButton.Size = New System.Drawing.Size(106, 17)
        Me.rbLeftMouseButton.TabIndex = 1
        Me.rbLeftMouseButton.Text = "left mouse button"
        Me.rbLeftMouseButton.UseVisualStyleBackColor = True
        '
        'rbRightMouseButton
        '
        Me.rbRightMouseButton.AutoSize = True
        Me.rbRightMouseButton.Checked = True
        Me.rbRightMouseButton.Location = New System.Drawing.Point(9, 20)
        Me.rbRightMouseButton.Name = "rbRightMouseButton"
        Me.rbRightMouseButton.Size = New System.Drawing.Size(112, 17)
        Me.rbRightMouseButton.TabIndex = 0
        Me.rbRightMouseButton.TabStop = True
        Me.rbRightMouseButton.Text = "right mouse button"
        Me.rbRightMouseButton.UseVisualStyleBackColor = True
        '
        'dlgOption
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(731, 173)
        Me.Controls.Add(Me.gbMouseDrag)
        Me.Controls.Add(Me.btnBrowseOutDir)
        Me.Controls.Add(Me.txtInDir)
        Me.Controls.Add(Me.lblOutDir)
        Me.Controls.Add(Me.btnBrowseInDir)
        Me.Controls.Add(Me.txtOutDir)
        Me.Controls.Add(Me.lblInDir)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LANBENO options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbMouseDrag.ResumeLayout(False)
        Me.gbMouseDrag.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblInDir As System.Windows.Forms.Label
    Friend WithEvents txtOutDir As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseInDir As System.Windows.Forms.Button
    Friend WithEvents lblOutDir As System.Windows.Forms.Label
    Friend WithEvents txtInDir As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseOutDir As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents gbMouseDrag As System.Windows.Forms.GroupBox
    Friend WithEvents rbLeftMouseButton As System.Windows.Forms.RadioButton
    Friend WithEvents rbRightMouseButton As System.Windows.Forms.RadioButton
End Class
