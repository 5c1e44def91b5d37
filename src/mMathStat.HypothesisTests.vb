' Hypothesis-test routines that take data arrays and counts by reference and return their
' statistics, degrees of freedom and p values through ByRef parameters. The p values come from the
' helper distributions NormDist, ChiSqd, TArea and MannWhitneyUDist. MannWhitney,
' GoodnessOfFitYates and PairedSampleTTest also build a fixed-width text report from NF and
' FmtStr. IdentifyKeyX instead reads a tab-delimited file of one Y row followed by X rows into
' local arrays. No state is shared between the routines, so they can be called in any order.
Imports System.Math
Imports System.Array

Partial Module mMathStat

    ''' <summary>
    ''' Two correlations get a z test on Fisher z values; three or more get a chi-square
    ''' heterogeneity test with NumR - 1 degrees of freedom. CommonR is the correlation of the
    ''' mean z, weighted by n - 3.
    ''' </summary>
    Public Sub HeterogeneityR(ByRef R As Double(), ByRef N As Integer(), ByVal NumR As Integer, _
                              ByVal bOneTail As Boolean, ByRef X2OrT As Double, ByRef DF As Integer, ByRef PX2OrT As Double, ByRef CommonR As Double)
        Dim i As Integer, sumNMinus3 As Integer, Zbar As Double, ZArray As Double()
        ' ZRA holds the n - 3 weights as integers, so each N(i) must exceed 3 and each |R(i)| must
        ' be below 1 for the Fisher z and its variance to be finite.
        Dim ZRA(NumR - 1) As Integer, zNum As Double

        ReDim ZArray(NumR - 1)
        If NumR = 2 Then
            ZArray(0) = Log((1 + R(0)) / (1 - R(0))) / 2
            ZArray(1) = Log((1 + R(1)) / (1 - R(1))) / 2
            ZRA(0) = N(0) - 3
            ZRA(1) = N(1) - 3
            ' For r = 0.5 and 0.3 with n = 28 each, z values 0.5493 and 0.3095 over Sqrt(1/25 +
            ' 1/25) = 0.2828 give a statistic of about 0.848. DF is not assigned in this branch.
            X2OrT = (ZArray(0) - ZArray(1)) / Sqrt(1 / (N(0) - 3) + 1 / (N(1) - 3))
            PX2OrT = NormDist(X2OrT, bOneTail)
            ' The weighted mean z here feeds only CommonR, not the test.
            Zbar = (ZRA(0) * ZArray(0) + ZRA(1) * ZArray(1)) / (ZRA(0) + ZRA(1))
        Else
            For i = 0 To NumR - 1
                ZRA(i) = N(i) - 3
                sumNMinus3 = sumNMinus3 + ZRA(i)
                ZArray(i) = Log((1 + R(i)) / (1 - R(i))) / 2
                ' One pass accumulates both the weight total and the weighted z sum needed for
                ' Zbar.
                zNum = zNum + ZRA(i) * ZArray(i)
            Next i
            Zbar = zNum / sumNMinus3
            X2OrT = 0
            For i = 0 To NumR - 1
                ' The statistic is the weighted sum of squared deviations of each z from the
                ' pooled mean.
                X2OrT = X2OrT + ZRA(i) * (ZArray(i) - Zbar) ^ 2
            Next i
            DF = NumR - 1
            ' The upper tail is taken as one minus ChiSqd.
            PX2OrT = 1 - ChiSqd(DF, X2OrT)
        End If
        ' Tanh maps the pooled Fisher z back to a correlation.
        CommonR = Tanh(Zbar)
    End Sub

    Public Sub MannWhitney(ByRef XArray As Double(), ByRef YArray As Double(), ByVal NumX As Integer, _
                           ByVal NumY As Integer, ByRef NameX As String, ByRef NameY As String, _
                             ByRef U As Integer, ByRef Prob As Double, ByVal bTwoTailed As Boolean, ByRef sOut As String)
        Dim CumDensi As Double(), i As Integer, n As Integer, n1 As Integer, n0 As Integer
        Dim tempAry1 As Double(), rankArray As Integer(), meanX As Double, meanY As Double, SDX As Double, SDY As Double
        Dim iWidth As Integer = Len(XArray(0))

        ' CumDensi starts empty and is filled by MannWhitneyUDist. rankArray tags each pooled
        ' value with its group.
        ReDim CumDensi(-1) : n = NumX + NumY : ReDim rankArray(n - 1) : ReDim tempAry1(n - 1)
        Copy(XArray, tempAry1, NumX)
        Copy(YArray, 0, tempAry1, NumX, NumY)
        ' Y entries are tagged 1, while X entries keep the default 0.
        For i = NumX To n - 1
            rankArray(i) = 1
        Next i
        ' Sorting the pooled values with the tags carried along makes position i + 1 the rank of
        ' each value. Tied values get consecutive ranks in sort order.
        QuickSort2ArrayA(tempAry1, rankArray, 0, n - 1)
        ' The rank sum of the smaller group is taken, and the other U follows from n1 + n0 = NumX
        ' * NumY. For X = {1, 2} and Y = {3, 4, 5}, the ranks 1 + 2 = 3 give n1 = 3 - 3 = 0 and n0
        ' = 6.
        If NumX < NumY Then
            For i = 0 To n - 1
                If rankArray(i) = 0 Then n1 = n1 + (i + 1)
            Next i
            ' NumX * (NumX + 1) is always even, so the halving is exact.
            n1 = n1 - NumX * (NumX + 1) / 2
            n0 = NumX * NumY - n1
        Else
            For i = 0 To n - 1
                If rankArray(i) = 1 Then n0 = n0 + (i + 1)
            Next i
            n0 = n0 - NumY * (NumY + 1) / 2
            n1 = NumX * NumY - n0
        End If
        MannWhitneyUDist(NumX, NumY, CumDensi, True)
        ' U is the larger of the two counts, 6 in the example above, and it indexes the cumulative
        ' table.
        U = IIf(n1 < n0, n0, n1)
        Prob = 1 - CumDensi(U)
        If bTwoTailed Then Prob = 2 * Prob

        MeanAndSTD(XArray, NumX, meanX, SDX)
        MeanAndSTD(YArray, NumY, meanY, SDY)
        i = Len(NameX)
        If i < Len(NameY) Then i = Len(NameY)
        ' The column width is the longer name plus one, but never under 12.
        i = i + 1 : If i < 12 Then i = 12
        sOut = "Mann-Whitney test of two group means" & IIf(bTwoTailed, " (two-tailed test).", " (one-tailed test).") & CRCR
        sOut = sOut & "      " & FmtStr(NameX, i, False) & FmtStr(NameY, i, False) & vbCrLf
        sOut = sOut & "N     " & NF(NumX, i, 0) & NF(NumY, i, 0) & vbCrLf
        sOut = sOut & "Mean  " & NF(meanX, i, 5) & NF(meanY, i, 5) & vbCrLf
        sOut = sOut & "Std   " & NF(SDX, i, 5) & NF(SDY, i, 5) & CRCR

        sOut = sOut & "U = " & NF(U, 12, 5) & vbCrLf
        sOut = sOut & "p = " & NF(Prob, 12, 5) & vbCrLf
    End Sub

    Public Sub GoodnessOfFitYates(ByRef ObsNArray As Integer(), ByRef ExpNArray As Double(), ByVal N As Integer, _
                                  ByVal DF As Integer, ByRef OutStr As String, ByRef X2 As Double(), ByRef G As Double())
        Dim i As Integer
        Dim pXMas As Double, pGMas As Double
        Dim obsNErrMas As Double
        Dim X2Mas As Double, GMass As Double
        Dim sumObsN, sumExpN As Double

        ' The per-category output arrays are resized to the N categories on every call.
        ReDim X2(N - 1) : ReDim G(N - 1)

        OutStr = "Goodness-of-fit test with Yates corection" & vbCrLf
        OutStr = OutStr & "------------------------------------------------------" & vbCrLf
        OutStr = OutStr & "      Obs. N      Exp. N         X^2           G" & vbCrLf
        For i = 0 To N - 1
            ' For observed 10 and expected 6, (4 - 0.5)^2 / 6 = 2.042.
            X2(i) = (Abs(ObsNArray(i) - ExpNArray(i)) - 0.5) ^ 2 / ExpNArray(i)
            ' The observed count moves 0.5 toward the expected count: 10 becomes 9.5, so G = 2 *
            ' 9.5 * Log(9.5 / 6) = 8.73. A zero count becomes 0.5, which keeps Log defined.
            obsNErrMas = IIf(ObsNArray(i) > ExpNArray(i), ObsNArray(i) - 0.5, ObsNArray(i) + 0.5)
            G(i) = 2 * obsNErrMas * Log(obsNErrMas / ExpNArray(i))
            OutStr = OutStr & NF(ObsNArray(i), 12, 0) & NF(ExpNArray(i), 12, 1) & _
                    NF(X2(i), 12, 3) & NF(G(i), 12, 3) & vbCrLf

            X2Mas = X2Mas + X2(i) : GMass = GMass + G(i) : sumObsN = sumObsN + ObsNArray(i) : sumExpN = sumExpN + ExpNArray(i)
        Next i
        pXMas = 1 - ChiSqd(DF, X2Mas)
        ' Single G terms are negative when the adjusted count is below expected, so the total can
        ' be zero or negative. Its p value is then set to 1 instead of calling ChiSqd.
        If GMass <= 0 Then
            pGMas = 1
        Else
            pGMas = 1 - ChiSqd(DF, GMass)
        End If
        OutStr = OutStr & "------------------------------------------------------" & vbCrLf
        OutStr = OutStr & NF(sumObsN, 12, 0) & NF(sumExpN, 12, 1) & NF(X2Mas, 12, 3) & NF(GMass, 12, 3) & CRCR
        OutStr = OutStr & "Statistic                      Value     DF      Prob." & vbCrLf
        OutStr = OutStr & "-----------------------------------------------------------" & vbCrLf
        ' The pad widths align each value under the header columns.
        OutStr = OutStr & "Chi-square" & NF(X2Mas, 26, 2) & NF(DF, 7, 0) & NF(pXMas, 10, 4) & vbCrLf
        OutStr = OutStr & "Likelihood ratio chi-square" & NF(GMass, 9, 2) & NF(DF, 7, 0) & NF(pGMas, 10, 4) & vbCrLf
    End Sub

    Public Sub PairedSampleTTest(ByRef X1 As Double(), ByRef X2 As Double(), ByVal NumCase As Integer, _
     ByRef sX1Name As String, ByRef sX2Name As String, ByRef sOut As String, Optional ByRef FreqArray As Object = Nothing, _
     Optional ByVal NumDecimal As Integer = 4, Optional ByVal bOut As Boolean = True, Optional ByRef ResultArray As Object = Nothing)
        ' maxInX only sizes the report columns.
        Dim i As Integer, diffX As Double(), maxInX As Double = X1(0), bEqualfreq As Boolean
        Dim meanX1 As Double, meanX2 As Double, meanD As Double, varD As Double, sumX1 As Double, sumX2 As Double
        Dim sumDD As Double, SE As Double, tValue As Double, pValue As Double, DF As Integer, nWidth As Integer
        Dim StrX1 As String, SumFreq As Integer, sTemp1 As String, iLineLen As Integer
        Dim sumD As Double

        ReDim diffX(NumCase - 1)
        ' Leaving out FreqArray gives each pair a weight of 1.
        bEqualfreq = (FreqArray Is Nothing)
        If bEqualfreq Then
            For i = 0 To NumCase - 1
                diffX(i) = X1(i) - X2(i)
                sumX1 = sumX1 + X1(i) : sumX2 = sumX2 + X2(i) : sumD = sumD + diffX(i) : sumDD = sumDD + diffX(i) * diffX(i)
                If maxInX < X1(i) Then maxInX = X1(i)
                If maxInX < X2(i) Then maxInX = X2(i)
            Next i
            SumFreq = NumCase
        Else
            For i = 0 To NumCase - 1
                diffX(i) = X1(i) - X2(i)
                ' Each pair counts FreqArray(i) times in the sums, while diffX keeps the
                ' unweighted per-case difference for the report.
                sumX1 = sumX1 + X1(i) * FreqArray(i) : sumX2 = sumX2 + X2(i) * FreqArray(i) : sumD = sumD + diffX(i) * FreqArray(i)
                sumDD = sumDD + diffX(i) * diffX(i) * FreqArray(i) : SumFreq = SumFreq + FreqArray(i)
                If maxInX < X1(i) Then maxInX = X1(i)
                If maxInX < X2(i) Then maxInX = X2(i)
            Next i
        End If
        meanX1 = sumX1 / SumFreq
        meanX2 = sumX2 / SumFreq
        meanD = sumD / SumFreq
        ' This is the computational variance (n * sum d^2 - (sum d)^2) / (n * (n - 1)). For d = 1,
        ' 2, 3, it gives (42 - 36) / 6 = 1, SE = 0.577, t = 3.464 and DF = 2.
        varD = (SumFreq * sumDD - sumD ^ 2) / (SumFreq * (SumFreq - 1))
        SE = Sqrt(varD / SumFreq)
        tValue = meanD / SE
        ' DF counts the weighted total, as the variance does.
        DF = SumFreq - 1
        ' Doubling the TArea of |t| gives a two-sided p value.
        pValue = 2 * TArea(Abs(tValue), DF)
        If Not bOut Then
            ' With bOut False, the caller must pass a ResultArray with at least four slots, and
            ' sOut is left untouched.
            ResultArray(0) = meanX1 : ResultArray(1) = meanX2 : ResultArray(2) = tValue : ResultArray(3) = pValue
        Else
            nWidth = Len(sX1Name)
            If nWidth < Len(sX2Name) Then nWidth = Len(sX2Name)
            ' The columns are widened to fit the integer part of the largest value plus the
            ' decimals and three more characters.
            If nWidth < Len(CStr(Int(maxInX))) + (NumDecimal + 3) Then nWidth = Len(CStr(Int(maxInX))) + (NumDecimal + 3)
            nWidth = nWidth + 1
            sOut = vbCrLf & "Paired-sample t-test comparing " & sX1Name & " and " & sX2Name & CRCR
            If bEqualfreq Then
                sOut = sOut & StrDup((8 + 3 * nWidth), "=") & vbCrLf
                sOut = sOut & "Case    " & FmtStr(sX1Name, nWidth, False) & FmtStr(sX2Name, nWidth, False) & FmtStr("Diff", nWidth, False) & vbCrLf
                sOut = sOut & StrDup((8 + 3 * nWidth), "-") & vbCrLf
                ' A blank buffer of NumCase + 3 rows, each with 2 extra characters for vbCrLf, is
                ' appended and then overwritten in place. iLineLen is the 1-based position of the
                ' next write.
                iLineLen = Len(sOut) + 1 : sOut = sOut & Space((NumCase + 3) * (8 + 3 * nWidth + 2))
            Else
                sOut = sOut & StrDup((8 + 4 * nWidth), "=") & vbCrLf
                sOut = sOut & "Case    " & FmtStr(sX1Name, nWidth, False) & FmtStr(sX2Name, nWidth, False) & FmtStr("Diff", nWidth, False) & FmtStr("Freq", nWidth, False) & vbCrLf
                sOut = sOut & StrDup((8 + 4 * nWidth), "-") & vbCrLf
                iLineLen = Len(sOut) + 1 : sOut = sOut & Space((NumCase + 3) * (8 + 4 * nWidth + 2))
            End If
            For i = 0 To NumCase - 1
                sTemp1 = LSet((i + 1), 8)
                If bEqualfreq Then
                    StrX1 = sTemp1 & NF(X1(i), nWidth, NumDecimal) & NF(X2(i), nWidth, NumDecimal) & NF(diffX(i), nWidth, NumDecimal) & vbCrLf
                Else
                    StrX1 = sTemp1 & NF(X1(i), nWidth, NumDecimal) & NF(X2(i), nWidth, NumDecimal) & NF(diffX(i), nWidth, NumDecimal) _
                       & NF(FreqArray(i), nWidth, NumDecimal) & vbCrLf
                End If
                ' The Mid statement overwrites characters without growing the string, so the
                ' preallocated buffer must be large enough for every row.
                Mid(sOut, iLineLen) = StrX1 : iLineLen = iLineLen + Len(StrX1)
            Next i
            ' The dash row, the mean row and the closing row are the three extra rows reserved in
            ' the buffer.
            If bEqualfreq Then StrX1 = StrDup((8 + 3 * nWidth), "-") & vbCrLf Else StrX1 = StrDup((8 + 4 * nWidth), "-") & vbCrLf
            Mid(sOut, iLineLen) = StrX1 : iLineLen = iLineLen + Len(StrX1)
            sTemp1 = LSet("Mean", 8)
            If bEqualfreq Then
                StrX1 = sTemp1 & NF(meanX1, nWidth, NumDecimal) & NF(meanX2, nWidth, NumDecimal) & NF(meanD, nWidth, NumDecimal) & vbCrLf
                Mid(sOut, iLineLen) = StrX1 : iLineLen = iLineLen + Len(StrX1)
                StrX1 = StrDup((8 + 3 * nWidth), "=") & vbCrLf
            Else
                StrX1 = sTemp1 & NF(meanX1, nWidth, NumDecimal) & NF(meanX2, nWidth, NumDecimal) & NF(meanD, nWidth, NumDecimal) & _
                    NF(SumFreq / NumCase, nWidth, NumDecimal) & vbCrLf
                Mid(sOut, iLineLen) = StrX1 : iLineLen = iLineLen + Len(StrX1)
                StrX1 = StrDup((8 + 4 * nWidth), "=") & vbCrLf
            End If
            Mid(sOut, iLineLen) = StrX1 : iLineLen = iLineLen + Len(StrX1)
            ' Unused padding after the last written row is dropped.
            sOut = Left(sOut, iLineLen - 1)
            StrX1 = vbCrLf & "N     = " & FormatNumber(SumFreq, NumDecimal) & vbCrLf
            StrX1 = StrX1 & "MeanD = " & FormatNumber(meanD, NumDecimal) & vbCrLf
            StrX1 = StrX1 & "VarD  = " & FormatNumber(varD, NumDecimal) & vbCrLf
            StrX1 = StrX1 & "SE    = " & FormatNumber(SE, NumDecimal) & vbCrLf
            StrX1 = StrX1 & "T     = " & FormatNumber(tValue, NumDecimal) & vbCrLf
            StrX1 = StrX1 & "DF    = " & FormatNumber(DF, 0) & vbCrLf
            StrX1 = StrX1 & "p     = " & FormatNumber(pValue, NumDecimal) & vbCrLf
            sOut = sOut & StrX1
        End If
    End Sub

    Public Sub testTwoP(ByVal X1 As Integer, ByVal X2 As Integer, ByVal N1 As Integer, _
    ByVal N2 As Integer, ByRef P1 As Double, ByRef p2 As Double, ByRef Zc As Double, ByRef P As Double, _
    ByVal bOneTailed As Boolean)
        Dim SD As Double, diffP As Double, totalP As Double, dpqTotal As Double

        P1 = X1 / N1 : p2 = X2 / N2
        totalP = (X1 + X2) / (N1 + N2) : dpqTotal = 1 - totalP
        ' Continuity-corrected difference: for 30/100 against 20/100, 0.1 - 0.5 * 0.02 = 0.09. The
        ' pooled p of 0.25 gives SD = 0.0612 and Zc of about 1.47.
        diffP = Abs(P1 - p2) - 0.5 * (1 / N1 + 1 / N2)
        SD = totalP * dpqTotal / N1 + totalP * dpqTotal / N2
        SD = Sqrt(SD)
        Zc = diffP / SD
        P = NormDist(Zc, bOneTailed)
    End Sub

    Public Sub TestVarByLRT(ByRef X As Double(), ByVal N As Integer, ByVal Mean As Double, ByRef Var0 As Double, _
     ByRef Var1 As Double, ByRef X2 As Double, ByRef DF As Integer, ByRef P As Double)
        Dim Lambda As Double, i As Integer, Diff As Double, sumSquareDiff As Double

        For i = 0 To N - 1
            ' Deviations are taken from the supplied Mean, not from the sample mean.
            Diff = X(i) - Mean : sumSquareDiff = sumSquareDiff + Diff * Diff
        Next i
        ' Lambda is the normal likelihood at Var1 over that at Var0. For N = 10, a squared sum of
        ' 20, Var0 = 1 and Var1 = 2, it is 2^-5 * Exp(5) = 4.638, so X2 = 3.07. X2 is negative
        ' when Var1 fits worse.
        Lambda = (Var1 / Var0) ^ (-N / 2) * Exp(0.5 * (1 / Var0 - 1 / Var1) * sumSquareDiff)
        X2 = 2 * Log(Lambda)
        ' One parameter, the variance, is tested.
        DF = 1
        P = 1 - ChiSqd(DF, X2)
    End Sub

    Public Sub IdentifyKeyX(ByRef sYXFile As String, ByVal NumX As Integer, ByVal NumCase As Integer, _
                            ByVal minR1 As Double, ByVal minR2 As Double, Optional ByRef bVarInRow As Boolean = True)
        Dim datStr As String, lineEnd As String, firstStr As String
        Dim keyY(NumCase - 1) As Double, corXY(1, NumCase - 1) As Double, yValue(NumCase - 1) As Double

        Dim findKeyArray(NumX - 1) As Integer, i As Integer, j As Integer, itemAry() As String
        Dim tempRcdAry() As String
        Dim corR(NumCase - 1, NumX - 1) As Double

        datStr = System.IO.File.ReadAllText(sYXFile)
        ' GetLineEnd picks the record separator used for splitting the file.
        lineEnd = GetLineEnd(datStr)

        If bVarInRow Then
            i = InStr(datStr, lineEnd)
            ' The first record holds the NumCase Y values, and the rest of the text holds the X
            ' rows.
            firstStr = Left(datStr, i - 1) : datStr = Mid(datStr, i + 1)
            tempRcdAry = Split(firstStr, vbTab)
            For j = 0 To NumCase - 1
                ' CDbl throws on any field that is not numeric.
                yValue(j) = CDbl(tempRcdAry(j))
            Next j
            tempRcdAry = Split(datStr, lineEnd)
            For j = 0 To NumX - 1
                ' Each following record is one X variable, and its case values fill column j of
                ' corR.
                itemAry = Split(tempRcdAry(j), vbTab)
                For i = 0 To NumCase - 1
                    corR(i, j) = CDbl(itemAry(i))
                Next i
            Next j
        End If
    End Sub

End Module
