' Loads a tree and one coordinate line per OTU, then draws them on a GMap.NET map control. It also
' lets the user change the map source, zoom, rotation, branch width and a raised or vertical
' layout. Load reads the open and save folders from LANBENO.ini and sets up the map. Either open
' handler fills the shared arrays mOTUName, mLat, mLng and mMarkerInd and the count mNumOTU, then
' passes them with the tree to PlotLANBENO. The RePlot menu handlers redraw from those same
' arrays, so an open handler must run before them. Print, save and copy all work from a bitmap
' snapshot of the map.
Imports System.IO
Public Class frmLANBENO
    ''' <summary>
    ''' True selects the Bing providers in ChooseMap and False selects the Google ones. It is kept
    ''' separately from the map type so that switching source keeps the chosen type.
    ''' </summary>
    Private mBing As Boolean
    ''' <summary>
    ''' The current map type: 1 regular, 2 hybrid, 3 satellite. It is the second argument to
    ''' ChooseMap.
    ''' </summary>
    Private mRegular1Hybrid2Satellite3 As Integer

    ''' <summary>
    ''' These arrays run in parallel: index i holds one OTU's name, latitude and longitude in
    ''' degrees, and marker index. The open handlers size them to EndOTU + 1, and PlotLANBENO and
    ''' the RePlot calls read them.
    ''' </summary>
    Private mLat() As Double
    Private mLng() As Double
    Private mMarkerInd() As Integer
    Private mOTUName() As String
    ''' <summary>
    ''' This count equals the length of the parallel arrays and is passed to PlotLANBENO and the
    ''' RePlot routines.
    ''' </summary>
    Private mNumOTU As Integer

    Private Sub frmLANBENO_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iFound, i As Integer
        Dim sLines() As String
        Dim sLine, sDir As String

        iFound = 0

        ' LANBENO.ini must exist in the startup folder; ReadAllLines throws otherwise.
        sLines = File.ReadAllLines(Path.Combine(Application.StartupPath, "LANBENO.ini"))
        ' Only the keys SaveDir and OpenDir are used. The text before the first "=" is the key and
        ' everything after it is the value, so a value may itself contain "=".
        For i = 0 To sLines.Length - 1
            ' Every line of LANBENO.ini must contain "=". Otherwise InStr gives 0 and Strings.Left is
            ' asked for length -1, which throws.
            iFound = InStr(sLines(i), "=")
            sDir = Strings.Left(sLines(i), iFound - 1)
            If sDir = "SaveDir" Then sSaveDir = Mid(sLines(i), iFound + 1)
            If sDir = "OpenDir" Then sOpenDir = Mid(sLines(i), iFound + 1)
        Next i
        ' When both keys are present, the paths are used exactly as read, without the
        ' Directory.Exists check. The check and the rewrite of the ini happen only when at least
        ' one key is missing or empty.
        If sOpenDir = "" Or sSaveDir = "" Then
            If sOpenDir = "" Then sOpenDir = Application.StartupPath
            If Not Directory.Exists(sOpenDir) Then sOpenDir = Application.StartupPath

            If sSaveDir = "" Then sSaveDir = Application.StartupPath
            If Not Directory.Exists(sSaveDir) Then sSaveDir = Application.StartupPath

            ' The file is rewritten in the same Key=value form the loop above parses, so the next
            ' start finds both keys.
            sLine = "OpenDir=" & sOpenDir & vbNewLine & "SaveDir=" & sSaveDir
            ' WriteAllText replaces the whole file, so any other keys in LANBENO.ini are dropped.
            File.WriteAllText(Path.Combine(Application.StartupPath, "LANBENO.ini"), sLine)
        End If

        ' The shared GMap.NET instance is set to server-only access before the map control is
        ' configured. The map's own manager is then set to ServerAndCache below.
        With GMap.NET.Singleton(Of GMap.NET.GMaps).Instance
            .Mode = GMap.NET.AccessMode.ServerOnly
        End With

        With myMap
            ' The map starts on a place found by keyword search, using Bing regular tiles at zoom
            ' 5 within the allowed range of 1 to 18.
            .SetPositionByKeywords("Ottawa, Canada")
            .MapProvider = GMap.NET.MapProviders.BingMapProvider.Instance
            .MinZoom = 1
            .MaxZoom = 18
            .Zoom = 5
            .Manager.Mode = GMap.NET.AccessMode.ServerAndCache
            .ShowCenter = False
        End With
        ' These values match the provider set above, so the first call to ChooseMap from a menu
        ' starts from Bing regular.
        mBing = True
        mRegular1Hybrid2Satellite3 = 1
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Dim iFound, NumCol, i, EndOTU As Integer
        Dim asInput() As String
        Dim asTemp() As String
        Dim sSep As String
        Dim meanLat, meanLng As Double
        Dim LatTotal, LatTSTotal, VarLat As Double
        Dim LngTotal, LngTSTotal, VarLng As Double
        Dim NumRow As Integer
        Dim sFileName As String
        Dim sFileText As String
        Dim sTree As String

        Dim count As Integer
        count = 0
        iFound = 0

        ' This is a fallback for when Load left no open folder. CurDir is the process's current
        ' directory.
        If sOpenDir = "" Then sOpenDir = CurDir()

        EndOTU = 0
        NumCol = 0


        'Select a LANBENO file----------------
        sFileName = GetOpenFileName("Open LANBENO file", "lanbeno,LANBENO,txt,dat,TXT,DAT,Txt,Dat", OpenFileDialog1, sOpenDir, "")
        If sFileName = "" Then Exit Sub
        sFileText = File.ReadAllText(sFileName)
        ' GetLineEnd picks the line separator from the text, and every later Split and Join uses
        ' it, so files with either Windows or Unix line endings split into lines the same way.
        sSep = GetLineEnd(sFileText)

        asInput = {}
        ' Only lines whose first character is "#" are removed. Kept lines are packed toward the
        ' front in order, and the array is trimmed to count entries. If every line is a comment,
        ' count is 0 and ReDim Preserve to -1 leaves an empty array.
        If InStr(sFileText, "#") > 0 Then
            asInput = Split(sFileText, sSep)
            For i = 0 To UBound(asInput)
                If Strings.Left(asInput(i), 1) <> "#" Then   'delete comment lines
                    asInput(count) = asInput(i)
                    count = count + 1
                End If
            Next i
            ReDim Preserve asInput(count - 1)
            sFileText = String.Join(sSep, asInput)
        End If

        'Handle tree------------------
        iFound = InStr(sFileText, ";")
        sTree = Strings.Left(sFileText, iFound)
        iFound = InStr(iFound, sFileText, sSep)
        sFileText = Mid(sFileText, iFound + sSep.Length)

        'Handles geodata lines----------
        ReDim asTemp(-1)
        ' Tabs and commas become spaces, so LineParser3 can split on " " alone. A field written
        ' with a comma is therefore split into separate fields.
        sFileText = Replace(sFileText, vbTab, " ")
        sFileText = Replace(sFileText, ",", " ")
        asInput = Split(sFileText, sSep)

        ' EndOTU is the index of the last line that is not blank, so trailing blank lines are
        ' dropped while blank lines in the middle stay. For lines "a", "b", "", "", EndOTU is 1.
        ' If every line is blank, EndOTU stays 0.
        For i = asInput.Length - 1 To 0 Step -1
            If Trim(asInput(i)) <> "" Then
                EndOTU = i
                Exit For
            End If
        Next i
        ReDim mOTUName(EndOTU)
        ReDim mLat(EndOTU)
        ReDim mLng(EndOTU)
        ReDim mMarkerInd(EndOTU)

        ' The first line is parsed on its own. The NumCol it reports decides which branch below
        ' handles the whole file, even though NumCol is set again for each later line.
        mStrUtil.LineParser3(asInput(0), NumCol, asTemp, " ")
        mOTUName(0) = asTemp(0)
        mLat(0) = Val(asTemp(1))     'in degrees
        mLng(0) = Val(asTemp(2))      'in degrees
        meanLat = 0.0                 'in degrees
        meanLng = 0.0

        ' The running sums start with row 0, so the loops below run from 1. The sums of squares
        ' are used only for the variance in the three-column branch.
        LatTotal = mLat(0)
        LatTSTotal = mLat(0) ^ 2
        LngTotal = mLng(0)
        LngTSTotal = mLng(0) ^ 2
        NumRow = EndOTU + 1

        ' Old overlays are cleared before plotting, so markers and routes from a previous file do
        ' not remain.
        myMap.Overlays.Clear()

        'For 4 column geoData--------
        If NumCol = 3 Then
            ' With three fields per line (name, latitude, longitude), there is no marker column,
            ' so marker indices are generated after sorting.
            For i = 1 To EndOTU
                mStrUtil.LineParser3(asInput(i), NumCol, asTemp, " ")
                mOTUName(i) = asTemp(0)
                mLat(i) = Val(asTemp(1))      'in degrees
                mLng(i) = Val(asTemp(2))     'in degrees
                LatTotal = LatTotal + mLat(i)
                LatTSTotal = LatTSTotal + mLat(i) * mLat(i)

                LngTotal = LngTotal + mLng(i)
                LngTSTotal = LngTSTotal + mLng(i) * mLng(i)
            Next i
            meanLat = LatTotal / NumRow
            meanLng = LngTotal / NumRow
            'use sort(sorting variance from big to small) for better looking-----------
            VarLat = LatTSTotal / NumRow - meanLat * meanLat
            VarLng = LngTSTotal / NumRow - meanLng * meanLng
            ' The coordinate with the larger spread is given to QuickSort3ArrayA as the first
            ' array, with the other coordinate and the names after it, over indices 0 to EndOTU.
            If VarLat > VarLng Then
                QuickSort3ArrayA(mLat, mLng, mOTUName, 0, EndOTU)
            Else
                QuickSort3ArrayA(mLng, mLat, mOTUName, 0, EndOTU)
            End If
            For i = 0 To EndOTU
                ' Marker indices cycle from 0 to 36 in sorted order. For example, row 40 gets 40
                ' Mod 37 = 3.
                mMarkerInd(i) = i Mod 37
            Next i
        Else
            ' Otherwise the fourth field of each line is the marker index. No sort is done here,
            ' so the rows keep their file order, and only the means are computed.
            mMarkerInd(0) = Val(asTemp(3))
            For i = 1 To EndOTU
                mStrUtil.LineParser3(asInput(i), NumCol, asTemp, " ")
                mOTUName(i) = asTemp(0)
                mLat(i) = Val(asTemp(1))      'in degrees
                mLng(i) = Val(asTemp(2))      'in degrees
                mMarkerInd(i) = Val(asTemp(3))
                LatTotal = LatTotal + mLat(i)
                LngTotal = LngTotal + mLng(i)
            Next i
            meanLat = LatTotal / NumRow
            meanLng = LngTotal / NumRow
        End If

        mNumOTU = EndOTU + 1

        'LANBENO(1 for real, 0 for cladogram)---------
        If PlotLANBENO(sTree, mOTUName, mLat, mLng, mMarkerInd, mNumOTU, myMap, 1, True) Then
            MsgBox("Right mouse button to drag map, middle mouse wheel to zoom, and mouse over markers to see species names.")
        End If
        ' The map is centred on the mean latitude and longitude of all OTUs. This is a plain
        ' arithmetic mean in degrees.
        myMap.Position = New GMap.NET.PointLatLng(meanLat, meanLng)
    End Sub

    Private Sub myMap_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles myMap.KeyPress
        If e.KeyChar = "<" Then
            ' Each "<" or ">" key press rotates the map by one degree.
            myMap.Bearing = myMap.Bearing - 1
        ElseIf e.KeyChar = ">" Then
            myMap.Bearing = myMap.Bearing + 1
        End If
    End Sub


    Private Sub myMap_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myMap.MouseWheel
        'Mouse wheel zoom
        If e.Delta <> 0 Then
            ' This keeps the zoom slider in step after a wheel zoom. CInt rounds a fractional zoom
            ' to the nearest whole level.
            TrackBar1.Value = CInt(myMap.Zoom)
        End If
    End Sub

    Private Sub mnuHelpUserManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpUserManual.Click
        frmHelp.Show()
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        ' This is the reverse direction of the sync above: the slider sets the map zoom.
        myMap.Zoom = TrackBar1.Value
    End Sub

    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        ' Removed first, so that each print draws the page once.
        RemoveHandler PrintDocument1.PrintPage, AddressOf PrintDocument1_PrintPage
        AddHandler PrintDocument1.PrintPage, AddressOf PrintDocument1_PrintPage
        ' The preview draws through the same PrintPage handler. Printing happens only if the
        ' preview dialog closes with OK.
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.ShowDialog()

        If PrintPreviewDialog1.DialogResult = Windows.Forms.DialogResult.OK Then
            PrintDocument1.Print()
        End If

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        Dim bmp As Bitmap
        Dim destRect As Rectangle
        ' The map is drawn as a snapshot at its pixel size from the top-left corner of the page.
        ' The bitmap is disposed once it has been drawn.
        bmp = myMap.ToImage
        destRect = New Rectangle(New Point(0, 0), bmp.Size())
        e.Graphics.DrawImage(bmp, destRect)
        bmp.Dispose()
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        Dim sFileName As String
        Dim bmp As Bitmap

        ' This is a fallback for when Load left no save folder.
        If sSaveDir = "" Then sSaveDir = CurDir()
        sFileName = GetSaveFileName("Save image to", "png", SaveFileDialog1, sSaveDir, "")
        If sFileName = "" Then Exit Sub

        bmp = myMap.ToImage
        ' The file gets the current map view as a bitmap, and the bitmap is disposed once written.
        bmp.Save(sFileName)
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Each map-type handler records the type, applies it with the current source, and checks only
    ''' its own menu item, so the three items act as a radio group.
    ''' </summary>
    Private Sub mnuMapRegular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRegular.Click
        mRegular1Hybrid2Satellite3 = 1
        ChooseMap(mBing, mRegular1Hybrid2Satellite3)
        mnuMapRegular.Checked = True
        mnuMapHybrid.Checked = False
        mnuMapSatellite.Checked = False
    End Sub
    Private Sub mnuMapHybrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapHybrid.Click
        mRegular1Hybrid2Satellite3 = 2
        ChooseMap(mBing, mRegular1Hybrid2Satellite3)
        mnuMapRegular.Checked = False
        mnuMapHybrid.Checked = True
        mnuMapSatellite.Checked = False
    End Sub
    Private Sub mnuMapSatellite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapSatellite.Click
        mRegular1Hybrid2Satellite3 = 3
        ' The warning appears only when the Google source is active. The type change is applied
        ' either way.
        If Not mBing Then
            MsgBox("Google satellite maps are extremely slow and may not respond at all. If you see unpopulated squares, just click 'Map|Bing maps' to go back.")
        End If
        ChooseMap(mBing, mRegular1Hybrid2Satellite3)
        mnuMapRegular.Checked = False
        mnuMapHybrid.Checked = False
        mnuMapSatellite.Checked = True
    End Sub

    Private Sub mnuBranchWidth1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBranchWidth1.Click
        If Me.myMap.Overlays.Count > 0 Then
            ' The first route of overlay index 1 gets a new red pen of the chosen width, and
            ' Refresh redraws the map with it. The four width handlers differ only in this width.
            Me.myMap.Overlays(1).Routes(0).Stroke = New Pen(Color.Red, 1)
            Me.myMap.Refresh()
        End If
    End Sub
    Private Sub mnuBranchWidth2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBranchWidth2.Click
        If Me.myMap.Overlays.Count > 0 Then
            Me.myMap.Overlays(1).Routes(0).Stroke = New Pen(Color.Red, 2)
            Me.myMap.Refresh()
        End If
    End Sub
    Private Sub mnuBranchWidth3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBranchWidth3.Click
        If Me.myMap.Overlays.Count > 0 Then
            Me.myMap.Overlays(1).Routes(0).Stroke = New Pen(Color.Red, 3)
            Me.myMap.Refresh()
        End If
    End Sub
    Private Sub mnuBranchWidth4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBranchWidth4.Click
        If Me.myMap.Overlays.Count > 0 Then
            Me.myMap.Overlays(1).Routes(0).Stroke = New Pen(Color.Red, 4)
            Me.myMap.Refresh()
        End If
    End Sub
    Private Sub myMap_OnMarkerEnter(ByVal item As GMap.NET.WindowsForms.GMapMarker) Handles myMap.OnMarkerEnter

    End Sub
    Private Sub mnuMapCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapCopy.Click
        Try
            ' Any exception from taking the snapshot or setting the clipboard is caught and its
            ' message is shown instead of the success box.
            Dim img As Image = myMap.ToImage
            Clipboard.SetImage(img)
            MsgBox("You can now go to a graphic program, e.g., PowerPoint, to paste", , "Copy successful")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error copying map!", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub mnuHelpTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTest.Click
        'Convert a consensus tree (with bootstrap values), 
        'with similar levels of each OTU, to a simplified, hopefully more standard tree.
        Dim Cutoff As Double
        Dim MultotomousTree As String = ""
        Dim sFileName As String = ""
        Dim sMSG As String = ""
        sFileName = GetOpenFileName("Open", "dnd,lanbeno", OpenFileDialog1, sOpenDir, "")
        If sFileName = "" Then Exit Sub
        Dim OriConsensusTree As String = File.ReadAllText(sFileName)

        ' Val gives 0 for text that does not start with a number, so a cancelled or non-numeric
        ' input passes a cutoff of 0.
        Cutoff = Val(InputBox("Input cutoff", "Input", "0.8"))

        ' The converter returns its tree through MultotomousTree and its error text through sMSG.
        ' Exactly one of them is shown, depending on the Boolean result.
        If ConsensusToMultifurcatePhyML(OriConsensusTree, Cutoff, MultotomousTree, sMSG) Then
            frmTest.txtDisplay.Text = MultotomousTree
            frmTest.ShowDialog()
        Else
            MsgBox(sMSG)
        End If
    End Sub

    Private Sub mnuMapGoogle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapGoogle.Click
        ' The source switches only after a Yes. The current map type in mRegular1Hybrid2Satellite3
        ' is kept and applied to the Google providers.
        If MsgBox("Google maps are slow in updating. Are you sure that you need it?", vbYesNo) = MsgBoxResult.Yes Then
            mBing = False
            ChooseMap(mBing, mRegular1Hybrid2Satellite3)
            mnuMapGoogle.Checked = True
            mnuMapBing.Checked = False
        End If
    End Sub

    Private Sub mnuMapBing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapBing.Click
        mBing = True
        ChooseMap(mBing, mRegular1Hybrid2Satellite3)
        mnuMapGoogle.Checked = False
        mnuMapBing.Checked = True
    End Sub

    ''' <summary>
    ''' This maps the source flag and type to a provider. For Google, types 2 and 3 both select
    ''' GoogleTerrainMapProvider. A type outside 1 to 3 leaves the provider unchanged.
    ''' </summary>
    Private Sub ChooseMap(ByVal bBing As Boolean, ByVal Regular1Hybrid2Satellite3 As Integer)
        If bBing Then
            Select Case Regular1Hybrid2Satellite3
                Case 1
                    myMap.MapProvider = GMap.NET.MapProviders.BingMapProvider.Instance
                Case 2
                    myMap.MapProvider = GMap.NET.MapProviders.BingHybridMapProvider.Instance
                Case 3
                    myMap.MapProvider = GMap.NET.MapProviders.BingSatelliteMapProvider.Instance
            End Select
        Else
            Select Case Regular1Hybrid2Satellite3
                Case 1
                    myMap.MapProvider = GMap.NET.MapProviders.GoogleMapProvider.Instance
                Case 2
                    myMap.MapProvider = GMap.NET.MapProviders.GoogleTerrainMapProvider.Instance
                Case 3
                    myMap.MapProvider = GMap.NET.MapProviders.GoogleTerrainMapProvider.Instance
            End Select
        End If
    End Sub

    Private Sub mnuToolsOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsOptions.Click
        ' bLeftButton is read again after SetOptions, so the value it holds after the call decides
        ' the drag button. The button changes only when SetOptions returns True.
        Dim bLeftButton As Boolean = (myMap.DragButton = MouseButtons.Left)
        If dlgOption.SetOptions(bLeftButton) Then
            If bLeftButton Then
                myMap.DragButton = MouseButtons.Left
            Else
                myMap.DragButton = MouseButtons.Right
            End If
        End If
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        frmAbout.ShowDialog()
    End Sub

    ''' <summary>
    ''' This works like mnuFileOpen, except that the tree and the coordinates come from two files
    ''' chosen in dlgOpen2, and the tree is standardized by TreeNoFrill before plotting.
    ''' </summary>
    Private Sub mnuFileOpen2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen2.Click
        If sOpenDir = "" Then sOpenDir = CurDir()

        Dim NumCol, i, EndOTU As Integer
        Dim asInput() As String
        Dim asTemp() As String
        Dim sSep As String
        Dim meanLat, meanLng As Double
        Dim LatTotal, LatTSTotal, VarLat As Double
        Dim LngTotal, LngTSTotal, VarLng As Double
        Dim NumRow As Integer
        Dim sGeoFile As String
        Dim sFileText As String
        Dim sTreeFile As String
        Dim sTreeNoFrill As String
        Dim bNoBranch As Boolean

        Dim count As Integer
        Dim sTreeText As String
        Dim sMSG As String
        Dim bytTreeType As Byte

        count = 0

        'Select a tree file and standardize it-----------
        sTreeFile = ""
        sGeoFile = ""
        If Not dlgOpen2.GetTreeGeoInput(sTreeFile, sGeoFile) Then Exit Sub
        NumCol = 0

        sTreeNoFrill = ""
        sTreeText = File.ReadAllText(sTreeFile)

        sMSG = ""
        ' The standardized tree goes to sTreeNoFrill, which is what gets plotted. A nonzero
        ' bytTreeType marks a tree that looks like a consensus tree.
        If Not TreeNoFrill(bytTreeType, sTreeText, sTreeNoFrill, bNoBranch, sMSG) Then    'no need to get the branch length.
            MsgBox("Error in Tree:" & vbNewLine & sMSG)
            Exit Sub
        End If

        ' AndAlso means the question is asked only for a nonzero tree type, and answering No stops
        ' before the geo file is read.
        If bytTreeType <> 0 AndAlso MsgBox("The input tree looks like a consensus tree (which is not standardized), and may not be displayed properly. Proceed?", vbYesNo, "User input") = vbNo Then
            Exit Sub
        End If

        'Select a geo file and handle geo data file---------------
        sFileText = File.ReadAllText(sGeoFile)
        sSep = GetLineEnd(sFileText)

        ' Here tabs and commas are replaced before comment lines are removed. This is the reverse
        ' of mnuFileOpen, and the result is the same because only the first character of each line
        ' is tested.
        ReDim asTemp(-1)
        sFileText = Replace(sFileText, vbTab, " ")
        sFileText = Replace(sFileText, ",", " ")
        asInput = Split(sFileText, sSep)
        If InStr(sFileText, "#") > 0 Then
            For i = 0 To UBound(asInput)
                If Strings.Left(asInput(i), 1) <> "#" Then   'delete comment lines
                    asInput(count) = asInput(i)
                    count = count + 1
                End If
            Next i
            ReDim Preserve asInput(count - 1)
            sFileText = String.Join(sSep, asInput)
            asInput = Split(sFileText, sSep)
        End If
        For i = asInput.Length - 1 To 0 Step -1
            If Trim(asInput(i)) <> "" Then
                EndOTU = i
                Exit For
            End If
        Next i
        ReDim mOTUName(EndOTU)
        ReDim mLat(EndOTU)
        ReDim mLng(EndOTU)
        ReDim mMarkerInd(EndOTU)

        mStrUtil.LineParser3(asInput(0), NumCol, asTemp, " ")
        mOTUName(0) = asTemp(0)
        mLat(0) = Val(asTemp(1))     'in degrees
        mLng(0) = Val(asTemp(2))      'in degrees
        meanLat = 0.0                 'in degrees
        meanLng = 0.0

        myMap.Overlays.Clear()

        LatTotal = mLat(0)
        LatTSTotal = mLat(0) ^ 2
        LngTotal = mLng(0)
        LngTSTotal = mLng(0) ^ 2
        NumRow = EndOTU + 1

        'For 4 column geoData--------
        If NumCol = 3 Then
            For i = 1 To EndOTU
                mStrUtil.LineParser3(asInput(i), NumCol, asTemp, " ")
                mOTUName(i) = asTemp(0)
                mLat(i) = Val(asTemp(1))      'in degrees
                mLng(i) = Val(asTemp(2))     'in degrees
                LatTotal = LatTotal + mLat(i)
                LatTSTotal = LatTSTotal + mLat(i) * mLat(i)

                LngTotal = LngTotal + mLng(i)
                LngTSTotal = LngTSTotal + mLng(i) * mLng(i)
            Next i
            meanLat = LatTotal / NumRow
            meanLng = LngTotal / NumRow

            VarLat = LatTSTotal / NumRow - meanLat * meanLat
            VarLng = LngTSTotal / NumRow - meanLng * meanLng
            If VarLat > VarLng Then
                QuickSort3ArrayA(mLat, mLng, mOTUName, 0, EndOTU)
            Else
                QuickSort3ArrayA(mLng, mLat, mOTUName, 0, EndOTU)
            End If
            For i = 0 To EndOTU
                mMarkerInd(i) = i Mod 37
            Next i
        Else
            ' Four-field lines supply marker indices from the file, and the rows keep their file
            ' order.
            mMarkerInd(0) = Val(asTemp(3))

            For i = 1 To EndOTU
                mStrUtil.LineParser3(asInput(i), NumCol, asTemp, " ")
                mOTUName(i) = asTemp(0)
                mLat(i) = Val(asTemp(1))      'in degrees
                mLng(i) = Val(asTemp(2))      'in degrees
                mMarkerInd(i) = Val(asTemp(3))
                LatTotal = LatTotal + mLat(i)
                LngTotal = LngTotal + mLng(i)
            Next i
            meanLat = LatTotal / NumRow
            meanLng = LngTotal / NumRow
        End If

        'LANBENO(1 for real, 0 for cladogram)---------
        mNumOTU = EndOTU + 1
        ' The standardized tree, not the raw file text, is what gets plotted.
        If PlotLANBENO(sTreeNoFrill, mOTUName, mLat, mLng, mMarkerInd, mNumOTU, myMap, 1, True) Then
            MsgBox("Right mouse button to drag map, middle mouse wheel to zoom, and mouse over markers to see species names.")
        End If
        myMap.Position = New GMap.NET.PointLatLng(meanLat, meanLng)
    End Sub

    Private Sub mnuMapRaised05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised05.Click
        ' Each raised-layout item redraws the stored OTU data at the current zoom with its own
        ' scale factor. Only the factor differs between these handlers.
        RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 0.5, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaised01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised01.Click
        RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 0.1, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaised1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised1.Click
        RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 1.0, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaised2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised2.Click
        RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 2.0, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaised5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised5.Click
        RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 5.0, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaisedCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaisedCustom.Click
        Dim sOld As String = InputBox("Enter a positive value between 0.1 and 10", "Input", CType(0.5, String))
        Dim ScaleFactor As Single = Val(sOld)
        ' Only the sign is checked: any positive value, including one outside the range in the
        ' prompt, is passed on. Zero or non-numeric input does nothing.
        If ScaleFactor > 0.0 Then
            RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, ScaleFactor, myMap.Zoom, 1, True)
        End If
    End Sub
    Private Sub mnuMapVertical2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical2.Click
        ' The vertical-layout items call RePlotVertical with the stored OTU data, their own scale
        ' factor and the current zoom.
        RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 2.0, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapVertical5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical5.Click
        RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 5.0, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapVertical10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical10.Click
        RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 10.0, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapVertical20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical20.Click
        RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 20.0, myMap.Zoom, 1, True)
    End Sub
    Private Sub mnuMapVerticalCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVerticalCustom.Click
        Dim sOld As String = InputBox("Enter a positive value between 0.1 and 100", "Input", CType(5, String))
        Dim ScaleFactor As Single = Val(sOld)
        ' As with the raised custom item, only a positive value triggers the redraw, and the
        ' prompt's upper bound is not checked.
        If ScaleFactor > 0.0 Then
            RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, ScaleFactor, myMap.Zoom, 1, True)
        End If
    End Sub
    Private Sub mnuMapVertical50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical50.Click
        RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 50.0, myMap.Zoom, 1, True)
    End Sub

End Class
