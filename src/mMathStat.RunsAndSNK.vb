Imports System.IO

Partial Module mMathStat
#Region "Moving average"
    '------------------------------------------------------------------------------
    'MvAvg uses moving average to smooth the InArray and outputs
    'smoothed array in array dynOutArray. 
    'Parameters:
    '    InArray(0..ArraySize-1): input array to be smoothed;
    '    dynOutArray():           smoothed array;
    '    ArraySize:               size of both arrays;
    '    WindowSize:              size of the smoothing window,an odd
    '                             integer; it determines the number of
    '                             consecutive points to be averaged,
    '                             centered at the target point;
    '                             points beyond the ends count as zero
    '                             when TrailingAsEndVal=False, and as
    '                             equal to the ends when
    '                             TrailingAsEndVal=True.
    '------------------------------------------------------------------------------
    Public Sub MvAvg(ByRef InArray As Object, ByRef dynOutArray As Object, ArraySize As Object, _
                                  WindowSize As Object, TrailingAsEndVal As Boolean)
        Dim i, j, iStart, iStop As Integer
        ' ReDim discards whatever dynOutArray held before. ArraySize 0 yields an empty array.
        ReDim dynOutArray(ArraySize - 1)
        ' For an odd window of 5 this gives offsets -2..2. An even window of 4 gives -2..1, so the
        ' window sits one point to the left.
        iStart = -Int(WindowSize / 2)
        iStop = WindowSize - Int(WindowSize / 2) - 1
        For i = 0 To ArraySize - 1
            ' The slot is reset here because each output is accumulated from a window of inputs.
            dynOutArray(i) = 0
            ' Inside MvAvg the parameter InArray shadows the function InArray.
            For j = (i + iStart) To (i + iStop)
                Select Case j
                    Case Is < 0
                        If TrailingAsEndVal Then
                            dynOutArray(i) = dynOutArray(i) + InArray(0)
                        End If
                    Case Is >= ArraySize
                        If TrailingAsEndVal Then
                            dynOutArray(i) = dynOutArray(i) + InArray(ArraySize - 1)
                        End If
                    Case Else
                        dynOutArray(i) = dynOutArray(i) + InArray(j)
                End Select
            Next j
            ' The divisor is always WindowSize, even when points beyond the ends were counted as
            ' zero. Ends are therefore pulled toward zero when TrailingAsEndVal is False.
            dynOutArray(i) = dynOutArray(i) / WindowSize
        Next i
    End Sub

    '------------------------------------------------------------------------------
    'End of MvAvg.
    '------------------------------------------------------------------------------
    Public Sub MvAvg2(ByRef ArrayY As Object, ByRef IntArrayX As Object, ArraySize As Integer, _
                       WindowSize As Integer)
        'Getting Moving Average of both ArrayY and IntArrayX,
        'calculated using an array of (ArraySize-WindowSize+1)
        'by discarding first (windowsize-1) (ArraySize-WindowSize)th
        'element
        Dim i, k As Integer
        Dim SumY, SumX As Double
        ' WindowSize must not exceed ArraySize. If it does, the loop is skipped and the ReDim
        ' below gets a negative bound.
        For i = 0 To (ArraySize - WindowSize)
            SumY = 0
            SumX = 0
            For k = i To (i + WindowSize - 1)
                SumY = SumY + ArrayY(k)
                SumX = SumX + IntArrayX(k)
            Next k
            ' Writing ArrayY(i) in place is allowed because later windows start at i+1 and never
            ' read index i again. ArraySize 5 with WindowSize 3 averages elements 0-2, 1-3 and 2-4
            ' into slots 0..2.
            ArrayY(i) = SumY / WindowSize
            ' CInt rounds halves to even, so averages of 2.5 and 3.5 both become integers 2 and 4.
            IntArrayX(i) = CInt(SumX / WindowSize)
        Next i
        'Now Reduce the length of array.
        ReDim Preserve ArrayY(ArraySize - WindowSize)
        ' The new length is ArraySize-WindowSize+1; elements past that hold stale inputs and are
        ' dropped.
        ReDim Preserve IntArrayX(ArraySize - WindowSize)
    End Sub
#End Region

    Public Function InArray(ByRef Array1 As Object, SearchItem As Object, _
                            ArraySize As Integer) As Boolean
        Dim i As Integer
        Dim bFound As Boolean = False
        For i = 0 To ArraySize - 1
            ' This is a late-bound comparison. It stops at the first match, and only the first
            ' ArraySize elements are searched.
            If Array1(i) = SearchItem Then
                bFound = True
                Exit For
            End If
        Next i
        Return bFound
    End Function

