''' <summary>
''' The user manual: the menus, the mouse and keys on the map, and the input files as the two Open
''' commands read them.
''' </summary>
Public Class frmHelp

    ''' <summary>
    ''' Runs once when the form loads and fills txtHelp with fixed text, so the help never changes
    ''' when the menus or the file readers it describes change; edits to those need matching edits
    ''' here.
    ''' </summary>
    Private Sub frmHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' String.Join puts vbCrLf between the array items, so each item becomes one line of the
        ' help. An empty item gives a blank line between sections, and the leading spaces indent
        ' the lines that continue an item. A doubled quote inside a literal shows as a single
        ' quote mark, so """<"" appears as "<".
        txtHelp.Text = String.Join(vbCrLf, New String() { _
            "LANBENO draws a phylogenetic tree over a map, its tips at the places where the samples were taken.", _
            "", _
            "MENUS", _
            "File > Open (Tree and Geo data in one file): reads one file with the tree and the geographic data.", _
            "File > Open (Tree and Geo data in 2 separate files): reads a tree file and a geographic data file.", _
            "   The markers and the red tree are drawn, and the map is centred on the mean position.", _
            "File > Print: print preview of the map image; OK prints it.", _
            "File > Save: saves the map image as a PNG file.", _
            "File > Exit: ends the program.", _
            "Map > Bing Maps, Google Maps, Regular, HybridMap, Satellite/Terrain: the map source and style.", _
            "Geophylogeny > Raised geophylogeny: redraws the tree with every inner node raised by the factor, in", _
            "   degrees of latitude. Custom asks for the factor; a value that is not above 0 changes nothing.", _
            "Geophylogeny > Vertical geophylogeny: redraws the tree with stalks of branch length times the factor,", _
            "   in degrees of latitude.", _
            "Geophylogeny > Copy: puts the map image on the clipboard.", _
            "BranchWidth > 1 to 4: redraws the tree line at that width.", _
            "Tools > Options: the open and save folders, kept in LANBENO.ini beside the program, and the mouse", _
            "   button that drags the map.", _
            "Help > Test: reads a consensus tree, asks for a cutoff, collapses the branches whose support", _
            "   "")0.x"" is below it, and shows the multifurcating tree.", _
            "", _
            "MOUSE AND KEYS ON THE MAP", _
            "Mouse wheel or the slider on the right: zoom, 1 to 18.", _
            "Right mouse button (or the left one, as set in Tools > Options): drags the map.", _
            """<"" and "">"": turn the map by one degree.", _
            "Mouse over a marker: shows its OTU name.", _
            "", _
            "INPUT FILES", _
            "One file (File > Open, .lanbeno, .txt or .dat):", _
            "   Lines that start with ""#"" are ignored.", _
            "   The tree in Newick format, up to the first "";"", for example ((A:0.1,B:0.2):0.05,C:0.3);", _
            "   Then, from the next line on, one line per OTU: name latitude longitude [marker index]", _
            "   Fields are split by spaces, tabs or commas. Latitude and longitude are decimal degrees with", _
            "   ""."" as the decimal point. Names are unique, hold no space, tab or comma, and equal the tree's", _
            "   tip names exactly (upper and lower case count).", _
            "   The first OTU line decides the layout. With 3 fields, the OTUs are sorted along the axis of", _
            "   larger variance and take the markers 0 to 36 in turn. With 4 fields, every line has the fourth", _
            "   field: its marker index, 0 to 259 (26 markers in each colour: blue, brown, darkgreen, green,", _
            "   orange, paleblue, pink, purple, red, yellow).", _
            "   Example:", _
            "      # three OTUs", _
            "      ((A:0.1,B:0.2):0.05,C:0.3);", _
            "      A  45.4  -75.7", _
            "      B  43.7  -79.4", _
            "      C  49.3  -123.1", _
            "", _
            "Two files (File > Open, 2 separate files):", _
            "   Tree file (.dnd, .tre, .nex, .paup ...): Newick, of which the first tree up to "";"" is read, or", _
            "   NEXUS (the file starts with ""#NEXUS""), of which the first TREE statement is read with the", _
            "   TRANSLATE names put back. A tree with support values after "")"" is asked about first.", _
            "   Geo data file (.csv, .tsv, .dat, .txt): the OTU lines as above; lines that start with ""#"" are", _
            "   ignored."})
    End Sub
End Class
