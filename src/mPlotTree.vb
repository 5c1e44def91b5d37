''' <summary>
''' Draws a tree over a GMap.NET map control. Each named tip gets a marker at the latitude and
''' longitude the caller supplies, each inner node is placed from its children's positions, and the
''' branches are drawn as one red polyline. PlotLANBENO parses the tree text into mRootNode and
''' plots it. RePlot and RePlotVertical clear the map and redraw that same parsed tree with new
''' positions, marker choices and layout settings. Every plotting call follows the same steps: it
''' fills mDictGeo with name-to-position pairs, runs a recursive post-order pass (GetCoord or
''' GetCoordVertical) that writes Lat and Lng into each MyNode, runs a pre-order pass (AddRoutePoint
''' or AddRoutePointVertical) that flattens the tree into mRoutePoints, and then drops the
''' dictionary. The marker tables, mRaiseVal and mScaleFactor are module fields that persist between
''' calls, so the order of calls changes the result.
''' </summary>
Module mPlotTree
    ''' <summary>
    ''' Upper bound 36 gives 37 entries. A built-in marker is picked by its index Mod this length.
    ''' </summary>
    Dim GMarkerType(36) As GMap.NET.WindowsForms.Markers.GMarkerGoogleType
    ''' <summary>
    ''' Upper bound 259 gives 260 entries: 10 colours times 26 letters. Index = colour * 26 +
    ''' letter, so 27 is brown B. A custom marker is picked by its index Mod this length.
    ''' </summary>
    Dim mMapMarker(259) As String
    ''' <summary>
    ''' Holds the position of one tip as the caller supplies it. Because it is a Structure, it is a
    ''' value type. The plotting methods can therefore reuse one local variable for every tip, and
    ''' each Dictionary.Add stores its own copy.
    ''' </summary>
    Private Structure structGeo
        Public Lat As Double
        Public Lng As Double
    End Structure
    ''' <summary>
    ''' Maps a tip name to its caller-supplied position. It exists only during a plotting call: it
    ''' is created before the marker loop, read by GetCoord or GetCoordVertical, and set to Nothing
    ''' at the end. The coordinate passes must therefore run inside that window. Keys are OTUName
    ''' entries and must equal the tips' Caption text exactly, because the default string comparer
    ''' is ordinal and case-sensitive.
    ''' </summary>
    Dim mDictGeo As Dictionary(Of String, structGeo)
    ''' <summary>
    ''' Lets later plots that use built-in markers skip refilling GMarkerType. Nothing in this
    ''' module resets it to False.
    ''' </summary>
    Dim mMarkerInitialized As Boolean
    ''' <summary>
    ''' The flattened branch path handed to GMapRoute. Each plot creates a fresh list before the
    ''' route pass appends to it; reusing the old list would draw the previous plot's points again.
    ''' </summary>
    Dim mRoutePoints As List(Of GMap.NET.PointLatLng)
    ''' <summary>
    ''' Set only by PlotLANBENO. RePlot and RePlotVertical reuse it without parsing again, so PlotLANBENO
    ''' must have run first.
    ''' </summary>
    Dim mRootNode As MyNode
    ''' <summary>
    ''' Added to the latitude of every inner node in GetCoord. It keeps its value between calls, so
    ''' a later PlotLANBENO uses whatever RePlot last set.
    ''' </summary>
    Dim mRaiseVal As Single = 0
    ''' <summary>
    ''' Multiplier applied to each node's BranchLen in GetCoordVertical. Only RePlotVertical sets
    ''' it, so it keeps the last value passed there, and it is 1 until the first such call.
    ''' </summary>
    Dim mScaleFactor As Single = 1
    ''' <summary>
    ''' Fills only one table: mMapMarker when bCustom is True, otherwise GMarkerType.
    ''' mMarkerInitialized marks only GMarkerType, so every custom plot fills mMapMarker.
    ''' </summary>
    Private Sub InitializeMarkerType(ByVal bCustom As Boolean)
        ' Every path is relative: a "MapMarker" folder joined with the file name by the platform's
        ' separator. New Bitmap in the plotting methods therefore resolves it against the
        ' process's current directory, and a missing file makes that constructor throw.
        If bCustom Then
            ' Blocks of 26 run in the order blue, brown, darkgreen, green, orange, paleblue, pink,
            ' purple, red, yellow, and each block runs A to Z. For example, index 130 = 5 * 26 + 0
            ' is paleblue A. Callers choose markers only by number, so inserting a file out of
            ' this order shifts every marker after it.
            mMapMarker(0) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerA.png"
            mMapMarker(1) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerB.png"
            mMapMarker(2) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerC.png"
            mMapMarker(3) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerD.png"
            mMapMarker(4) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerE.png"
            mMapMarker(5) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerF.png"
            mMapMarker(6) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerG.png"
            mMapMarker(7) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerH.png"
            mMapMarker(8) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerI.png"
            mMapMarker(9) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerJ.png"
            mMapMarker(10) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerK.png"
            mMapMarker(11) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerL.png"
            mMapMarker(12) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerM.png"
            mMapMarker(13) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerN.png"
            mMapMarker(14) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerO.png"
            mMapMarker(15) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerP.png"
            mMapMarker(16) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerQ.png"
            mMapMarker(17) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerR.png"
            mMapMarker(18) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerS.png"
            mMapMarker(19) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerT.png"
            mMapMarker(20) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerU.png"
            mMapMarker(21) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerV.png"
            mMapMarker(22) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerW.png"
            mMapMarker(23) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerX.png"
            mMapMarker(24) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerY.png"
            mMapMarker(25) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "blue_MarkerZ.png"
            mMapMarker(26) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerA.png"
            mMapMarker(27) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerB.png"
            mMapMarker(28) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerC.png"
            mMapMarker(29) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerD.png"
            mMapMarker(30) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerE.png"
            mMapMarker(31) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerF.png"
            mMapMarker(32) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerG.png"
            mMapMarker(33) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerH.png"
            mMapMarker(34) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerI.png"
            mMapMarker(35) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerJ.png"
            mMapMarker(36) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerK.png"
            mMapMarker(37) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerL.png"
            mMapMarker(38) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerM.png"
            mMapMarker(39) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerN.png"
            mMapMarker(40) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerO.png"
            mMapMarker(41) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerP.png"
            mMapMarker(42) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerQ.png"
            mMapMarker(43) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerR.png"
            mMapMarker(44) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerS.png"
            mMapMarker(45) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerT.png"
            mMapMarker(46) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerU.png"
            mMapMarker(47) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerV.png"
            mMapMarker(48) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerW.png"
            mMapMarker(49) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerX.png"
            mMapMarker(50) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerY.png"
            mMapMarker(51) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "brown_MarkerZ.png"
            mMapMarker(52) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerA.png"
            mMapMarker(53) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerB.png"
            mMapMarker(54) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerC.png"
            mMapMarker(55) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerD.png"
            mMapMarker(56) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerE.png"
            mMapMarker(57) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerF.png"
            mMapMarker(58) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerG.png"
            mMapMarker(59) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerH.png"
            mMapMarker(60) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerI.png"
            mMapMarker(61) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerJ.png"
            mMapMarker(62) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerK.png"
            mMapMarker(63) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerL.png"
            mMapMarker(64) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerM.png"
            mMapMarker(65) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerN.png"
            mMapMarker(66) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerO.png"
            mMapMarker(67) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerP.png"
            mMapMarker(68) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerQ.png"
            mMapMarker(69) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerR.png"
            mMapMarker(70) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerS.png"
            mMapMarker(71) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerT.png"
            mMapMarker(72) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerU.png"
            mMapMarker(73) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerV.png"
            mMapMarker(74) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerW.png"
            mMapMarker(75) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerX.png"
            mMapMarker(76) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerY.png"
            mMapMarker(77) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "darkgreen_MarkerZ.png"
            mMapMarker(78) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerA.png"
            mMapMarker(79) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerB.png"
            mMapMarker(80) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerC.png"
            mMapMarker(81) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerD.png"
            mMapMarker(82) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerE.png"
            mMapMarker(83) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerF.png"
            mMapMarker(84) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerG.png"
            mMapMarker(85) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerH.png"
            mMapMarker(86) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerI.png"
            mMapMarker(87) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerJ.png"
            mMapMarker(88) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerK.png"
            mMapMarker(89) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerL.png"
            mMapMarker(90) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerM.png"
            mMapMarker(91) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerN.png"
            mMapMarker(92) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerO.png"
            mMapMarker(93) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerP.png"
            mMapMarker(94) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerQ.png"
            mMapMarker(95) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerR.png"
            mMapMarker(96) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerS.png"
            mMapMarker(97) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerT.png"
            mMapMarker(98) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerU.png"
            mMapMarker(99) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerV.png"
            mMapMarker(100) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerW.png"
            mMapMarker(101) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerX.png"
            mMapMarker(102) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerY.png"
            mMapMarker(103) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "green_MarkerZ.png"
            mMapMarker(104) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerA.png"
            mMapMarker(105) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerB.png"
            mMapMarker(106) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerC.png"
            mMapMarker(107) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerD.png"
            mMapMarker(108) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerE.png"
            mMapMarker(109) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerF.png"
            mMapMarker(110) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerG.png"
            mMapMarker(111) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerH.png"
            mMapMarker(112) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerI.png"
            mMapMarker(113) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerJ.png"
            mMapMarker(114) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerK.png"
            mMapMarker(115) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerL.png"
            mMapMarker(116) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerM.png"
            mMapMarker(117) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerN.png"
            mMapMarker(118) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerO.png"
            mMapMarker(119) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerP.png"
            mMapMarker(120) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerQ.png"
            mMapMarker(121) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerR.png"
            mMapMarker(122) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerS.png"
            mMapMarker(123) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerT.png"
            mMapMarker(124) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerU.png"
            mMapMarker(125) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerV.png"
            mMapMarker(126) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerW.png"
            mMapMarker(127) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerX.png"
            mMapMarker(128) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerY.png"
            mMapMarker(129) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "orange_MarkerZ.png"
            mMapMarker(130) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerA.png"
            mMapMarker(131) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerB.png"
            mMapMarker(132) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerC.png"
            mMapMarker(133) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerD.png"
            mMapMarker(134) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerE.png"
            mMapMarker(135) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerF.png"
            mMapMarker(136) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerG.png"
            mMapMarker(137) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerH.png"
            mMapMarker(138) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerI.png"
            mMapMarker(139) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerJ.png"
            mMapMarker(140) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerK.png"
            mMapMarker(141) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerL.png"
            mMapMarker(142) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerM.png"
            mMapMarker(143) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerN.png"
            mMapMarker(144) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerO.png"
            mMapMarker(145) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerP.png"
            mMapMarker(146) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerQ.png"
            mMapMarker(147) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerR.png"
            mMapMarker(148) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerS.png"
            mMapMarker(149) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerT.png"
            mMapMarker(150) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerU.png"
            mMapMarker(151) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerV.png"
            mMapMarker(152) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerW.png"
            mMapMarker(153) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerX.png"
            mMapMarker(154) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerY.png"
            mMapMarker(155) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "paleblue_MarkerZ.png"
            mMapMarker(156) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerA.png"
            mMapMarker(157) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerB.png"
            mMapMarker(158) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerC.png"
            mMapMarker(159) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerD.png"
            mMapMarker(160) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerE.png"
            mMapMarker(161) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerF.png"
            mMapMarker(162) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerG.png"
            mMapMarker(163) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerH.png"
            mMapMarker(164) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerI.png"
            mMapMarker(165) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerJ.png"
            mMapMarker(166) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerK.png"
            mMapMarker(167) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerL.png"
            mMapMarker(168) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerM.png"
            mMapMarker(169) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerN.png"
            mMapMarker(170) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerO.png"
            mMapMarker(171) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerP.png"
            mMapMarker(172) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerQ.png"
            mMapMarker(173) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerR.png"
            mMapMarker(174) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerS.png"
            mMapMarker(175) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerT.png"
            mMapMarker(176) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerU.png"
            mMapMarker(177) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerV.png"
            mMapMarker(178) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerW.png"
            mMapMarker(179) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerX.png"
            mMapMarker(180) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerY.png"
            mMapMarker(181) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "pink_MarkerZ.png"
            mMapMarker(182) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerA.png"
            mMapMarker(183) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerB.png"
            mMapMarker(184) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerC.png"
            mMapMarker(185) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerD.png"
            mMapMarker(186) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerE.png"
            mMapMarker(187) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerF.png"
            mMapMarker(188) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerG.png"
            mMapMarker(189) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerH.png"
            mMapMarker(190) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerI.png"
            mMapMarker(191) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerJ.png"
            mMapMarker(192) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerK.png"
            mMapMarker(193) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerL.png"
            mMapMarker(194) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerM.png"
            mMapMarker(195) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerN.png"
            mMapMarker(196) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerO.png"
            mMapMarker(197) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerP.png"
            ' The last block starts at 9 * 26 = 234 and ends at 259 (yellow Z), which is the
            ' array's upper bound.
            mMapMarker(198) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerQ.png"
            mMapMarker(199) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerR.png"
            mMapMarker(200) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerS.png"
            mMapMarker(201) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerT.png"
            mMapMarker(202) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerU.png"
            mMapMarker(203) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerV.png"
            mMapMarker(204) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerW.png"
            mMapMarker(205) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerX.png"
            mMapMarker(206) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerY.png"
            mMapMarker(207) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "purple_MarkerZ.png"
            mMapMarker(208) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerA.png"
            mMapMarker(209) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerB.png"
            mMapMarker(210) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerC.png"
            mMapMarker(211) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerD.png"
            mMapMarker(212) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerE.png"
            mMapMarker(213) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerF.png"
            mMapMarker(214) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerG.png"
            mMapMarker(215) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerH.png"
            mMapMarker(216) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerI.png"
            mMapMarker(217) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerJ.png"
            mMapMarker(218) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerK.png"
            mMapMarker(219) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerL.png"
            mMapMarker(220) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerM.png"
            mMapMarker(221) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerN.png"
            mMapMarker(222) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerO.png"
            mMapMarker(223) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerP.png"
            mMapMarker(224) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerQ.png"
            mMapMarker(225) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerR.png"
            mMapMarker(226) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerS.png"
            mMapMarker(227) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerT.png"
            mMapMarker(228) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerU.png"
            mMapMarker(229) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerV.png"
            mMapMarker(230) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerW.png"
            mMapMarker(231) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerX.png"
            mMapMarker(232) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerY.png"
            mMapMarker(233) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "red_MarkerZ.png"
            mMapMarker(234) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerA.png"
            mMapMarker(235) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerB.png"
            mMapMarker(236) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerC.png"
            mMapMarker(237) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerD.png"
            mMapMarker(238) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerE.png"
            mMapMarker(239) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerF.png"
            mMapMarker(240) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerG.png"
            mMapMarker(241) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerH.png"
            mMapMarker(242) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerI.png"
            mMapMarker(243) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerJ.png"
            mMapMarker(244) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerK.png"
            mMapMarker(245) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerL.png"
            mMapMarker(246) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerM.png"
            mMapMarker(247) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerN.png"
            mMapMarker(248) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerO.png"
            mMapMarker(249) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerP.png"
            mMapMarker(250) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerQ.png"
            mMapMarker(251) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerR.png"
            mMapMarker(252) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerS.png"
            mMapMarker(253) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerT.png"
            mMapMarker(254) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerU.png"
            mMapMarker(255) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerV.png"
            mMapMarker(256) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerW.png"
            mMapMarker(257) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerX.png"
            mMapMarker(258) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerY.png"
            mMapMarker(259) = "MapMarker" & System.IO.Path.DirectorySeparatorChar & "yellow_MarkerZ.png"
        Else
            ' Entries 0 to 36 are filled in a fixed order. A caller's index is reduced Mod 37
            ' before lookup, so 37 wraps back to entry 0 (arrow) and 40 selects entry 3.
            GMarkerType(0) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.arrow
            GMarkerType(1) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.blue
            GMarkerType(2) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.blue_small
            GMarkerType(3) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.blue_dot
            GMarkerType(4) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.blue_pushpin
            GMarkerType(5) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.brown_small
            GMarkerType(6) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.gray_small
            GMarkerType(7) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.green
            GMarkerType(8) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.green_small
            GMarkerType(9) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.green_dot
            GMarkerType(10) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.green_pushpin
            GMarkerType(11) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.green_big_go
            GMarkerType(12) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.yellow
            GMarkerType(13) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.yellow_small
            GMarkerType(14) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.yellow_dot
            GMarkerType(15) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.yellow_big_pause
            GMarkerType(16) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.yellow_pushpin
            GMarkerType(17) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.lightblue
            GMarkerType(18) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.lightblue_dot
            GMarkerType(19) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.lightblue_pushpin
            GMarkerType(20) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.orange
            GMarkerType(21) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.orange_small
            GMarkerType(22) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.orange_dot
            GMarkerType(23) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.pink
            GMarkerType(24) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.pink_dot
            GMarkerType(25) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.pink_pushpin
            GMarkerType(26) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.purple
            GMarkerType(27) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.purple_small
            GMarkerType(28) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.purple_dot
            GMarkerType(29) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.purple_pushpin
            GMarkerType(30) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.red
            GMarkerType(31) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.red_small
            GMarkerType(32) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.red_dot
            GMarkerType(33) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.red_pushpin
            GMarkerType(34) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.red_big_stop
            GMarkerType(35) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.black_small
            GMarkerType(36) = GMap.NET.WindowsForms.Markers.GMarkerGoogleType.white_small
            ' Set only in this branch, so a custom-marker call never marks the built-in table as
            ' filled.
            mMarkerInitialized = True
        End If
    End Sub

    ''' <summary>
    ''' Parses sTree into a new mRootNode and draws one marker per OTU plus the tree lines. OTUName,
    ''' Lat, Lng and MarkerTypeInd are parallel arrays read at positions 0 to NumOTU - 1, so each
    ''' needs at least NumOTU entries. OTU names must be unique and must cover every tip caption in
    ''' the parsed tree. True is the only value returned. Failures from the dictionary or bitmap
    ''' calls come out as exceptions.
    ''' </summary>
    Public Function PlotLANBENO(ByVal sTree As String, ByVal OTUName() As String, ByVal Lat() As Double, ByVal Lng() As Double, _
                            ByVal MarkerTypeInd() As Integer, ByVal NumOTU As Integer, ByVal inMap As GMap.NET.WindowsForms.GMapControl, _
                            Optional ByVal RouteWidth As Integer = 1, Optional ByVal bCustomMarker As Boolean = True) As Boolean

        Dim i, iMarkerTypeInd As Integer
        Dim _geo As structGeo
        ' One overlay collects all markers of this plot. It is attached to the map only after the
        ' whole loop has succeeded.
        Dim _markers As New GMap.NET.WindowsForms.GMapOverlay("markers")
        Dim _marker As GMap.NET.WindowsForms.GMapMarker
        Dim routesOverlay As GMap.NET.WindowsForms.GMapOverlay
        Dim routes As GMap.NET.WindowsForms.GMapRoute
        Dim sError As String = ""

        ' With bCustomMarker False this fills GMarkerType only until the first such call has run.
        ' With True it reloads the path table on every call.
        If mMarkerInitialized = False Or bCustomMarker Then InitializeMarkerType(bCustomMarker)

        'Populate geo data dictionary
        mDictGeo = New Dictionary(Of String, structGeo)

        'Calculate coordinates
        mRootNode = New MyNode

        ' Fills the new mRootNode in place. The later passes read the nodes' Children, Tip,
        ' Caption and BranchLen and write Lat, Lng and BootstrapVal back into the same objects.
        NHTreeRead.ReadNHTree(sTree, mRootNode, False, sError, " ") 'Parse tree data

        ' With NumOTU 0 the loop does nothing and the dictionary stays empty. GetCoord then throws
        ' KeyNotFoundException at the first tip it meets, if the tree has any.
        For i = 0 To NumOTU - 1
            If bCustomMarker Then
                ' VB's Mod keeps the sign of the left operand, so MarkerTypeInd values must be
                ' non-negative. For example, 300 Mod 260 = 40 selects brown O, but -1 Mod 260 = -1
                ' raises IndexOutOfRangeException.
                iMarkerTypeInd = MarkerTypeInd(i) Mod mMapMarker.Length
                ' A new Bitmap is read from disk for every tip, even when several tips share the
                ' same marker index.
                _marker = New GMap.NET.WindowsForms.Markers.GMarkerGoogle(New GMap.NET.PointLatLng(Lat(i), Lng(i)), _
                                                                          New Bitmap(mMapMarker(iMarkerTypeInd)))
                _marker.ToolTipText = OTUName(i)
            Else
                ' The same wrap applies to the built-in table: 40 Mod 37 = 3, which is blue_dot.
                iMarkerTypeInd = MarkerTypeInd(i) Mod GMarkerType.Length
                _marker = New GMap.NET.WindowsForms.Markers.GMarkerGoogle(New GMap.NET.PointLatLng(Lat(i), Lng(i)), _
                                                                          GMarkerType(iMarkerTypeInd))
                _marker.ToolTipText = OTUName(i)
            End If
            ' Markers stand at the raw caller coordinates. Inner-node positions are computed later
            ' and only affect the tree lines.
            _markers.Markers.Add(_marker)
            _geo.Lat = Lat(i)
            _geo.Lng = Lng(i)
            ' Add throws ArgumentException when two OTUs share a name. At that point the marker
            ' overlay is not yet on the map, so the map is unchanged. mRootNode, however, already
            ' holds the newly parsed tree.
            mDictGeo.Add(OTUName(i), _geo)
        Next i
        ' No Clear here, unlike the re-plot methods. Calling PlotLANBENO again stacks new marker and
        ' tree overlays on the old ones.
        inMap.Overlays.Add(_markers)


        'Calculate coordinates
        mRoutePoints = New List(Of GMap.NET.PointLatLng)
        ' Post-order pass that sets Lat and Lng on mRootNode and every node below it, using the
        ' dictionary and mRaiseVal. It must run before AddRoutePoint, which only reads those
        ' fields.
        GetCoord(mRootNode)

        'Generate line data
        AddRoutePoint(mRootNode)

        'Plot trees
        routes = New GMap.NET.WindowsForms.GMapRoute(mRoutePoints, "Tree")
        ' mRoutePoints is complete at this point. GMapRoute joins the points in list order, so the
        ' back-and-forth order AddRoutePoint builds is what keeps unrelated nodes from being
        ' linked by stray segments. The stroke width comes from RouteWidth.
        routes.Stroke = New System.Drawing.Pen(System.Drawing.Color.Red, RouteWidth)
        routesOverlay = New GMap.NET.WindowsForms.GMapOverlay("Trees")
        routesOverlay.Routes.Add(routes)

        ' The tree overlay is added after the marker overlay, so it follows it in inMap.Overlays.
        inMap.Overlays.Add(routesOverlay)
        ' Recomputes the route's on-screen positions for the control's current view, so the new
        ' line is placed correctly without waiting for a later view change.
        inMap.UpdateRouteLocalPosition(routes)

        ' Drops the name lookup. The computed positions remain in the MyNode objects under
        ' mRootNode until a re-plot overwrites them.
        mDictGeo = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Redraws the tree from the last PlotLANBENO call with new tip positions, marker choices and
    ''' lift value, replacing everything on the map. The array rules of PlotLANBENO apply, and the
    ''' names must still cover every tip caption in mRootNode. If PlotLANBENO has never run,
    ''' mRootNode is Nothing, and GetCoord raises NullReferenceException when it reads Children.
    ''' </summary>
    Public Sub RePlot(ByRef OTUName() As String, ByVal Lat() As Double, ByVal Lng() As Double, _
                      ByVal MarkerTypeInd() As Integer, ByVal inMap As GMap.NET.WindowsForms.GMapControl, _
                      ByVal NumOTU As Integer, ByVal RaiseVal As Single, ByVal NewZoom As Double, Optional ByVal RouteWidth As Integer = 1, _
                      Optional ByVal bCustomMarker As Boolean = True)
        Dim i, iMarkerTypeInd As Integer
        Dim _geo As structGeo
        Dim _markers As New GMap.NET.WindowsForms.GMapOverlay("markers")
        Dim _marker As GMap.NET.WindowsForms.GMapMarker
        Dim routesOverlay As GMap.NET.WindowsForms.GMapOverlay
        Dim routes As GMap.NET.WindowsForms.GMapRoute
        ' Stored module-wide, so it also applies to later PlotLANBENO calls.
        mRaiseVal = RaiseVal

        ' The marker tables and mMarkerInitialized carry over from earlier calls, so a caller can
        ' switch between custom and built-in markers from one call to the next with no extra
        ' setup.
        If mMarkerInitialized = False Or bCustomMarker Then InitializeMarkerType(bCustomMarker)

        'Populate geo data dictionary
        mDictGeo = New Dictionary(Of String, structGeo)

        ' Same marker and dictionary loop as PlotLANBENO. A duplicate name or an unreadable bitmap
        ' throws here, before the clear below, so the previous drawing stays on the map.
        For i = 0 To NumOTU - 1
            If bCustomMarker Then
                iMarkerTypeInd = MarkerTypeInd(i) Mod mMapMarker.Length
                _marker = New GMap.NET.WindowsForms.Markers.GMarkerGoogle(New GMap.NET.PointLatLng(Lat(i), Lng(i)), _
                                                                          New Bitmap(mMapMarker(iMarkerTypeInd)))
                _marker.ToolTipText = OTUName(i)
            Else
                iMarkerTypeInd = MarkerTypeInd(i) Mod GMarkerType.Length
                _marker = New GMap.NET.WindowsForms.Markers.GMarkerGoogle(New GMap.NET.PointLatLng(Lat(i), Lng(i)), _
                                                                          GMarkerType(iMarkerTypeInd))
                _marker.ToolTipText = OTUName(i)
            End If
            _markers.Markers.Add(_marker)
            _geo.Lat = Lat(i)
            _geo.Lng = Lng(i)
            mDictGeo.Add(OTUName(i), _geo)
        Next i
        ' Removes every overlay on the control, including any added by other code, not only those
        ' from earlier plots.
        inMap.Overlays.Clear()
        inMap.Overlays.Add(_markers)
        ' The zoom passes through 6 while the tree is rebuilt. The final value is NewZoom, applied
        ' after the route positions are updated.
        inMap.Zoom = 6

        'Calculate coordinates
        mRoutePoints = New List(Of GMap.NET.PointLatLng)

        ' Lifts each inner node by the mRaiseVal stored above. Each inner latitude averages
        ' children that were already lifted, so the offset compounds with depth. Example with
        ' RaiseVal 5: tips at 10 and 20 place their parent at 15 + 5 = 20. That parent and a tip
        ' at 30 place the grandparent at 25 + 5 = 30.
        GetCoord(mRootNode)

        'Generate line data
        AddRoutePoint(mRootNode)

        'Plot trees
        routes = New GMap.NET.WindowsForms.GMapRoute(mRoutePoints, "Tree")
        routes.Stroke = New System.Drawing.Pen(System.Drawing.Color.Red, RouteWidth)
        routesOverlay = New GMap.NET.WindowsForms.GMapOverlay("Trees")
        routesOverlay.Routes.Add(routes)

        inMap.Overlays.Add(routesOverlay)
        ' Runs while the zoom is still 6. The zoom change on the next line is left to the control.
        inMap.UpdateRouteLocalPosition(routes)
        inMap.Zoom = NewZoom
        ' Same release as in PlotLANBENO. mRootNode keeps these coordinates until the next plot.
        mDictGeo = Nothing
    End Sub
    ''' <summary>
    ''' Recursive post-order pass. Each call first settles all of InNode's children: tips come from
    ''' mDictGeo, inner nodes come from recursion. It then places InNode at their plain mean, with
    ''' mRaiseVal added to the latitude. Called on the root, it writes Lat and Lng into every node
    ''' of the tree, replacing values left by any earlier plot.
    ''' </summary>
    Private Sub GetCoord(ByVal InNode As MyNode)
        '1. lat/lng of tips can be mapped directly from mDictGeo
        '2. lat/lng of inner nodes

        Dim _geo As structGeo
        ' These running sums add each child's final position right after that child has been
        ' placed.
        Dim tLat, tLng As Double
        tLat = 0 : tLng = 0
        ' Any node reached here should have at least one child. With none, both divisions below
        ' are 0 / 0 on Double values, which gives NaN rather than an exception.
        For Each item As MyNode In InNode.Children
            ' The pass never recurses into a tip. A tip's position comes only from the caller's
            ' data, even if the tip has children.
            If item.Tip Then
                ' The lookup is by Caption. A tip with no matching OTU name raises
                ' KeyNotFoundException. Nodes visited before the failure keep their new values,
                ' and the rest keep their old ones.
                _geo = mDictGeo(item.Caption)
                item.Lat = _geo.Lat
                item.Lng = _geo.Lng
            Else
                GetCoord(item)
            End If
            ' Each child counts equally, whatever its branch length or subtree size. A parent of a
            ' tip at 0 and an inner node at 40 sits at 20 plus mRaiseVal, however many tips that
            ' inner node covers.
            tLat += item.Lat
            tLng += item.Lng
        Next
        ' mRaiseVal is added only to inner nodes. Tips keep the caller's latitudes.
        InNode.Lat = mRaiseVal + tLat / InNode.Children.Count
        InNode.Lng = tLng / InNode.Children.Count

    End Sub

    ''' <summary>
    ''' Recursive pre-order walk that turns the tree into one continuous path, so a single GMapRoute
    ''' can draw every branch. For each child it steps from the parent to the child, descends if the
    ''' child is inner, and after the last child returns to the parent. Example: root R with inner
    ''' child C (tips D, E) and tip B yields R, C, C, D, C, E, C, R, B, R. Every edge is drawn, and
    ''' the line only doubles back over edges it has already drawn.
    ''' </summary>
    Private Sub AddRoutePoint(ByVal InNode As MyNode)

        For Each exItem As MyNode In InNode.Children
            ' Returning to the parent before each child keeps siblings from being joined to each
            ' other directly.
            mRoutePoints.Add(New GMap.NET.PointLatLng(InNode.Lat, InNode.Lng))
            mRoutePoints.Add(New GMap.NET.PointLatLng(exItem.Lat, exItem.Lng))
            ' The recursive call ends by adding exItem's own point. The next iteration's parent
            ' point therefore draws the edge back from exItem to InNode.
            If Not exItem.Tip Then AddRoutePoint(exItem)
        Next
        ' The final return to the parent. The list ends up with two points per edge plus one per
        ' inner node: in the example above, 4 edges and 2 inner nodes give 10 points.
        mRoutePoints.Add(New GMap.NET.PointLatLng(InNode.Lat, InNode.Lng))
    End Sub
    ''' <summary>
    ''' Like RePlot, but each child hangs from its parent by a stalk whose length is its BranchLen
    ''' times ScaleFactor, added directly in degrees of latitude. mRaiseVal is not used here. Reuses
    ''' mRootNode, so PlotLANBENO must have run first.
    ''' </summary>
    Public Sub RePlotVertical(ByRef OTUName() As String, ByVal Lat() As Double, ByVal Lng() As Double, _
                  ByVal MarkerTypeInd() As Integer, ByVal inMap As GMap.NET.WindowsForms.GMapControl, _
                  ByVal NumOTU As Integer, ByVal ScaleFactor As Single, ByVal NewZoom As Double, Optional ByVal RouteWidth As Integer = 1, _
                  Optional ByVal bCustomMarker As Boolean = True)
        Dim i, iMarkerTypeInd As Integer
        Dim _geo As structGeo
        Dim _markers As New GMap.NET.WindowsForms.GMapOverlay("markers")
        Dim _marker As GMap.NET.WindowsForms.GMapMarker
        Dim routesOverlay As GMap.NET.WindowsForms.GMapOverlay
        Dim routes As GMap.NET.WindowsForms.GMapRoute
        ' Stored before the coordinate pass because GetCoordVertical reads the field, not the
        ' parameter. The value persists for later calls.
        mScaleFactor = ScaleFactor
        If mMarkerInitialized = False Or bCustomMarker Then InitializeMarkerType(bCustomMarker)

        'Populate geo data dictionary
        mDictGeo = New Dictionary(Of String, structGeo)

        ' No tree is parsed here. The loop only refreshes markers and positions for the tree
        ' already held in mRootNode.
        For i = 0 To NumOTU - 1
            If bCustomMarker Then
                iMarkerTypeInd = MarkerTypeInd(i) Mod mMapMarker.Length
                _marker = New GMap.NET.WindowsForms.Markers.GMarkerGoogle(New GMap.NET.PointLatLng(Lat(i), Lng(i)), _
                                                                          New Bitmap(mMapMarker(iMarkerTypeInd)))
                _marker.ToolTipText = OTUName(i)
            Else
                iMarkerTypeInd = MarkerTypeInd(i) Mod GMarkerType.Length
                _marker = New GMap.NET.WindowsForms.Markers.GMarkerGoogle(New GMap.NET.PointLatLng(Lat(i), Lng(i)), _
                                                                          GMarkerType(iMarkerTypeInd))
                _marker.ToolTipText = OTUName(i)
            End If
            _markers.Markers.Add(_marker)
            _geo.Lat = Lat(i)
            _geo.Lng = Lng(i)
            mDictGeo.Add(OTUName(i), _geo)
        Next i
        ' As in RePlot, the clear comes after the marker loop, so a failure inside the loop leaves
        ' the previous drawing in place.
        inMap.Overlays.Clear()
        inMap.Overlays.Add(_markers)
        inMap.Zoom = 6

        'Calculate coordinates
        mRoutePoints = New List(Of GMap.NET.PointLatLng)

        ' Overwrites Lat, Lng and BootstrapVal on every node of mRootNode. Afterwards BootstrapVal
        ' holds BranchLen times mScaleFactor, replacing any earlier value.
        GetCoordVertical(mRootNode)

        'Generate line data
        AddRoutePointVertical(mRootNode)

        'Plot trees
        routes = New GMap.NET.WindowsForms.GMapRoute(mRoutePoints, "Tree")
        routes.Stroke = New System.Drawing.Pen(System.Drawing.Color.Red, RouteWidth)
        routesOverlay = New GMap.NET.WindowsForms.GMapOverlay("Trees")
        routesOverlay.Routes.Add(routes)

        inMap.Overlays.Add(routesOverlay)
        inMap.UpdateRouteLocalPosition(routes)
        inMap.Zoom = NewZoom
        mDictGeo = Nothing
    End Sub
    ''' <summary>
    ''' Post-order pass like GetCoord, but an inner node sits at its children's mean latitude plus
    ''' their mean stalk length. Each node's stalk, BranchLen times mScaleFactor, is kept in
    ''' BootstrapVal. Example with mScaleFactor 1: tips at latitude 10 (BranchLen 2) and 20
    ''' (BranchLen 4) get stalks 2 and 4, so their parent sits at 15 + 3 = 18. The parent's own
    ''' stalk is its BranchLen.
    ''' </summary>
    Private Sub GetCoordVertical(ByVal InNode As MyNode)
        '1. lat/lng of tips can be mapped directly from mDictGeo
        '2. lat/lng of inner nodes

        Dim _geo As structGeo
        ' tBootstrap sums the children's stalk lengths, in the same loop that sums their
        ' positions.
        Dim tLat, tLng, tBootstrap As Double
        tLat = 0 : tLng = 0 : tBootstrap = 0
        For Each item As MyNode In InNode.Children
            If item.Tip Then
                _geo = mDictGeo(item.Caption)
                item.Lat = _geo.Lat
                item.Lng = _geo.Lng
                ' Tips get their stalk here. Inner children get theirs at the end of their own
                ' recursive call, so every child's BootstrapVal is set before it is added to the
                ' sum below.
                item.BootstrapVal = item.BranchLen * mScaleFactor
            Else
                ' A node with no children divides 0 by 0 below, giving NaN, just as in GetCoord.
                GetCoordVertical(item)
            End If
            tLat += item.Lat
            tLng += item.Lng
            tBootstrap += item.BootstrapVal
        Next
        ' Mean latitude plus mean stalk length. With stalks 2 and 4, the parent lies 3 above the
        ' average of its children's base latitudes.
        InNode.Lat = tLat / InNode.Children.Count + tBootstrap / InNode.Children.Count
        InNode.Lng = tLng / InNode.Children.Count
        ' This is also set on the root, which has no parent to average it. AddRoutePointVertical
        ' still draws the root's stalk from it.
        InNode.BootstrapVal = InNode.BranchLen * mScaleFactor
    End Sub
    ''' <summary>
    ''' Pre-order path builder for the vertical layout. For each child it goes from InNode's base to
    ''' the top of that child's stalk (child latitude plus BootstrapVal). A tip then goes down its
    ''' stalk and back up; an inner child is handled by recursion. After all children the path
    ''' returns to InNode and climbs its own stalk. Example: parent at latitude 18, longitude 5,
    ''' stalk 1, with tips (10,0) stalk 2 and (20,10) stalk 4, yields (18,5), (12,0), (10,0),
    ''' (12,0), (18,5), (24,10), (20,10), (24,10), (18,5), (19,5).
    ''' </summary>
    Private Sub AddRoutePointVertical(ByVal InNode As MyNode)
        Dim tBootstrapYaxis As Double = 0
        Dim yaxis As Double = InNode.Lat + InNode.BootstrapVal
        For Each exItem As MyNode In InNode.Children
            ' Each child's segment starts at InNode's base point, so siblings are never joined to
            ' each other directly.
            mRoutePoints.Add(New GMap.NET.PointLatLng(InNode.Lat, InNode.Lng))
            tBootstrapYaxis = exItem.Lat + exItem.BootstrapVal
            ' The line goes straight from InNode's base to the child's stalk top, so it can slant
            ' in both latitude and longitude. The top can even lie above the parent, as the 24
            ' against 18 in the example shows.
            mRoutePoints.Add(New GMap.NET.PointLatLng(tBootstrapYaxis, exItem.Lng))
            If exItem.Tip Then
                ' Down the tip's stalk to its marker position, then back up the stalk, so the next
                ' segment starts again from the stalk top.
                mRoutePoints.Add(New GMap.NET.PointLatLng(exItem.Lat, exItem.Lng))
                mRoutePoints.Add(New GMap.NET.PointLatLng(tBootstrapYaxis, exItem.Lng))
            End If
            ' The recursive call starts at exItem's base, drawing its stalk down from the point
            ' just added. It ends at the top of that stalk, and the next child's segment returns
            ' from there to InNode.
            If Not exItem.Tip Then AddRoutePointVertical(exItem)
        Next
        mRoutePoints.Add(New GMap.NET.PointLatLng(InNode.Lat, InNode.Lng))
        ' Climbs InNode's own stalk. The caller one level up continues from this top point. For
        ' the root, the path ends at the top of the root's stalk.
        mRoutePoints.Add(New GMap.NET.PointLatLng(InNode.Lat + InNode.BootstrapVal, InNode.Lng))
    End Sub

End Module
