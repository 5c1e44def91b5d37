<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLANBENO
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLANBENO))
        Me.EventLog1 = New System.Diagnostics.EventLog()
        Me.myMap = New GMap.NET.WindowsForms.GMapControl()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapBing = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapGoogle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMapRegular = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapHybrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapSatellite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGeophylogeny = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapRaised = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapRaised01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapRaised05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapRaised1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapRaised2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapRaised5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapRaisedCustom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapVertical = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapVertical2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapVertical5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapVertical10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapVertical20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapVertical50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMapVerticalCustom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMapCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBranchWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBranchWidth1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBranchWidth2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBranchWidth3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBranchWidth4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpUserManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuMain.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EventLog1
        '
        Me.EventLog1.SynchronizingObject = Me
        '
        'myMap
        '
        Me.myMap.Bearing = 0!
        Me.myMap.CanDragMap = True
        Me.myMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.myMap.EmptyTileColor = System.Drawing.Color.Navy
        Me.myMap.GrayScaleMode = False
        Me.myMap.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.myMap.LevelsKeepInMemmory = 5
        Me.myMap.Location = New System.Drawing.Point(0, 24)
        Me.myMap.MarkersEnabled = True
        Me.myMap.MaxZoom = 18
        Me.myMap.MinZoom = 1
        Me.myMap.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.MousePositionAndCenter
        Me.myMap.Name = "myMap"
        Me.myMap.NegativeMode = False
        Me.myMap.PolygonsEnabled = True
        Me.myMap.RetryLoadTile = 0
        Me.myMap.RoutesEnabled = True
        Me.myMap.ScaleMode = GMap.NET.WindowsForms.ScaleModes.Integer
        Me.myMap.SelectedAreaFillColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.myMap.ShowTileGridLines = False
        Me.myMap.Size = New System.Drawing.Size(1097, 651)
        Me.myMap.TabIndex = 0
        Me.myMap.Zoom = 5.0R
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuMap, Me.mnuGeophylogeny, Me.mnuBranchWidth, Me.mnuTools, Me.mnuHelp})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(1097, 24)
        Me.mnuMain.TabIndex = 1
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpen, Me.mnuFileOpen2, Me.ToolStripSeparator1, Me.mnuFilePrint, Me.ToolStripSeparator4, Me.mnuFileSave, Me.ToolStripSeparator5, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.Size = New System.Drawing.Size(302, 22)
        Me.mnuFileOpen.Text = "&Open (Tree and Geo data in one file)"
        '
        'mnuFileOpen2
        '
        Me.mnuFileOpen2.Name = "mnuFileOpen2"
        Me.mnuFileOpen2.Size = New System.Drawing.Size(302, 22)
        Me.mnuFileOpen2.Text = "Open (Tree and Geo data in 2 separate files)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(299, 6)
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.Size = New System.Drawing.Size(302, 22)
        Me.mnuFilePrint.Text = "&Print"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(299, 6)
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.Size = New System.Drawing.Size(302, 22)
        Me.mnuFileSave.Text = "&Save"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(299, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(302, 22)
        Me.mnuFileExit.Text = "&Exit"
        '
        'mnuMap
        '
        Me.mnuMap.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMapBing, Me.mnuMapGoogle, Me.ToolStripSeparator3, Me.mnuMapRegular, Me.mnuMapHybrid, Me.mnuMapSatellite})
        Me.mnuMap.Name = "mnuMap"
        Me.mnuMap.Size = New System.Drawing.Size(43, 20)
        Me.mnuMap.Text = "Map"
        '
        'mnuMapBing
        '
        Me.mnuMapBing.Checked = True
        Me.mnuMapBing.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuMapBing.Name = "mnuMapBing"
        Me.mnuMapBing.Size = New System.Drawing.Size(156, 22)
        Me.mnuMapBing.Text = "Bing Maps"
        '
        'mnuMapGoogle
        '
        Me.mnuMapGoogle.Name = "mnuMapGoogle"
        Me.mnuMapGoogle.Size = New System.Drawing.Size(156, 22)
        Me.mnuMapGoogle.Text = "Google Maps"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(153, 6)
        '
        'mnuMapRegular
        '
        Me.mnuMapRegular.Checked = True
        Me.mnuMapRegular.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuMapRegular.Name = "mnuMapRegular"
        Me.mnuMapRegular.Size = New System.Drawing.Size(156, 22)
        Me.mnuMapRegular.Text = "Regular"
        '
        'mnuMapHybrid
        '
        Me.mnuMapHybrid.Name = "mnuMapHybrid"
        Me.mnuMapHybrid.Size = New System.Drawing.Size(156, 22)
        Me.mnuMapHybrid.Text = "HybridMap"
        '
        'mnuMapSatellite
        '
        Me.mnuMapSatellite.Name = "mnuMapSatellite"
        Me.mnuMapSatellite.Size = New System.Drawing.Size(156, 22)
        Me.mnuMapSatellite.Text = "Satellite/Terrain"
        '
        'mnuGeophylogeny
        '
        Me.mnuGeophylogeny.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMapRaised, Me.mnuMapVertical, Me.ToolStripSeparator2, Me.mnuMapCopy})
        Me.mnuGeophylogeny.Name = "mnuGeophylogeny"
        Me.mnuGeophylogeny.Size = New System.Drawing.Size(96, 20)
        Me.mnuGeophylogeny.Text = "Geophylogeny"
        '
        'mnuMapRaised
        '
        Me.mnuMapRaised.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMapRaised01, Me.mnuMapRaised05, Me.mnuMapRaised1, Me.mnuMapRaised2, Me.mnuMapRaised5, Me.mnuMapRaisedCustom})
        Me.mnuMapRaised.Name = "mnuMapRaised"
        Me.mnuMapRaised.Size = New System.Drawing.Size(191, 22)
        Me.mnuMapRaised.Text = "Raised geophylogeny"
        '
        'mnuMapRaised01
        '
        Me.mnuMapRaised01.Name = "mnuMapRaised01"
        Me.mnuMapRaised01.Size = New System.Drawing.Size(116, 22)
        Me.mnuMapRaised01.Text = "0.1"
        '
        'mnuMapRaised05
        '
        Me.mnuMapRaised05.Name = "mnuMapRaised05"
        Me.mnuMapRaised05.Size = New System.Drawing.Size(116, 22)
        Me.mnuMapRaised05.Text = "0.5"
        '
        'mnuMapRaised1
        '
        Me.mnuMapRaised1.Name = "mnuMapRaised1"
        Me.mnuMapRaised1.Size = New System.Drawing.Size(116, 22)
        Me.mnuMapRaised1.Text = "1"
        '
        'mnuMapRaised2
        '
        Me.mnuMapRaised2.Name = "mnuMapRaised2"
        Me.mnuMapRaised2.Size = New System.Drawing.Size(116, 22)
        Me.mnuMapRaised2.Text = "2"
        '
        'mnuMapRaised5
        '
        Me.mnuMapRaised5.Name = "mnuMapRaised5"
        Me.mnuMapRaised5.Size = New System.Drawing.Size(116, 22)
        Me.mnuMapRaised5.Text = "5"
        '
        'mnuMapRaisedCustom
        '
        Me.mnuMapRaisedCustom.Name = "mnuMapRaisedCustom"
        Me.mnuMapRaisedCustom.Size = New System.Drawing.Size(116, 22)
        Me.mnuMapRaisedCustom.Text = "Custom"
        '
        'mnuMapVertical
        '
        Me.mnuMapVertical.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMapVertical2, Me.mnuMapVertical5, Me.mnuMapVertical10, Me.mnuMapVertical20, Me.mnuMapVertical50, Me.mnuMapVerticalCustom})
        Me.mnuMapVertical.Name = "mnuMapVertical"
        Me.mnuMapVertical.Size = New System.Drawing.Size(191, 22)
        Me.mnuMapVertical.Text = "Vertical geophylogeny"
        '
        'mnuMapVertical2
        '
        Me.mnuMapVertical2.Name = "mnuMapVertical2"
        Me.mnuMapVertical2.Size = New System.Drawing.Size(179, 22)
        Me.mnuMapVertical2.Text = "Branch length x2"
        '
        'mnuMapVertical5
        '
        Me.mnuMapVertical5.Name = "mnuMapVertical5"
        Me.mnuMapVertical5.Size = New System.Drawing.Size(179, 22)
        Me.mnuMapVertical5.Text = "Branch length x5"
        '
        'mnuMapVertical10
        '
        Me.mnuMapVertical10.Name = "mnuMapVertical10"
        Me.mnuMapVertical10.Size = New System.Drawing.Size(179, 22)
        Me.mnuMapVertical10.Text = "Branch length x10"
        '
        'mnuMapVertical20
        '
        Me.mnuMapVertical20.Name = "mnuMapVertical20"
        Me.mnuMapVertical20.Size = New System.Drawing.Size(179, 22)
        Me.mnuMapVertical20.Text = "Branch length x20"
        '
        'mnuMapVertical50
        '
        Me.mnuMapVertical50.Name = "mnuMapVertical50"
        Me.mnuMapVertical50.Size = New System.Drawing.Size(179, 22)
        Me.mnuMapVertical50.Text = "Branch length x50"
        '
        'mnuMapVerticalCustom
        '
        Me.mnuMapVerticalCustom.Name = "mnuMapVerticalCustom"
        Me.mnuMapVerticalCustom.Size = New System.Drawing.Size(179, 22)
        Me.mnuMapVerticalCustom.Text = "Custom scale factor"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(188, 6)
        '
        'mnuMapCopy
        '
        Me.mnuMapCopy.Name = "mnuMapCopy"
        Me.mnuMapCopy.Size = New System.Drawing.Size(191, 22)
        Me.mnuMapCopy.Text = "Copy"
        '
        'mnuBranchWidth
        '
        Me.mnuBranchWidth.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBranchWidth1, Me.mnuBranchWidth2, Me.mnuBranchWidth3, Me.mnuBranchWidth4})
        Me.mnuBranchWidth.Name = "mnuBranchWidth"
        Me.mnuBranchWidth.Size = New System.Drawing.Size(88, 20)
        Me.mnuBranchWidth.Text = "BranchWidth"
        '
        'mnuBranchWidth1
        '
        Me.mnuBranchWidth1.Name = "mnuBranchWidth1"
        Me.mnuBranchWidth1.Size = New System.Drawing.Size(80, 22)
        Me.mnuBranchWidth1.Text = "1"
        '
        'mnuBranchWidth2
        '
        Me.mnuBranchWidth2.Name = "mnuBranchWidth2"
        Me.mnuBranchWidth2.Size = New System.Drawing.Size(80, 22)
        Me.mnuBranchWidth2.Text = "2"
        '
        'mnuBranchWidth3
        '
        Me.mnuBranchWidth3.Name = "mnuBranchWidth3"
        Me.mnuBranchWidth3.Size = New System.Drawing.Size(80, 22)
        Me.mnuBranchWidth3.Text = "3"
        '
        'mnuBranchWidth4
        '
        Me.mnuBranchWidth4.Name = "mnuBranchWidth4"
        Me.mnuBranchWidth4.Size = New System.Drawing.Size(80, 22)
        Me.mnuBranchWidth4.Text = "4"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsOptions, Me.mnuToolsTest})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(47, 20)
        Me.mnuTools.Text = "Tools"
        '
        'mnuToolsOptions
        '
        Me.mnuToolsOptions.Name = "mnuToolsOptions"
        Me.mnuToolsOptions.Size = New System.Drawing.Size(116, 22)
        Me.mnuToolsOptions.Text = "Options"
        '
        'mnuToolsTest
        '
        Me.mnuToolsTest.Name = "mnuToolsTest"
        Me.mnuToolsTest.Size = New System.Drawing.Size(116, 22)
        Me.mnuToolsTest.Text = "Test"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpAbout, Me.mnuHelpUserManual, Me.mnuHelpTest})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(140, 22)
        Me.mnuHelpAbout.Text = "About LANBENO"
        '
        'mnuHelpUserManual
        '
        Me.mnuHelpUserManual.Name = "mnuHelpUserManual"
        Me.mnuHelpUserManual.Size = New System.Drawing.Size(140, 22)
        Me.mnuHelpUserManual.Text = "User manual"
        '
        'mnuHelpTest
        '
        Me.mnuHelpTest.Name = "mnuHelpTest"
        Me.mnuHelpTest.Size = New System.Drawing.Size(140, 22)
        Me.mnuHelpTest.Text = "Test"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'TrackBar1
        '
        Me.TrackBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.TrackBar1.LargeChange = 1
        Me.TrackBar1.Location = New System.Drawing.Point(1052, 24)
        Me.TrackBar1.Maximum = 18
        Me.TrackBar1.Minimum = 1
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TrackBar1.Size = New System.Drawing.Size(45, 651)
        Me.TrackBar1.TabIndex = 2
        Me.TrackBar1.Value = 5
        '
        'frmLANBENO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1097, 675)
        Me.Controls.Add(Me.TrackBar1)
        Me.Controls.Add(Me.myMap)
        Me.Controls.Add(Me.mnuMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmLANBENO"
        Me.Text = "LANBENO - Phylogeographic tree"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog
    Friend WithEvents myMap As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpUserManual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents mnuMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapRegular As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapHybrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapSatellite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBranchWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBranchWidth1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBranchWidth2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBranchWidth3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBranchWidth4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapBing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapGoogle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents mnuGeophylogeny As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapRaised As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapRaised01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapRaised05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapRaised1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapRaised2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapRaised5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapRaisedCustom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapVertical As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapVertical2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapVertical5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapVertical10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapVertical20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapVertical50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMapVerticalCustom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMapCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsTest As System.Windows.Forms.ToolStripMenuItem

End Class