#Region "Functions"
    '------------------------------------------------------------------------------
    'Function Min3 returns Min of 3 values.
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    'End of Min3.
    '------------------------------------------------------------------------------
    Public Function Min3(ByRef Val1 As Object, ByRef Val2 As Object, _
           ByRef Val3 As Object) As Object

        ' On a tie of Val1 and Val2 the Else branch runs. On a tie with the current minimum, Val3
        ' is returned.
        If Val1 < Val2 Then
            If Val1 < Val3 Then
                Min3 = Val1
            Else
                Min3 = Val3
            End If
        Else
            If Val2 < Val3 Then
                Min3 = Val2
            Else
                Min3 = Val3
            End If
        End If

    End Function

    '------------------------------------------------------------------------------
    'Function Max3 returns Max of 3 values.
    '------------------------------------------------------------------------------
    Public Function Max3(ByRef Val1 As Object, ByRef Val2 As Object, _
          ByRef Val3 As Object) As Object

        ' Ties resolve as in Min3: Val2 over Val1, and Val3 over either.
        If Val1 > Val2 Then
            If Val1 > Val3 Then
                Max3 = Val1
            Else
                Max3 = Val3
            End If
        Else
            If Val2 > Val3 Then
                Max3 = Val2
            Else
                Max3 = Val3
            End If
        End If

    End Function

    '------------------------------------------------------------------------------
    'SameSign returns TRUE if Val1 and Val2 have the same sign,otherwise,
    'returns FALSE.
    'They have the same sign, when their XOR vaue is >= 0
    '------------------------------------------------------------------------------
    Public Function SameSign(ByRef Val1 As Double, ByRef Val2 As Double) As Boolean
        ' CLng rounds to nearest, with halves going to even, so values between -0.5 and 0.5 become
        ' 0. Zero counts as positive, so -0.4 and 3 give True. Values outside the Long range throw
        ' on conversion.
        SameSign = ((CLng(Val1) Xor CLng(Val2)) >= 0)
    End Function
    Public Function AllPositive(ByRef Val1 As Double, ByRef Val2 As Double, ByRef Val3 As Double) As Boolean
        ' Or keeps the sign bit if any rounded value is negative. Zero counts as positive.
        AllPositive = ((CLng(Val1) Or CLng(Val2) Or CLng(Val3)) >= 0)
    End Function

    Public Function AllNegative(ByRef Val1 As Double, ByRef Val2 As Double, _
           ByRef Val3 As Double) As Boolean
        ' And keeps the sign bit only if all three rounded values are negative.
        AllNegative = ((CLng(Val1) And CLng(Val2) And CLng(Val3)) < 0)
    End Function

    Public Function AllZero(ByRef Val1 As Double, ByRef Val2 As Double, _
                  ByRef Val3 As Double) As Boolean
        ' True when all three round to 0, so 0.4 counts as zero.
        AllZero = ((CLng(Val1) Or CLng(Val2) Or CLng(Val3)) = 0)
    End Function

#End Region
#Region "Runs Test for Randomness"
    '----------------------------------------------------------------------
    'RunsTest calculates the statistics of runs test given N1,N2,and the
    'total number of runs, using large sample approximation of mean U, std.
    'able distr. NormDist at N.01b in LISREL 7 Manual.
    '----------------------------------------------------------------------
    Public Sub RunsTest(N1 As Integer, N2 As Integer, NumRun As Integer, _
                        ByRef U As Double, ByRef Sigma As Double, _
                        ByRef Z As Double, ByRef Prob As Double)
        Dim tmp1, tmp2 As Double
        Dim N0, N1p2N2 As Double

        ' The 2.0 makes the product Double, so large N1*N2 cannot overflow Integer. With N1=N2=10,
        ' U=11 and Sigma=sqrt(36000/7600)=2.176.
        N0 = 2.0 * N1 * N2
        N1p2N2 = N1 + N2
        U = (N0 / N1p2N2) + 1.0
        tmp1 = N0 * (N0 - N1p2N2)
        tmp2 = (N1p2N2 ^ 2) * (N1p2N2 - 1)
        ' Sigma is 0 when N1 or N2 is 0 or when N1+N2 is 1. Z then becomes infinite or NaN rather
        ' than raising an error.
        Sigma = Math.Sqrt(tmp1 / tmp2)
        Z = (NumRun - U) / Sigma
        Prob = NormDist(Z, True)
    End Sub

    Public Sub RunsTestBinSeries(ByRef InSeries As Object, ByRef N1 As Integer, _
                                 ByRef N2 As Integer, ByRef NumRuns As Integer, _
                                 ByRef U As Double, ByRef Sigma As Double, _
                                 ByRef Z As Double, ByRef Prob As Double)
        'Performing runs test for randomness on series InSeries that
        'contains 0's and 1's.
        Dim i, iSeriesLen As Integer
        Dim CurrentValue As Object

        ' An empty series has UBound -1, so reading InSeries(0) throws.
        iSeriesLen = UBound(InSeries) + 1

        CurrentValue = InSeries(0)
        ' N1 is added to, not assigned, so the caller must pass N1=0. Series 0,0,1,1,0 gives N1=2,
        ' N2=3 and NumRuns=3.
        N1 += InSeries(0)
        NumRuns = 1
        For i = 1 To iSeriesLen - 1
            N1 += InSeries(i)
            If InSeries(i) <> CurrentValue Then
                NumRuns += 1
                CurrentValue = InSeries(i)
            End If
        Next i
        N2 = iSeriesLen - N1
        RunsTest(N1, N2, NumRuns, U, Sigma, Z, Prob)
    End Sub

