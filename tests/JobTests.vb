Imports GMap.NET

''' <summary>
''' One test a job of ../shared/JOBS.md, through the main form's own handlers.
''' </summary>
Public Class JobTests
    <Fact>
    Public Sub Start_FillsEmptyIniKeysAndSetsUpMap()
        ' NewMainForm has just written LANBENO.ini with both keys empty, so the file check below
        ' sees only what the start wrote back.
        Dim f = NewMainForm()
        Assert.Equal("LANBENO - Phylogeographic tree", f.Text)
        ' Each empty key is filled with the program's folder. The whole file is compared, so the
        ' keys must come in this order, split by vbNewLine, with nothing after the last.
        Assert.Equal("OpenDir=" & Application.StartupPath & vbNewLine & "SaveDir=" & Application.StartupPath, File.ReadAllText(IniPath))
        Assert.Same(MapProviders.BingMapProvider.Instance, f.myMap.MapProvider)
        ' The wheel test below reaches 6 after one notch with a file open, so opening a file keeps
        ' this starting zoom of 5.
        Assert.Equal(5.0, f.myMap.Zoom)
        Assert.Equal(0, f.myMap.Overlays.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub OpenOneFile_DrawsSortedMarkersAndTree()
        Dim f = OpenedForm()
        ' Overlay 0 holds the OTU markers and overlay 1 the tree's route, as RoutePoints assumes.
        Dim markers = f.myMap.Overlays(0).Markers
        ' Markers come sorted by latitude, the coordinate with the wider range (20 degrees against
        ' 2), so B at 30N goes last.
        Assert.Equal({"A", "C", "B"}, markers.Select(Function(m) m.ToolTipText))
        Assert.Equal({10.0, 20.0, 30.0}, markers.Select(Function(m) m.Position.Lat))
        Assert.Equal({0.0, 2.0, 1.0}, markers.Select(Function(m) m.Position.Lng))
        Dim pts = RoutePoints(f)
        ' The whole tree is one polyline of ten points, so all branches share one route and one
        ' Stroke. Indices 3 and 8 land exactly on the leaves A and C.
        Assert.Equal(10, pts.Count)
        Assert.Equal(New PointLatLng(10, 0), pts(3))
        Assert.Equal(New PointLatLng(20, 2), pts(8))
        Assert.Equal(Color.Red, f.myMap.Overlays(1).Routes(0).Stroke.Color)
        ' The map centres on the middle of the ranges: lat (10 + 30) / 2 = 20 and lng (0 + 2) / 2
        ' = 1.
        Assert.Equal(New PointLatLng(20, 1), f.myMap.Position)
        f.Close()
    End Sub

    <Fact>
    Public Sub OpenTwoFiles_NexusTreeWithTranslate_AndReportsMistakes()
        Dim f = NewMainForm()
        ' The translate block maps the numbers 1 to 3 in the tree to A, B and C, so the leaves
        ' meet the geo rows by name.
        Dim sTree = TempFile("two.nex", "#NEXUS" & vbLf & "begin trees;" & vbLf & "translate" & vbLf & "1 A," & vbLf & "2 B," & vbLf & "3 C" & vbLf & ";" & vbLf & "tree t1 = [&U] ((1:1,2:2):1,3:3);" & vbLf & "end;" & vbLf)
        Dim sGeo = TempFile("two.csv", "# name,lat,lng,marker" & vbLf & "A,10,0,27" & vbLf & "B,30,1,259" & vbLf & "C,20,2,0" & vbLf)
        Answer(Sub(dlg)
                   Dim d = DirectCast(dlg, LANBENO.dlgOpen2)
                   d.txtTreeFile.Text = sTree : d.txtGeoFile.Text = sGeo : d.chkNameMatch.Checked = True
                   d.OK_Button.PerformClick()
               End Sub, Press("OK"))
        f.mnuFileOpen2.PerformClick()
        ' A, B, C is not latitude order here (B is at 30N, C at 20N), unlike File > Open on one
        ' file.
        Assert.Equal({"A", "B", "C"}, f.myMap.Overlays(0).Markers.Select(Function(m) m.ToolTipText))
        ' As with one file, index 3 of the route is A at 10N 0E, so the translated tree is drawn
        ' in the same shape.
        Assert.Equal(New PointLatLng(10, 0), RoutePoints(f)(3))

        ' A tree without ";" and a missing file are reported, and nothing is drawn.
        Dim shown As New List(Of String)
        ' Only two answers are given, so the test expects dlgOpen2 to be gone once the report on
        ' the unterminated tree is dismissed.
        Answer(Sub(dlg)
                   Dim d = DirectCast(dlg, LANBENO.dlgOpen2)
                   d.txtTreeFile.Text = TempFile("bad.dnd", "((A,B),C)") : d.txtGeoFile.Text = sGeo : d.chkNameMatch.Checked = True
                   d.OK_Button.PerformClick()
               End Sub, Sub(msg)
                            shown.Add(msg.GetType.Name)
                            Press("OK")(msg)
                        End Sub)
        f.mnuFileOpen2.PerformClick()
        ' The failed open leaves the earlier overlays in place, so the markers still read A, B, C.
        Assert.Equal({"A", "B", "C"}, f.myMap.Overlays(0).Markers.Select(Function(m) m.ToolTipText))
        ' The dialog stays open after the report, so the path can be put right.
        f.myMap.Overlays.Clear()
        Answer(Sub(dlg)
                   Dim d = DirectCast(dlg, LANBENO.dlgOpen2)
                   ' Only the tree path is set. The geo path stays as the earlier runs of this
                   ' dialog left it.
                   d.txtTreeFile.Text = "/nonexistent.dnd" : d.chkNameMatch.Checked = True
                   d.OK_Button.PerformClick()
               End Sub, Sub(msg)
                            shown.Add(msg.GetType.Name)
                            Press("OK")(msg)
                        End Sub, Sub(dlg)
                                     ' After the message box closes, dlgOpen2 is again the topmost
                                     ' new form and differs from the form answered last, so Answer
                                     ' hands it this third action.
                                     DirectCast(dlg, LANBENO.dlgOpen2).txtTreeFile.Text = sTree
                                     Press("OK")(dlg)
                                 End Sub, Press("OK"))
        f.mnuFileOpen2.PerformClick()
        ' One message box appears for each failed case: the unterminated tree and the missing
        ' file.
        Assert.Equal({"MessageBoxForm", "MessageBoxForm"}, shown)
        Assert.Equal({"A", "B", "C"}, f.myMap.Overlays(0).Markers.Select(Function(m) m.ToolTipText))
        f.Close()
    End Sub

    <Fact>
    Public Sub Raised_LiftsInnerNodesAndCustomZeroChangesNothing()
        Dim f = OpenedForm()
        f.mnuMapRaised1.PerformClick()
        ' Inner node (A,B): mean 20 + 1; root: (21 + 20) / 2 + 1.
        Assert.Equal(New PointLatLng(21.5, 1.25), RoutePoints(f)(0))
        Assert.Equal(New PointLatLng(21, 0.5), RoutePoints(f)(1))
        Dim route = f.myMap.Overlays(1).Routes(0)
        Answer(Type("0", "OK"))
        f.mnuMapRaisedCustom.PerformClick()
        ' A custom lift of 0 must leave the tree alone, so the very same route object is still in
        ' place.
        Assert.Same(route, f.myMap.Overlays(1).Routes(0))
        Answer(Type("0.5", "OK"))
        f.mnuMapRaisedCustom.PerformClick()
        ' With a lift of 0.5 the inner node sits at its mean latitude of 20 plus 0.5.
        Assert.Equal(New PointLatLng(20.5, 0.5), RoutePoints(f)(1))
        f.Close()
    End Sub

    <Fact>
    Public Sub Vertical_HangsBranchesOnStalks()
        Dim f = OpenedForm()
        f.mnuMapVertical2.PerformClick()
        ' Inner node (A,B): mean lat 20 plus mean stalk (2 + 4) / 2; the stalk top of A is 10 + 2.
        Dim pts = RoutePoints(f)
        ' The stalks fit twice the branch lengths A:1 and B:2. The route goes from the inner node
        ' at index 2 to A's stalk top at index 3, then drops to A itself at index 4.
        Assert.Equal(New PointLatLng(12, 0), pts(3))
        Assert.Equal(New PointLatLng(10, 0), pts(4))
        Assert.Equal(New PointLatLng(23, 0.5), pts(2))
        f.Close()
    End Sub

    <Fact>
    Public Sub BranchWidth_RedrawsRedLineAtWidth()
        Dim f = OpenedForm()
        f.mnuBranchWidth3.PerformClick()
        ' Changing the width keeps the red colour of the tree's stroke.
        Assert.Equal(3.0F, f.myMap.Overlays(1).Routes(0).Stroke.Width)
        Assert.Equal(Color.Red, f.myMap.Overlays(1).Routes(0).Stroke.Color)
        f.Close()
    End Sub

    <Fact>
    Public Sub MapSource_SwitchesProviderAndKeepsChecksExclusive()
        Dim f = NewMainForm()
        f.mnuMapHybrid.PerformClick()
        Assert.Same(MapProviders.BingHybridMapProvider.Instance, f.myMap.MapProvider)
        ' The three map styles are checked one at a time.
        Assert.Equal({False, True, False}, {f.mnuMapRegular.Checked, f.mnuMapHybrid.Checked, f.mnuMapSatellite.Checked})
        ' Switching the source first asks a Yes/No question, and No keeps the Bing hybrid
        ' provider.
        Answer(Press("No"))
        f.mnuMapGoogle.PerformClick()
        Assert.Same(MapProviders.BingHybridMapProvider.Instance, f.myMap.MapProvider)
        Answer(Press("Yes"))
        f.mnuMapGoogle.PerformClick()
        ' With Hybrid still checked, choosing Google gives the Google terrain provider, and the
        ' two source items swap their checks.
        Assert.Same(MapProviders.GoogleTerrainMapProvider.Instance, f.myMap.MapProvider)
        Assert.Equal({True, False}, {f.mnuMapGoogle.Checked, f.mnuMapBing.Checked})
        f.mnuMapRegular.PerformClick()
        ' Regular under the Google source gives the plain Google provider.
        Assert.Same(MapProviders.GoogleMapProvider.Instance, f.myMap.MapProvider)
        f.Close()
    End Sub

    <Fact>
    Public Sub ZoomTurnDragAndNames_FollowMouseAndKeys()
        Dim f = OpenedForm()
        Dim m = f.myMap
        ' One wheel notch at the centre makes the stub add one level and keep the centre, then
        ' raise MouseWheel, which the form follows on TrackBar1.
        Raise(m, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, m.Width \ 2, m.Height \ 2, 120))
        Assert.Equal(6.0, m.Zoom)
        Assert.Equal(6, f.TrackBar1.Value)
        f.TrackBar1.Value = 3
        ' OnScroll is what the trackbar raises on user input, so the form's handler sets the map
        ' zoom from the trackbar value.
        Raise(f.TrackBar1, "OnScroll", EventArgs.Empty)
        Assert.Equal(3.0, m.Zoom)
        Raise(m, "OnKeyPress", New KeyPressEventArgs(">"c))
        Raise(m, "OnKeyPress", New KeyPressEventArgs(">"c))
        Raise(m, "OnKeyPress", New KeyPressEventArgs("<"c))
        ' Two '>' and one '<' leave a net of one step, and the bearing ends at 1 degree.
        Assert.Equal(1.0F, m.Bearing)
        ' Back to no turn, so the drag below moves along the screen axes and latitude stays put.
        m.Bearing = 0
        Dim before = m.Position
        ' Dragging 50 px to the right with the drag button moves the centre 50 px west, to a
        ' smaller longitude.
        Raise(m, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 100, 100, 0))
        Raise(m, "OnMouseMove", New MouseEventArgs(MouseButtons.Right, 0, 150, 100, 0))
        Raise(m, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 150, 100, 0))
        Assert.True(m.Position.Lng < before.Lng)
        ' Six decimals are used because the stub keeps the drag start as a PointF, so latitude
        ' passes through Single on the way back.
        Assert.Equal(before.Lat, m.Position.Lat, 6)
        ' The marker of B, 30N 1E, stands where the mouse finds it after centring on it.
        Dim entered As String = Nothing
        AddHandler m.OnMarkerEnter, Sub(item) entered = item.ToolTipText
        ' Centring on B puts its marker's foot at the middle of the control. 5 px above the foot
        ' lies within the marker's rectangle, which stands above it.
        m.Position = New PointLatLng(30, 1)
        Raise(m, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, m.Width \ 2, m.Height \ 2 - 5, 0))
        Assert.Equal("B", entered)
        f.Close()
    End Sub

    <Fact>
    Public Sub Save_WritesMapImageAsPng()
        Dim f = OpenedForm()
        Dim p = Path.Combine(Path.GetTempPath(), "map.png")
        File.Delete(p)
        Answer(Type(p, "Save"))
        f.mnuFileSave.PerformClick()
        Using img = Image.FromFile(p)
            Assert.Equal(Imaging.ImageFormat.Png, img.RawFormat)
            ' The saved image has the map control's own size.
            Assert.Equal(f.myMap.Size, img.Size)
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub Print_PreviewsMapPage()
        ' The preview needs a printer: the cups-pdf queue of the README stands in for it.
        Dim f = OpenedForm()
        ' Size.Empty stays only if no page was drawn, so the last check shows that the preview
        ' raised PrintPage.
        Dim drawn As Size = Size.Empty
        AddHandler f.PrintDocument1.PrintPage, Sub(s, e) drawn = f.myMap.Size
        Dim pagesShown As Boolean = False
        Answer(Sub(frm)
                   ' The preview counts as showing the map pages only if its preview control holds
                   ' the form's own PrintDocument1.
                   pagesShown = FindAll(frm).OfType(Of PrintPreviewControl).First.Document Is f.PrintDocument1
                   frm.Close()
               End Sub)
        f.mnuFilePrint.PerformClick()
        Assert.True(pagesShown)
        Assert.Equal(f.myMap.Size, drawn)
        f.Close()
    End Sub

    <Fact>
    Public Sub Copy_PutsMapImageOnClipboard()
        Dim f = OpenedForm()
        ' Copying ends with a box that needs OK.
        Answer(Press("OK"))
        f.mnuMapCopy.PerformClick()
        Assert.True(Clipboard.ContainsImage())
        f.Close()
    End Sub

    <Fact>
    Public Sub Options_WritesFoldersAndAppliesDragButton_AndReportsMissingFolder()
        Dim f = NewMainForm()
        Dim tmp = Path.GetTempPath().TrimEnd("/"c)
        Answer(Sub(dlg)
                   Dim d = DirectCast(dlg, LANBENO.dlgOption)
                   d.txtInDir.Text = tmp : d.txtOutDir.Text = OutDir : d.rbLeftMouseButton.Checked = True
                   d.OK_Button.PerformClick()
               End Sub)
        f.mnuToolsOptions.PerformClick()
        ' OK writes both folders to LANBENO.ini together, and the chosen radio button becomes the
        ' map's drag button.
        Assert.Equal("OpenDir=" & tmp & vbNewLine & "SaveDir=" & OutDir, File.ReadAllText(IniPath))
        Assert.Equal(MouseButtons.Left, f.myMap.DragButton)
        ' A new dialog shows the button in use, and OK keeps it.
        LANBENO.My.MyProject.Forms.dlgOption = Nothing
        Answer(Press("OK"))
        f.mnuToolsOptions.PerformClick()
        Assert.Equal(MouseButtons.Left, f.myMap.DragButton)
        Dim shown As Boolean = False
        Answer(Sub(dlg)
                   Dim d = DirectCast(dlg, LANBENO.dlgOption)
                   d.txtInDir.Text = "/nonexistent" : d.rbRightMouseButton.Checked = True
                   d.OK_Button.PerformClick()
               End Sub, Sub(msg)
                            shown = True
                            Press("OK")(msg)
                        End Sub, Press("Cancel"))
        ' With a folder that does not exist, OK reports it and leaves the dialog open, so the
        ' third answer goes back to the same dialog and cancels it.
        f.mnuToolsOptions.PerformClick()
        Assert.True(shown)
        ' Cancel drops both the right-button choice and the bad folder, so the earlier settings
        ' hold.
        Assert.Equal(MouseButtons.Left, f.myMap.DragButton)
        Assert.Equal(tmp, LANBENO.mLANBENO.sOpenDir)
        f.Close()
    End Sub

    <Fact>
    Public Sub HelpTest_CollapsesBranchesBelowCutoff()
        Dim f = NewMainForm()
        Dim sText As String = Nothing
        ' Three forms are answered in turn: the file dialog, the cutoff prompt and frmTest with
        ' the result.
        Answer(Type(TempFile("cons.dnd", "((A,B)0.95,((C,D)0.3,E)0.9);"), "Open"), Type("0.8", "OK"), Sub(frm)
                                                                                                          sText = DirectCast(frm, LANBENO.frmTest).txtDisplay.Text
                                                                                                          frm.Close()
                                                                                                      End Sub)
        f.mnuHelpTest.PerformClick()
        ' Only (C,D) at 0.3 falls below 0.8, so C and D join E under the 0.9 node. The two other
        ' supports stay.
        Assert.Equal("((A,B)0.95,(C,D,E)0.9);", sText)
        f.Close()
    End Sub

    <Fact>
    Public Sub About_ShowsNameAndVersion()
        Dim f = NewMainForm()
        Dim sText As String = Nothing
        Answer(Sub(frm)
                   sText = DirectCast(frm, LANBENO.frmAbout).lblAbout.Text
                   Press("OK")(frm)
               End Sub)
        f.mnuHelpAbout.PerformClick()
        ' The label starts with the name, a line break and the version line.
        Assert.StartsWith("LANBENO" & vbNewLine & "Version 1.0", sText)
        f.Close()
    End Sub

    <Fact>
    Public Sub UserManual_ShowsUseAndFileFormats()
        Dim f = NewMainForm()
        ' The manual opens without blocking, as frmHelp's default instance. DoEvents lets it show
        ' before the check.
        f.mnuHelpUserManual.PerformClick()
        Dim help = LANBENO.My.MyProject.Forms.frmHelp
        Application.DoEvents()
        Assert.True(help.Visible)
        Assert.Contains("name latitude longitude [marker index]", help.txtHelp.Text)
        help.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub Exit_ClosesMainWindow()
        Dim f = NewMainForm()
        f.mnuFileExit.PerformClick()
        ' Closing a form shown with Show disposes it, so IsDisposed shows that Exit closed the
        ' main window.
        Assert.True(f.IsDisposed)
    End Sub
End Class
