Module mStrUtil
    ''' <summary>
    ''' Two line breaks, ending a paragraph of a text report.
    ''' </summary>
    Public Const CRCR As String = vbCrLf & vbCrLf

    ''' <summary>
    ''' Splits sLine at every sSep, drops the empty fields that runs of sSep leave, and returns the
    ''' fields in asFields(0 to NumCol - 1). "A  1 2" gives NumCol 3; a blank line gives 0.
    ''' </summary>
    Public Sub LineParser3(ByVal sLine As String, ByRef NumCol As Integer, ByRef asFields() As String, ByVal sSep As String)
        asFields = sLine.Split(New String() {sSep}, StringSplitOptions.RemoveEmptyEntries)
        NumCol = asFields.Length
    End Sub

    ''' <summary>
    ''' The number with NumDecimal decimals, right-aligned in Width characters; a longer number is
    ''' not cut.
    ''' </summary>
    Public Function NF(ByVal Value As Double, ByVal Width As Integer, ByVal NumDecimal As Integer) As String
        Return Format(Value, "0" & IIf(NumDecimal > 0, "." & StrDup(NumDecimal, "0"), "")).PadLeft(Width)
    End Function

    ''' <summary>
    ''' sText in exactly Width characters: left-aligned when bLeft, else right-aligned.
    ''' </summary>
    Public Function FmtStr(ByVal sText As String, ByVal Width As Integer, ByVal bLeft As Boolean) As String
        If bLeft Then Return LSet(sText, Width) Else Return RSet(sText, Width)
    End Function

    ''' <summary>
    ''' The line break that sText uses: vbCrLf, else vbLf, else vbCr; vbCrLf when it has none.
    ''' </summary>
    Public Function GetLineEnd(ByVal sText As String) As String
        If InStr(sText, vbCrLf) > 0 Then Return vbCrLf
        If InStr(sText, vbLf) > 0 Then Return vbLf
        If InStr(sText, vbCr) > 0 Then Return vbCr
        Return vbCrLf
    End Function

    ''' <summary>
    ''' sText without any sChar, at its ends or in its middle.
    ''' </summary>
    Public Function MidTrim(ByVal sText As String, ByVal sChar As String) As String
        Return Replace(sText, sChar, "")
    End Function

    ''' <summary>
    ''' Binary search of sName in sSorted(iStart to NumItem - 1), sorted ascending as QuickSort2ArrayA
    ''' sorts. Returns its index, or -1 when it is not there.
    ''' </summary>
    Public Function FindOneInSortedStrArray(ByRef sSorted() As String, ByVal NumItem As Integer, ByVal sName As String, ByVal iStart As Integer) As Integer
        Dim iLow, iHigh, iMid As Integer
        iLow = iStart : iHigh = NumItem - 1
        Do While iLow <= iHigh
            iMid = (iLow + iHigh) \ 2
            If sSorted(iMid) = sName Then
                Return iMid
            ElseIf sSorted(iMid) < sName Then
                iLow = iMid + 1
            Else
                iHigh = iMid - 1
            End If
        Loop
        Return -1
    End Function
End Module
