' Looks up and interpolates critical values of the studentized range (q) for K groups at eight
' fixed upper-tail probabilities, and also writes an F-test of two variances as text. qProbPrep
' supplies the eight probability and critical-value pairs for a K, either from its built-in rows
' or by two-way interpolation through qCVPrep and IntPol2D. GetqCV does that interpolation for a
' single probability. GetqProb turns an observed q into a probability by interpolating over those
' pairs with IntPol71, and calls GetqCV eight times when K is above 100. The only shared state is
' a flag that limits the K > 100 message box to one showing, and CompareTwoVar stands apart,
' building its table with FArea, FmtStr and NF and appending it to a caller-owned string.
Option Strict Off
Option Explicit On

Partial Module mMathStat

    ''' <summary>
    ''' Module-level, so it keeps its value across calls; GetqProb sets it the first time K exceeds
    ''' 100 and nothing in this file clears it, so that notice appears only once.
    ''' </summary>
    Private flg_qProb_Warning As Boolean

    'Returns an array of qCriticalValues() and qProbArray() based on K (upto 100).
    Public Sub qProbPrep(ByVal K As Integer, ByRef qProbArrayOut() As Double, ByRef qPArraySize As Integer, _
    ByRef qCVArrayOut() As Double)
        ' The probabilities run from 0.5 down to 0.001, so index 0 holds the smallest critical
        ' value and index 7 the largest; GetqProb's bounds checks rely on that order.
        qPArraySize = 8
        ReDim qProbArrayOut(qPArraySize - 1)
        ReDim qCVArrayOut(qPArraySize - 1)
        Dim qProbArray() As Double = {0.5, 0.2, 0.1, 0.05, 0.025, 0.01, 0.005, 0.001}
        Dim qCVArray() As Double
        Dim i As Integer

        ' The output probabilities are filled before the Select, so they are set whichever branch
        ' below returns.
        For i = 0 To qPArraySize - 1
            qProbArrayOut(i) = qProbArray(i)
        Next i

        ' K values with a built-in row (2 to 20, even values 22 to 40, and multiples of 10 up to
        ' 100) copy that row; every other K, whether listed here or caught by Case Else, is
        ' interpolated from the full table, so both interpolating branches produce the same kind
        ' of result.
        Select Case K
            Case 21, 23, 25, 27, 29, 31, 33, 35, 37, 39, 41, 43, _
                44, 45, 46, 47, 48, 49, 51, 53, 54, 55, 56, 57, 58, 59, 61, _
                63, 64, 65, 66, 67, 68, 69, 71, 73, 74, 75, 76, 77, 78, 79, _
                81, 83, 84, 85, 86, 87, 88, 89, 91, 93, 94, 95, 96, 97, 98, 99

                Dim qProbArrayI() As Double
                Dim qCVArrayI() As Double
                Dim qCVTable(,) As Double
                Dim qTableRowCount As Integer
                Dim qTableColCount As Integer

                ' Empty arrays are handed to qCVPrep, which fills the table, the probability and K
                ' axes, and both counts ByRef.
                ReDim qProbArrayI(-1)
                ReDim qCVArrayI(-1)
                ReDim qCVTable(-1, -1)

                qCVPrep(qCVTable, qProbArrayI, qTableRowCount, qCVArrayI, qTableColCount)
                ' The table is prepared once above and shared by all eight calls; each call
                ' evaluates it at one probability from the fixed list and at this K.
                qCVArrayOut(0) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(0), K)
                qCVArrayOut(1) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(1), K)
                qCVArrayOut(2) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(2), K)
                qCVArrayOut(3) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(3), K)
                qCVArrayOut(4) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(4), K)
                qCVArrayOut(5) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(5), K)
                qCVArrayOut(6) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(6), K)
                qCVArrayOut(7) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(7), K)
                Exit Sub
            Case 2
                ' Each row lists critical values in the order of qProbArray; for K = 2 the 0.05
                ' entry is index 3, 2.772.
                qCVArray = {0.9539, 1.812, 2.326, 2.772, 3.17, 3.643, 3.97, 4.654}
            Case 3
                qCVArray = {1.588, 2.424, 2.902, 3.314, 3.682, 4.12, 4.424, 5.063}
            Case 4
                qCVArray = {1.978, 2.784, 3.24, 3.633, 3.984, 4.403, 4.694, 5.309}
            Case 5
                qCVArray = {2.257, 3.037, 3.478, 3.858, 4.197, 4.603, 4.886, 5.484}
            Case 6
                qCVArray = {2.472, 3.232, 3.661, 4.03, 4.361, 4.757, 5.033, 5.619}
            Case 7
                qCVArray = {2.645, 3.389, 3.808, 4.17, 4.494, 4.882, 5.154, 5.73}
            Case 8
                qCVArray = {2.791, 3.52, 3.931, 4.286, 4.605, 4.987, 5.255, 5.823}
            Case 9
                qCVArray = {2.915, 3.632, 4.037, 4.387, 4.7, 5.078, 5.341, 5.903}
            Case 10
                qCVArray = {3.024, 3.73, 4.129, 4.474, 4.784, 5.157, 5.418, 5.973}
            Case 11
                qCVArray = {3.121, 3.817, 4.211, 4.552, 4.858, 5.227, 5.485, 6.036}
            Case 12
                qCVArray = {3.207, 3.895, 4.285, 4.622, 4.925, 5.29, 5.546, 6.092}
            Case 13
                qCVArray = {3.285, 3.966, 4.351, 4.685, 4.985, 5.348, 5.602, 6.144}
            Case 14
                qCVArray = {3.356, 4.03, 4.412, 4.743, 5.041, 5.4, 5.652, 6.191}
            Case 15
                qCVArray = {3.422, 4.089, 4.468, 4.796, 5.092, 5.448, 5.699, 6.234}
            Case 16
                qCVArray = {3.482, 4.144, 4.519, 4.845, 5.139, 5.493, 5.742, 6.274}
            Case 17
                qCVArray = {3.538, 4.195, 4.568, 4.891, 5.183, 5.535, 5.783, 6.312}
            Case 18
                qCVArray = {3.591, 4.242, 4.612, 4.934, 5.224, 5.574, 5.82, 6.347}
            Case 19
                qCVArray = {3.64, 4.287, 4.654, 4.974, 5.262, 5.611, 5.856, 6.38}
            Case 20
                qCVArray = {3.686, 4.329, 4.694, 5.012, 5.299, 5.645, 5.889, 6.411}
            Case 22
                qCVArray = {3.771, 4.405, 4.767, 5.081, 5.365, 5.709, 5.951, 6.469}
            Case 24
                qCVArray = {3.847, 4.475, 4.832, 5.144, 5.425, 5.766, 6.006, 6.52}
            Case 26
                qCVArray = {3.916, 4.537, 4.892, 5.201, 5.48, 5.818, 6.057, 6.568}
            Case 28
                qCVArray = {3.979, 4.595, 4.947, 5.253, 5.53, 5.866, 6.103, 6.611}
            Case 30
                qCVArray = {4.037, 4.648, 4.997, 5.301, 5.577, 5.911, 6.146, 6.651}
            Case 32
                qCVArray = {4.091, 4.697, 5.044, 5.346, 5.62, 5.952, 6.186, 6.689}
            Case 34
                qCVArray = {4.141, 4.743, 5.087, 5.388, 5.66, 5.99, 6.223, 6.723}
            Case 36
                qCVArray = {4.188, 4.786, 5.128, 5.427, 5.698, 6.026, 6.258, 6.756}
            Case 38
                qCVArray = {4.232, 4.826, 5.166, 5.463, 5.733, 6.06, 6.291, 6.787}
            Case 40
                qCVArray = {4.274, 4.864, 5.202, 5.498, 5.766, 6.092, 6.322, 6.816}
            Case 50
                qCVArray = {4.45, 5.026, 5.357, 5.646, 5.909, 6.228, 6.454, 6.941}
            Case 60
                qCVArray = {4.591, 5.155, 5.48, 5.764, 6.023, 6.338, 6.561, 7.041}
            Case 70
                qCVArray = {4.707, 5.262, 5.582, 5.863, 6.118, 6.429, 6.649, 7.124}
            Case 80
                qCVArray = {4.806, 5.353, 5.669, 5.947, 6.199, 6.507, 6.725, 7.196}
            Case 90
                qCVArray = {4.892, 5.433, 5.745, 6.02, 6.27, 6.575, 6.792, 7.259}
            Case 100
                qCVArray = {4.968, 5.503, 5.812, 6.085, 6.333, 6.636, 6.85, 7.314}
            ' Case Else receives every K not listed above, including values below 2 and above 100,
            ' and passes them to IntPol2D unchanged.
            Case Else
                Dim qProbArrayI() As Double
                Dim qCVArrayI() As Double
                Dim qCVTable(,) As Double
                Dim qTableRowCount As Integer
                Dim qTableColCount As Integer

                ReDim qProbArrayI(-1)
                ReDim qCVArrayI(-1)
                ReDim qCVTable(-1, -1)

                qCVPrep(qCVTable, qProbArrayI, qTableRowCount, qCVArrayI, qTableColCount)
                qCVArrayOut(0) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(0), K)
                qCVArrayOut(1) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(1), K)
                qCVArrayOut(2) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(2), K)
                qCVArrayOut(3) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(3), K)
                qCVArrayOut(4) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(4), K)
                qCVArrayOut(5) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(5), K)
                qCVArrayOut(6) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(6), K)
                qCVArrayOut(7) = IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, qProbArray(7), K)
                Exit Sub
        End Select
        'Assign qCVArray values to qCVArrayOut.
        For i = 0 To qPArraySize - 1
            ' Reached only from a tabled case, because both interpolating branches exit early;
            ' each tabled case assigns qCVArray, so it is never read unset.
            qCVArrayOut(i) = qCVArray(i)
        Next i
    End Sub

    'Computes Probability(p<q| K, Q), as given name suggests.
    Public Function GetqProb(ByVal K As Integer, ByVal Q As Double) As Double
        Dim qPArraySize As Integer
        Dim qProbArray() As Double = {}
        Dim qCVArray() As Double = {}

        ' The value 9 returned after RaiseErr lies outside 0 to 1, so it cannot be taken for a
        ' probability.
        If K < 2 Then
            RaiseErr("GetqProb", "k<2")
            Return 9
        ElseIf K > 100 Then
            ' The message box is modal, so the first call with K > 100 waits for the user before
            ' computing.
            If Not flg_qProb_Warning Then
                MsgBox("k > 100 Probability of q is computed by extrapolation. Not valid for k values larger than 900 (k values are shown in the output).", MsgBoxStyle.Information)
                flg_qProb_Warning = True
            End If
            ' For K above 100 the eight critical values come from GetqCV at the same eight
            ' probabilities qProbPrep uses, so both branches leave arrays of the same size and
            ' order.
            qPArraySize = 8
            ReDim qCVArray(qPArraySize - 1)
            ReDim qProbArray(qPArraySize - 1)
            qCVArray(0) = GetqCV(K, 0.5)
            qCVArray(1) = GetqCV(K, 0.2)
            qCVArray(2) = GetqCV(K, 0.1)
            qCVArray(3) = GetqCV(K, 0.05)
            qCVArray(4) = GetqCV(K, 0.025)
            qCVArray(5) = GetqCV(K, 0.01)
            qCVArray(6) = GetqCV(K, 0.005)
            qCVArray(7) = GetqCV(K, 0.001)
            qProbArray(0) = 0.5
            qProbArray(1) = 0.2
            qProbArray(2) = 0.1
            qProbArray(3) = 0.05
            qProbArray(4) = 0.025
            qProbArray(5) = 0.01
            qProbArray(6) = 0.005
            qProbArray(7) = 0.001
        Else
            qProbPrep(K, qProbArray, qPArraySize, qCVArray)
        End If

        ' Q beyond the 0.001 critical value returns 0 and Q below the 0.5 critical value returns
        ' 1; for K = 2, Q = 5.0 exceeds 4.654 and gives 0, while Q = 0.5 is under 0.9539 and gives
        ' 1.
        If (Q > qCVArray(qPArraySize - 1)) Then Return 0
        If (Q < qCVArray(0)) Then Return 1

        ' Between those bounds IntPol71 interpolates the probability from Q across the eight
        ' (critical value, probability) pairs; qPArraySize is 8 on every path that reaches here.
        Return IntPol71(qCVArray, qProbArray, qPArraySize, Q)
    End Function

    'Computes q-Critical Value based on Probability (usually 0.05)
    Public Function GetqCV(ByVal K As Integer, ByVal Alpha As Double) As Double
        Dim qProbArrayI() As Double = {}
        Dim qCVArrayI() As Double = {}
        Dim qCVTable(,) As Double = New Double(-1, -1) {}
        Dim qTableRowCount As Integer = 0
        Dim qTableColCount As Integer = 0

        ' Alpha is held to the span of the probability grid, 0.001 to 0.5; outside it RaiseErr is
        ' called and the sentinel 0.899 or 8.999 is returned instead of an interpolated value.
        If Alpha > 0.5 Then
            RaiseErr("GetqCV", "Alpha > 0.5")
            Return 0.899
        ElseIf Alpha < 0.001 Then
            RaiseErr("GetqCV", "Alpha < 0.001")
            Return 8.999
        End If

        ' The table is rebuilt on every call, so a GetqProb call with K above 100 prepares it
        ' eight times.
        qCVPrep(qCVTable, qProbArrayI, qTableRowCount, qCVArrayI, qTableColCount)
        Return IntPol2D(qProbArrayI, qCVArrayI, qCVTable, qTableRowCount, qTableColCount, Alpha, K)
    End Function

    ''' <summary>
    ''' varArray and DFArray are read at indexes 0 and 1 only, since nVar is fixed at 2; the report
    ''' is appended to sOutStr, and OptArray, when given, adds a 14-wide column with its own
    ''' heading.
    ''' </summary>
    Public Sub CompareTwoVar(ByRef varArray As Object, ByRef DFArray As Object, ByRef sOutStr As String, _
    ByRef sVarArrayHeadingMax7 As String, Optional ByRef OptArray As Object = Nothing, _
    Optional ByRef OptArrayHeadingMax14 As String = " ")
        'Compares two variances.

        Dim nVar As Integer = 2
        Dim i As Integer
        Dim FRatio As Double
        Dim Prob As Double
        Dim MinLoc As Integer
        Dim Col As Integer
        Dim Min As Double
        Dim Wide As Integer
        Dim WideBest As Integer
        Dim StrLine As String

        ' Min and MinLoc end up as the smaller variance and its index. On a tie, index 0 is
        ' marked best fit.
        If varArray(0) > varArray(1) Then
            ' Larger variance over smaller keeps F at 1 or more, and FArea receives the larger
            ' variance's degrees of freedom first; for variances 4 and 2 with df 10 and 12, F = 2
            ' and FArea(10, 12, 2) is called.
            FRatio = varArray(0) / varArray(1)
            Prob = FArea(DFArray(0), DFArray(1), FRatio)
            Min = varArray(1)
            MinLoc = 1
        Else
            FRatio = varArray(1) / varArray(0)
            Prob = FArea(DFArray(1), DFArray(0), FRatio)
            Min = varArray(0)
            MinLoc = 0
        End If

        sOutStr = sOutStr & "F-test of the difference between two variances." & vbNewLine
        sOutStr = sOutStr & "===================================================================" & vbNewLine
        ' A ratio is formed only when the smaller variance is positive; otherwise the else branch
        ' lists the variances with no F or ProbF.
        If Min > 0 Then
            'q-test in this sub is contrary to the Dixon's test in that *s1²
            'must be the numerator in the test ratio (q). Therefore, the high values, etc
            'need not be in the numerator (say s**2). Besides, s1²/sws1² as the test ratio, must
            'be a minimum value of 1 which cannot be said about s**2/s². Therefore, returning
            'max value of q does not make sense in the q-test
            If OptArray Is Nothing Then
                ' WideBest is the width of the best-fit row: the 7-wide label, the 11-wide
                ' variance (plus a 14-wide OptArray field when given), "  <--Best-fit" and
                ' vbNewLine.
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7, True) & "   Variance          F       ProbF" & vbNewLine
                WideBest = 33
            Else
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7, True) & FmtStr(OptArrayHeadingMax14, 14, False) & "   Variance          F       ProbF" & vbNewLine
                WideBest = 47
            End If

            Wide = WideBest + 10
            ' Mid never lengthens a string, so each row is written into a space-filled buffer that
            ' is pre-sized. The best-fit row is WideBest wide (7+11+13+2 = 33, or 47 with the
            ' extra column) and the other row is ten wider for the F and ProbF fields (43 or 57).
            ' For two variances without OptArray that gives 43 + 33 = 76 characters.
            StrLine = Space(Wide * (nVar - 1) + WideBest)
            ' Col is the next write position and advances by the width of the row just written, so
            ' rows sit end to end in index order; with MinLoc = 1 and no OptArray, row 1 fills
            ' characters 1 to 43 and the best-fit row 44 to 76.
            Col = 1
            For i = 0 To nVar - 1
                If i = MinLoc Then 'Null Hypothesis is that the Var with
                    If OptArray Is Nothing Then
                        ' Mid overwrites from Col to the end of the buffer at most. A field
                        ' wider than NF's stated width would push text past the buffer and be
                        ' cut off.
                        Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbNewLine
                    Else
                        ' With OptArray, its value for the same index is printed before the
                        ' variance, matching the heading order above.
                        Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbNewLine
                    End If
                    Col = Col + WideBest
                    'lowest variance is the best fit!
                Else
                    ' The non-best row recomputes the ratio against Min and takes its own df as
                    ' the numerator; with variances 4 and 2 this gives F = 4 / 2 = 2 again, and
                    ' ProbF comes from FArea(DFArray(i), DFArray(MinLoc), 2).
                    FRatio = varArray(i) / Min
                    Prob = FArea(DFArray(i), DFArray(MinLoc), FRatio)
                    If OptArray Is Nothing Then
                        Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(varArray(i), 11, 5) & NF(FRatio, 11, 3) & NF(Prob, 12, 5) & vbNewLine
                    Else
                        Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & NF(FRatio, 11, 3) & NF(Prob, 12, 5) & vbNewLine
                    End If
                    Col = Col + Wide
                End If
            Next i
        Else
            ' With Min zero or below, each row holds just the index label and the variance, plus
            ' the OptArray value when given.
            If OptArray Is Nothing Then
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7, True) & "   Variance" & vbNewLine
                Wide = 20
                WideBest = 33
            Else
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7, True) & FmtStr(OptArrayHeadingMax14, 14, False) & "   Variance" & vbNewLine
                Wide = 34
                WideBest = 47
            End If
            ' Here a plain row is Wide (20 or 34) and the best-fit row WideBest (33 or 47)
            ' characters. For example, 20 + 33 = 53 characters without OptArray.
            StrLine = Space(Wide * (nVar - 1) + WideBest)
            Col = 1
            For i = 0 To nVar - 1
                ' The best-fit marker follows MinLoc exactly as in the ratio branch, so the
                ' smaller variance is still flagged even though no test is made.
                If i = MinLoc Then
                    If OptArray Is Nothing Then
                        Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbNewLine
                    Else
                        Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbNewLine
                    End If
                    Col = Col + WideBest
                Else
                    If OptArray Is Nothing Then
                        Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(varArray(i), 11, 5) & vbNewLine
                    Else
                        Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & vbNewLine
                    End If
                    Col = Col + Wide
                End If
            Next i
        End If
        ' StrLine already carries a line break after each row, so it is appended whole, followed
        ' by the closing rule and CRCR.
        sOutStr = sOutStr & StrLine & "===================================================================" & CRCR
    End Sub

End Module
