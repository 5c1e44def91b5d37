''' <summary>
''' Holds shared strings for the platform's line break and path separator.
''' </summary>
Module mGlobal
    Public xNL As String = Environment.NewLine
    Public xSlash As String = System.IO.Path.DirectorySeparatorChar
End Module