#End Region
#Region "Student-Newman-Keuls test for multiple comparisions"
    '----------------------------------------------------------------------
    'SNKTestVar performs Student-Newman-Keuls test for multiple
    'comparisions on variances assuming large sample variances.
    'Reference:
    '  Zar, J.H. 1974. Biostatistical Analysis. Prentiec-Hall,Inc. Page 95.
    '         1984. Page 187.
    'Parameters:
    '  varArray:    input, array of variances ranking in ascending order;
    '  DFArray:     input, array of degree of freedom associated with
    '               variances;
    '  ArraySize:   input, size of varArray;
    '  sOutStr:     input/output, result string;
    '----------------------------------------------------------------------
    Public Sub SNKTestVar(ByRef varArray As Object, ByRef DFArray As Object, _
                          ArraySize As Integer, ByRef sOutStr As String)
        Dim Prob(ArraySize - 1), q(ArraySize - 1), W, Diff_LogVar As Double
        Dim i, j, iStep, k(ArraySize - 1), StrPos As Integer
        Dim strLine As String

        ' k starts as 0..n-1 and goes into the sort, so printed tree numbers are k+1 rather than
        ' sorted positions.
        For i = 0 To ArraySize - 1
            k(i) = i
        Next i
        QuickSort3ArrayA(varArray, DFArray, k, 0, ArraySize - 1)
        ' The report is appended, so text already in sOutStr is kept.
        sOutStr = sOutStr & "==============================================================" & vbCrLf
        sOutStr = sOutStr & "Performing Student-Newman-Keuls test for multiple comparisons," & vbCrLf
        sOutStr = sOutStr & "assuming large-sample variances." & CRCR
        sOutStr = sOutStr & "The q is equivalent to the t statistic and,if you wish," & vbCrLf
        sOutStr = sOutStr & "might be declared significant at 0.05 level if q > 1.96." & vbCrLf
        sOutStr = sOutStr & "Such interpretation,however,is valid only when there is" & vbCrLf
        sOutStr = sOutStr & "only one comparison." & CRCR
        sOutStr = sOutStr & "Ranked sample variances:" & vbCrLf
        sOutStr = sOutStr & "======================================" & vbCrLf
        sOutStr = sOutStr & "Tree    Variance      DF" & vbCrLf
        sOutStr = sOutStr & NF(k(0) + 1, 4, 0) & NF(varArray(0), 12, 5) & _
                            NF(DFArray(0), 8, 0) & " <=== Best" & vbCrLf
        For i = 1 To ArraySize - 1
            sOutStr = sOutStr & NF(k(i) + 1, 4, 0) & NF(varArray(i), 12, 5) & _
                                NF(DFArray(i), 8, 0) & vbCrLf
        Next i
        sOutStr = sOutStr & "======================================" & CRCR
        sOutStr = sOutStr & "Details of the Student-Newman_Keuls test:" & CRCR
        sOutStr = sOutStr & "Prob -the probability of tree i being as good as" & vbCrLf
        sOutStr = sOutStr & "        the best tree,i.e.,tree " & (k(0) + 1) & vbCrLf
        sOutStr = sOutStr & "k    -the number of variances falling within the range" & vbCrLf
        sOutStr = sOutStr & "        between Var(i) and Var(j),including" & vbCrLf
        sOutStr = sOutStr & "        Var(i) and Var(j)." & vbCrLf
        sOutStr = sOutStr & "==============================================================" & vbCrLf
        sOutStr = sOutStr & "Trees          Diff_Log(Var)          q   k     Prob" & vbCrLf
        iStep = 54
        StrPos = 1        'Strpos is index to line continer strline.
        ' Mid only overwrites characters and never grows a string, so the whole table is
        ' preallocated: one 54-character slot per pair, n*(n-1)/2 pairs. Four trees give 6 pairs,
        ' so 324 characters.
        strLine = Space(ArraySize * (ArraySize - 1) / 2 * iStep)
        For i = 0 To ArraySize - 2
            For j = i + 1 To ArraySize - 1
                'SQR(1/ni+1/nj)
                W = Math.Sqrt(1 / DFArray(i) + 1 / DFArray(j))
                'Difference between log variances.
                Diff_LogVar = Math.Log(varArray(j)) - Math.Log(varArray(i))
                ' q(i) and Prob(i) are overwritten for every j; only the current pair is used. The
                ' log ratio is Var(j) over Var(i), taken from sorted positions.
                q(i) = Diff_LogVar / W
                'Probability of getting this q.
                Prob(i) = GetqProb(j - i + 1, q(i))
                If Prob(i) < 0.001 Then
                    Mid(strLine, StrPos) = _
                        FmtStr((k(i) + 1) & " vs. " & (k(j) + 1), 15, True) & _
                        NF(Diff_LogVar, 13, 5) & _
                        NF(q(i), 11, 4) & NF(j - i + 1, 4, 0) & "  < 0.001" & vbCrLf
                ElseIf Prob(i) > 0.5 Then
                    Mid(strLine, StrPos) = _
                        FmtStr((k(i) + 1) & " vs. " & (k(j) + 1), 15, True) & _
                        NF(Diff_LogVar, 13, 5) & _
                        NF(q(i), 11, 4) & NF(j - i + 1, 4, 0) & "    > 0.5" & vbCrLf
                Else
                    Mid(strLine, StrPos) = _
                        FmtStr((k(i) + 1) & " vs. " & (k(j) + 1), 15, True) & _
                        NF(Diff_LogVar, 13, 5) & _
                        NF(q(i), 11, 4) & NF(j - i + 1, 4, 0) & _
                        NF(Prob(i), 9, 4) & vbCrLf
                End If
                ' 54 is the row width: 15+13+11+4 field widths, 9 for Prob or its literal, plus CR
                ' LF. Widening a field without raising iStep makes the next row overwrite this
                ' one.
                StrPos += iStep
            Next j
        Next i
        sOutStr = sOutStr & strLine
        sOutStr = sOutStr & "==============================================================" & vbCrLf
    End Sub

    Public Sub SNKTestMean(ByRef MeanArray As Object, ByRef varArray As Object, _
                        ByRef NArray As Object, _
                        ArraySize As Integer, ByRef OutFile As String)
        '-----------------------------------------------------------------------
        'SNKTestMean performs Student-Newman-Keuls test for multiple
        'comparisions on Means assuming large sample variances.
        'Reference:
        '  Zar, J.H. 1974. Biostatistical Analysis. Prentiec-Hall,Inc. Page 95.
        '         1984. Page 187.
        'Parameters:
        '  MeanArray:    input, array of means ranked in ascending order;
        '  varArray:     input, array of variances corresponding to MeanArray;
        '  NArray:       input, array of numbers of samples used to calculate
        '                mean;
        '  ArraySize:    input, size of varArray;
        '  OutFile:      input, output file name;
        '-----------------------------------------------------------------------
        Dim Diff_Mean As Double, q As Double, W As Double
        Dim MidVar As Double, Prob As Double
        Dim i, j, iStep, k(ArraySize - 1) As Integer
        Dim sOutStr As String

        For i = 0 To ArraySize - 1
            k(i) = i
            ' Only the average of varArray is used, so it is summed before the sort and varArray
            ' is not reordered.
            MidVar += varArray(i)
        Next i
        MidVar = MidVar / ArraySize
        QuickSort3ArrayA(MeanArray, NArray, k, 0, ArraySize - 1)
        sOutStr = "==============================================================" & vbCrLf
        sOutStr += "Performing Student-Newman-Keuls test for multiple comparisons," & vbCrLf
        sOutStr += "assuming large-sample variances." & CRCR
        sOutStr += "The q is equivalent to the t statistic and,if you wish," & vbCrLf
        sOutStr += "might be declared significant at 0.05 level if q(i) > 1.96." & vbCrLf
        sOutStr += "Such interpretation,however,is valid only when there are" & vbCrLf
        sOutStr += "only two topologies being compared." & CRCR
        sOutStr += "Prob-the probability of tree i being as good as" & vbCrLf
        sOutStr += "        the best tree,i.e.,tree " & (k(0) + 1) & vbCrLf
        sOutStr += "k   -the number of variances falling within the range" & vbCrLf
        sOutStr += "        between Var(i) and Var(j),including" & vbCrLf
        sOutStr += "        Var(i) and Var(j)." & CRCR
        sOutStr += "Ranked sample means:" & vbCrLf
        sOutStr += "======================================" & vbCrLf
        sOutStr += "Tree        Mean      DF" & vbCrLf
        sOutStr = sOutStr & NF(k(0) + 1, 4, 0) & NF(MeanArray(0), 12, 5) & _
                            NF(NArray(0), 8, 0) & " <=== Best" & vbCrLf
        For i = 1 To ArraySize - 1
            sOutStr = sOutStr & NF(k(i) + 1, 4, 0) & NF(MeanArray(i), 12, 5) & _
                                NF(NArray(i), 8, 0) & vbCrLf
        Next i
        sOutStr = sOutStr & "======================================" & CRCR
        sOutStr = sOutStr & "Details of the Student-Newman_Keuls test:" & vbCrLf
        sOutStr = sOutStr & "==============================================================" & vbCrLf
        sOutStr = sOutStr & "Trees              Diff_Mean          q   k     Prob" & vbCrLf
        For i = 0 To ArraySize - 2
            For j = i + 1 To ArraySize - 1
                ' Here iStep is the rank span passed to GetqProb, not a row width as in
                ' SNKTestVar.
                iStep = j - i + 1
                'SQR(midvar/2*(1/ni+1/nj))
                W = Math.Sqrt(MidVar / 2 * (1 / NArray(i) + 1 / NArray(j)))
                'Difference between means.
                Diff_Mean = MeanArray(j) - MeanArray(i)
                'Difference between means scaled by W.
                q = Diff_Mean / W
                'Probability of getting this q.
                Prob = GetqProb(iStep, q)
                If Prob < 0.001 Then
                    sOutStr = sOutStr & _
                        FmtStr((k(i) + 1) & " vs. " & (k(j) + 1), 15, True) & _
                        NF(Diff_Mean, 13, 5) & _
                        NF(q, 11, 4) & NF(j - i + 1, 4, 0) & "  < 0.001" & vbCrLf
                ElseIf Prob > 0.5 Then
                    sOutStr = sOutStr & _
                        FmtStr((k(i) + 1) & " vs. " & (k(j) + 1), 15, True) & _
                        NF(Diff_Mean, 13, 5) & _
                        NF(q, 11, 4) & NF(j - i + 1, 4, 0) & "    > 0.5" & vbCrLf
                Else
                    sOutStr = sOutStr & _
                        FmtStr((k(i) + 1) & " vs. " & (k(j) + 1), 15, True) & _
                        NF(Diff_Mean, 13, 5) & _
                        NF(q, 11, 4) & NF(j - i + 1, 4, 0) & _
                        NF(Prob, 9, 4) & vbCrLf
                End If

            Next j
        Next i
        ' The report starts fresh in sOutStr and replaces any existing file at OutFile.
        File.WriteAllText(OutFile, sOutStr)
    End Sub

    Public Function NumDistinct(ByRef InArray As Object, Num As Integer) As Integer
        'Purpose:
        '   as its name says, but only if the input array is sorted first.
        Dim Tmp As Object
        Dim i, iCount As Integer

        ' The count starts at 1 and element 0 is read even when Num is 0. Only changes between
        ' neighbours are counted: 1,1,2,2,3 gives 3, but unsorted 1,2,1 gives 3, not 2.
        iCount = 1
        Tmp = InArray(0)
        For i = 1 To Num - 1
            If InArray(i) <> Tmp Then
                Tmp = InArray(i)
                iCount += 1
            End If
        Next i
        NumDistinct = iCount
    End Function
    Public Sub ComboTest(ByRef OneTailPArray As Object, N As Integer, ByRef X2 As Double, _
                         ByRef DF As Integer, ByRef PX2 As Double, ByRef Zc As Double, ByRef PZc As Double)
        Dim i As Integer

        For i = 0 To N - 1
            ' X2 also accumulates onto the caller's value, so it must start at 0. A probability of
            ' 0 makes Log return -Infinity, so X2 becomes +Infinity.
            X2 = X2 + Math.Log(OneTailPArray(i))
        Next i
        ' Fisher's combination, -2*sum(ln p) with 2N degrees of freedom. For p=0.05 and 0.10,
        ' X2=10.597 and DF=4.
        X2 = -2.0 * X2
        DF = 2 * N
        'Value of Chi square by Chi-squared equation.
        PX2 = 1.0 - ChiSqd(DF, X2)
    End Sub

#End Region
End Module
