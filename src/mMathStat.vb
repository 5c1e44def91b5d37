#Region "mMathStat"
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices

Partial Module mMathStat
    Function MaxValueDbl(ByRef NumArray() As Double, ByVal N As Integer, Optional ByRef Index As Integer = 0) As Double
        'Note: NumArray starts from 0,...,N-1
        'Return the max. value of NumArray().
        'Optionally, return index of the max val.
        Dim i As Integer
        Dim TempIndex As Integer
        Dim TempMax As Double

        ' The value at index 0 is read even when N = 0, so the array must not be empty.
        TempMax = NumArray(0)
        For i = 0 To N - 1
            ' The strict comparison keeps the first index of a tied maximum. Index is 0 when the
            ' first element is the largest.
            If NumArray(i) > TempMax Then
                TempMax = NumArray(i)
                TempIndex = i
            End If
        Next

        Index = TempIndex
        MaxValueDbl = TempMax
    End Function

    Function MinValueDbl(ByRef NumArray() As Double, ByVal N As Integer, Optional ByRef Index As Integer = 0) As Double
        'Note: NumArray starts from 0,...,N-1
        'Return the min. value of NumArray().
        'Optionally, return index of the min val.
        Dim i As Integer
        Dim TempIndex As Integer
        Dim TempMin As Double

        TempMin = NumArray(0)
        For i = 0 To N - 1
            ' The strict comparison keeps the first index of a tied minimum.
            If NumArray(i) < TempMin Then
                TempMin = NumArray(i)
                TempIndex = i
            End If
        Next

        Index = TempIndex
        MinValueDbl = TempMin
    End Function

    Function Correl(ByRef NumArray1() As Double, ByRef NumArray2() As Double, ByVal N As Long) As Double
        ' Object:   Return the Pearson linear corelatin coef. of NumArray1() vs. NumArray2() by the cross product formula using sum of X, Y, X^2, Y^2, XY.
        ' Input:    Two UniVar arrays with N data points.
        ' Output:   r, the Pearson linear corelatin coef.
        ' Ref:      Zar
        Dim i As Integer

        Dim r As Double
        Dim CrossProd As Double

        Dim TempSumX As Double
        Dim TempSumX2 As Double
        Dim TempSumY As Double
        Dim TempSumY2 As Double
        Dim TempSumXY As Double

        Dim TempSSx As Double
        Dim TempSSy As Double
        Dim TempDenom As Double

        ' Whichever button is pressed, the function returns 0.
        If N < 2 Then
            MsgBox("Correl:" & vbCrLf & "The two input arrays each has fewer than 2 elements. Impossible to caculate correlation coeffient.", vbAbortRetryIgnore, "Error!")
            Correl = 0
            Exit Function
        End If

        For i = 0 To N - 1
            TempSumX = TempSumX + NumArray1(i)
            TempSumY = TempSumY + NumArray2(i)
            TempSumX2 = TempSumX2 + Pow(NumArray1(i), 2)
            TempSumY2 = TempSumY2 + Pow(NumArray2(i), 2)
            TempSumXY = TempSumXY + NumArray1(i) * NumArray2(i)
        Next i

        CrossProd = TempSumXY - TempSumX * TempSumY / N
        ' A zero cross-product returns 0 before the denominator is formed. This avoids 0/0 when
        ' both arrays are constant.
        If CrossProd = 0 Then
            r = 0
        Else
            TempSSx = TempSumX2 - Pow(TempSumX, 2) / N
            TempSSy = TempSumY2 - Pow(TempSumY, 2) / N
            TempDenom = TempSSx * TempSSy
            r = CrossProd / Sqrt(TempDenom)
        End If

        Correl = r
    End Function

    Function AutoCorrel(ByRef NumArray() As Double, ByVal N As Long, ByVal Lag As Long) As Double
        ' Object:   Return the Pearson linear autocorelatin coef. of NumArray(i) vs. NumArray(i+Lag) by the cross product formula using sum of X, Y, X^2, Y^2, XY.
        ' Input:    A UniVar array with N data points and the lag.
        ' Output:   r, the autocorelatin coef.
        ' Ref:      Zar
        Dim i As Integer

        Dim r As Double
        Dim CrossProd As Double

        Dim TempSumX As Double
        Dim TempSumX2 As Double
        Dim TempSumY As Double
        Dim TempSumY2 As Double
        Dim TempSumXY As Double

        Dim TempSSx As Double
        Dim TempSSy As Double
        Dim TempDenom As Double

        ' This pairs x(i) with x(i+Lag), which gives N - Lag pairs. Example: N=10 and Lag=3 pair
        ' indices 0..6 with 3..9. Lag must be less than N.
        For i = 0 To N - Lag - 1
            TempSumX = TempSumX + NumArray(i)
            TempSumY = TempSumY + NumArray(i + Lag)
            TempSumX2 = TempSumX2 + Pow(NumArray(i), 2)
            TempSumY2 = TempSumY2 + Pow(NumArray(i + Lag), 2)
            TempSumXY = TempSumXY + NumArray(i) * NumArray(i + Lag)
        Next i

        CrossProd = TempSumXY - TempSumX * TempSumY / (N - Lag)
        If CrossProd = 0 Then
            r = 0
        Else
            TempSSx = TempSumX2 - Pow(TempSumX, 2) / (N - Lag)
            TempSSy = TempSumY2 - Pow(TempSumY, 2) / (N - Lag)
            TempDenom = TempSSx * TempSSy
            r = CrossProd / Sqrt(TempDenom)
        End If

        AutoCorrel = r
    End Function

    Function Correl1YtoNx(ByRef XMat(,) As Double, ByRef Y() As Double, ByVal lNumX As Long, ByVal N As Long) As Double()
        ' Object:   Return r[] of the lNumX X variables (in array XMat(lNumX, N)) vs. the Y variable (in array Y(N)).
        ' Input:    A Y array with N elements and an X array with lNumX X vars X N elements. The XMat array has X variables in rows.
        ' Output:   Function Correl1YtoNx; return vals in CorrCoef().
        ' Ref:      Zar
        Dim i As Integer, j As Integer

        Dim CrossProd As Double

        Dim TempSumXi As Double
        Dim TempSumX2i As Double
        Dim TempSumY As Double
        Dim TempSumY2 As Double
        Dim TempSumXiY As Double

        Dim TempSSxi As Double
        Dim TempSSy As Double
        Dim TempDenom As Double

        ' One coefficient per X row, indexed 0 to lNumX - 1.
        Dim CorrCoef(lNumX - 1) As Double

        ' The Y sums do not depend on i, so they are accumulated once. The per-X sums are reset
        ' for each row of XMat.
        For j = 0 To N - 1
            TempSumY = TempSumY + Y(j)
            TempSumY2 = TempSumY2 + Pow(Y(j), 2)
        Next j

        For i = 0 To lNumX - 1
            TempSumXi = 0
            TempSumX2i = 0
            TempSumXiY = 0
            For j = 0 To N - 1
                TempSumXi = TempSumXi + XMat(i, j)
                TempSumX2i = TempSumX2i + Pow(XMat(i, j), 2)
                TempSumXiY = TempSumXiY + XMat(i, j) * Y(j)
            Next j
            CrossProd = TempSumXiY - TempSumXi * TempSumY / N
            If CrossProd = 0 Then
                CorrCoef(i) = 0
            Else
                TempSSxi = TempSumX2i - Pow(TempSumXi, 2) / N
                TempSSy = TempSumY2 - Pow(TempSumY, 2) / N
                TempDenom = TempSSxi * TempSSy
                CorrCoef(i) = CrossProd / Sqrt(TempDenom)
            End If
        Next i

        Correl1YtoNx = CorrCoef
    End Function

    Function Correl2(ByRef NumArray1() As Double, ByRef NumArray2() As Double, _
        ByVal LowInd As Long, ByVal HighInd As Long, ByRef ReturnSumX As Double) As Double
        ' Object:   Return the Pearson linear corelatin coef. of NumArray1() vs. NumArray2()
        '           by the cross product formula using sum of X, Y, X^2, Y^2, XY.
        ' Input:    Two UniVar arrays, indices of stargtin and ending data point.
        ' Output:   Function Correl2; its big r, the Pearson linear corelatin coef., and a variable ReturnSumX to hold SumX.
        ' Note:     NumArray starts from 0,...,N-1
        ' Ref:      Zar
        Dim i As Long
        Dim N As Long
        Dim r As Double
        Dim CrossProd As Double

        Dim TempSumX As Double
        Dim TempSumX2 As Double
        Dim TempSumY As Double
        Dim TempSumY2 As Double
        Dim TempSumXY As Double

        Dim TempSSx As Double
        Dim TempSSy As Double
        Dim TempDenom As Double

        ' The number of data points
        N = HighInd - LowInd + 1

        ' LowInd and HighInd are both included. Example: 2 to 5 gives N = 4 points.
        For i = LowInd To HighInd
            TempSumX = TempSumX + NumArray1(i)
            TempSumY = TempSumY + NumArray2(i)
            TempSumX2 = TempSumX2 + Pow(NumArray1(i), 2)
            TempSumY2 = TempSumY2 + Pow(NumArray2(i), 2)
            TempSumXY = TempSumXY + NumArray1(i) * NumArray2(i)
        Next i

        CrossProd = TempSumXY - TempSumX * TempSumY / N
        If CrossProd = 0 Then
            r = 0
        Else
            TempSSx = TempSumX2 - Pow(TempSumX, 2) / N
            TempSSy = TempSumY2 - Pow(TempSumY, 2) / N
            TempDenom = TempSSx * TempSSy
            r = CrossProd / Sqrt(TempDenom)
        End If

        ReturnSumX = TempSumX

        Correl2 = r
    End Function

    ' Both purposes: construct corr mat and index and cov to monitor the corr struct.
    Function GetCorrMat(ByRef InMat(,) As Double, ByRef OutCorrMat(,) As Double, ByVal NumCase As Long, ByVal NumVar As Long, Optional ByVal bVarInCol As Boolean = True) As Boolean
        ' Object:   Construct corr mat and index and coVar to monitor the corr struct.
        '           Use summary stat method: r=Ssxy/(Ssx*Ssy)^.5.
        Dim i As Long, j As Long, k As Long
        Dim TempSSxy As Double, TempSScp As Double
        Dim Temp_a As Double, Temp_b As Double, Temp_c As Double, Temp_d As Double, Temp_e As Double
        ' Only the strict lower triangle (i > j) is written. The diagonal and the upper triangle
        ' of OutCorrMat are left as they were.
        If bVarInCol Then
            For i = 1 To NumVar - 1
                For j = 0 To i - 1
                    Temp_a = 0
                    Temp_b = 0
                    Temp_c = 0
                    Temp_d = 0
                    Temp_e = 0
                    For k = 0 To NumCase - 1
                        Temp_a = Temp_a + InMat(k, i) * InMat(k, j)
                        Temp_b = Temp_b + InMat(k, i)
                        Temp_c = Temp_c + InMat(k, j)
                        Temp_d = Temp_d + InMat(k, i) * InMat(k, i)
                        Temp_e = Temp_e + InMat(k, j) * InMat(k, j)
                    Next

                    TempSSxy = Temp_a - Temp_b * Temp_c / NumCase
                    TempSScp = (Temp_d - Temp_b * Temp_b / NumCase) * (Temp_e - Temp_c * Temp_c / NumCase)
                    TempSScp = System.Math.Sqrt(TempSScp)

                    ' A constant variable makes TempSScp zero. Double division then yields NaN or
                    ' infinity rather than raising an exception.
                    OutCorrMat(i, j) = TempSSxy / TempSScp
                Next
            Next

        Else
            For i = 1 To NumVar - 1
                For j = 0 To i - 1
                    Temp_a = 0
                    Temp_b = 0
                    Temp_c = 0
                    Temp_d = 0
                    Temp_e = 0
                    For k = 0 To NumCase - 1
                        Temp_a = Temp_a + InMat(i, k) * InMat(j, k)
                        Temp_b = Temp_b + InMat(i, k)
                        Temp_c = Temp_c + InMat(j, k)
                        Temp_d = Temp_d + InMat(i, k) * InMat(i, k)
                        Temp_e = Temp_e + InMat(j, k) * InMat(j, k)
                    Next

                    TempSSxy = Temp_a - Temp_b * Temp_c / NumCase
                    TempSScp = (Temp_d - Temp_b * Temp_b / NumCase) * (Temp_e - Temp_c * Temp_c / NumCase)
                    TempSScp = System.Math.Sqrt(TempSScp)

                    OutCorrMat(i, j) = TempSSxy / TempSScp
                Next
            Next
        End If

        ' This is returned on every path.
        GetCorrMat = True
    End Function

    Function CrossProduct(ByRef NumArray1() As Double, ByRef NumArray2() As Double, ByVal N As Integer) As Double
        ' Object:   Return the cross product as in r=CP/Sqrt(SSxy*SSy) of NumArray1() and NumArray2().
        ' Input:    Two UniVar arrays with N data points.
        ' Output:   CrossProd, the cross product.
        ' Note:     NumArray starts from 0,...,N-1
        ' Ref:      Zar
        Dim i As Integer
        Dim CrossProd As Double

        Dim TempSumX As Double
        Dim TempSumY As Double
        Dim TempSumXY As Double

        If N < 2 Then
            Dim iAns As Object
            iAns = MsgBox("CrossProduct:" & vbCrLf & "the two input arrays each has <2 elements. Impossible to caculate crossproduct.", vbAbortRetryIgnore, "Error!")
            ' Only Ignore returns 0. Any other answer is passed to RaiseErr.
            If iAns = MsgBoxResult.Ignore Then
                CrossProduct = 0
                Exit Function
            Else
                Call RaiseErr("CrossProduct", "The two input arrays each has <2 elements. Impossible to caculate crossproduct.")
                Exit Function
            End If
        End If

        For i = 0 To N - 1
            TempSumX = TempSumX + NumArray1(i)
            TempSumY = TempSumY + NumArray2(i)
            TempSumXY = TempSumXY + NumArray1(i) * NumArray2(i)
        Next i

        CrossProd = TempSumXY - TempSumX * TempSumY / N

        CrossProduct = CrossProd
    End Function

    Function CorrelWithMissing(ByRef DataMatVarInCol(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal Col1 As Integer, ByVal Col2 As Integer, ByVal MissingVal As Double) As Double
        ' Object:   calculate the correlation relationship for 2 vars in 2 cols with missing values.
        ' Inputs:   DataMatVarInCol, Datamat with vars in cols; Col1, Col2, Ind for each var; MissingVal, the missing value.
        ' Output:   BigR, big R, the correlation coefficient.
        Dim RowInd As Integer
        Dim BigR As Double
        Dim TempN As Integer, TempSSxy As Double, TempSSx As Double, TempSSy As Double
        Dim TempSumX As Double, TempSumX2 As Double, TempSumY As Double, TempSumY2 As Double, TempSumXY As Double

        For RowInd = 0 To NumRow - 1
            ' A row counts only if both columns differ from MissingVal, so each pair of columns
            ' may use a different set of rows.
            If DataMatVarInCol(RowInd, Col1) <> MissingVal AndAlso DataMatVarInCol(RowInd, Col2) <> MissingVal Then
                TempSumXY = TempSumXY + DataMatVarInCol(RowInd, Col1) * DataMatVarInCol(RowInd, Col2)
                TempSumX = TempSumX + DataMatVarInCol(RowInd, Col1)
                TempSumY = TempSumY + DataMatVarInCol(RowInd, Col2)
                TempSumX2 = TempSumX2 + Pow(DataMatVarInCol(RowInd, Col1), 2)
                TempSumY2 = TempSumY2 + Pow(DataMatVarInCol(RowInd, Col2), 2)
                TempN = TempN + 1
            End If
        Next

        ' This is the n-scaled form. Multiplying each sum-of-squares term by n cancels in the
        ' ratio. Example: x=1,2,3 and y=2,4,6 give 12 / (Sqrt(6)*Sqrt(24)) = 1.
        TempSSxy = TempN * TempSumXY - TempSumX * TempSumY
        TempSSx = Sqrt(TempN * TempSumX2 - TempSumX * TempSumX)
        TempSSy = Sqrt(TempN * TempSumY2 - TempSumY * TempSumY)
        BigR = TempSSxy / (TempSSx * TempSSy)

        CorrelWithMissing = BigR
    End Function

    Sub GetCorrMatWithMissing(ByRef DataMat(,) As Double, ByRef CorrMat(,) As Double, ByVal NumRow As Long, ByVal NumCol As Long, ByVal MissingVal As Double)
        ' Object:   Heavy duty version for calculating correlation relationship among 2 vars with missing values.
        ' Input:    DataMat, Data matrix with vars in cols; missingval
        ' Output:   CorrMat(,), the correlation coeffient for each pair of vars
        Dim i As Integer, j As Integer

        For i = 1 To NumCol - 1
            For j = 0 To i - 1
                CorrMat(i, j) = CorrelWithMissing(DataMat, NumRow, NumCol, i, j, MissingVal)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Intercept and Slope are passed ByVal, but only the array reference is copied, so the element
    ''' writes below still reach the caller's arrays. A ReDim of either one here would not reach the
    ''' caller.
    ''' </summary>
    Sub CorrelRegMatWithMissing(ByRef InMatCol(,) As Double, ByVal NumRow As Long, ByVal NumCol As Long, ByRef CorrMat(,) As Double, ByVal Intercept(,) As Double, ByVal Slope(,) As Double, ByVal MissingVal As Double)
        ' Object:   Calculate the correlation and regression for all pairs of vars with missing values.
        ' Input:    InMatCol, Datamat with vars in col; MissingVal, the missing value.
        ' Output:   CorrMat(,), the correlation coeffient, Slope(,) and Intercept(,) for each pair of vars
        Dim NotDoTheCalculation As Boolean
        Dim TempSSxy As Double
        Dim i As Long, j As Long, k As Long, n As Long
        Dim TempSumX As Double, TempSumX2 As Double, TempSumY As Double, TempSumY2 As Double, TempSumXY As Double
        Dim XStError As Double, YStError As Double, TempVal As Double

        For i = 1 To NumCol - 1
            For j = 0 To i - 1
                TempSumXY = 0
                TempSumX = 0
                TempSumY = 0
                TempSumX2 = 0
                TempSumY2 = 0
                n = 0
                For k = 0 To NumRow - 1
                    If InMatCol(k, i) <> MissingVal AndAlso InMatCol(k, j) <> MissingVal Then
                        TempSumXY = TempSumXY + InMatCol(k, i) * InMatCol(k, j)
                        TempSumX = TempSumX + InMatCol(k, i)
                        TempSumY = TempSumY + InMatCol(k, j)
                        TempSumX2 = TempSumX2 + Pow(InMatCol(k, i), 2)
                        TempSumY2 = TempSumY2 + Pow(InMatCol(k, j), 2)
                        n = n + 1
                    End If
                Next

                TempSSxy = n * TempSumXY - TempSumX * TempSumY
                NotDoTheCalculation = False
                TempVal = n * TempSumX2 - TempSumX * TempSumX
                If TempVal <= 0 Then
                    NotDoTheCalculation = True
                Else
                    XStError = Sqrt(TempVal)
                End If

                If NotDoTheCalculation = False Then
                    TempVal = n * TempSumY2 - TempSumY * TempSumY
                    ' This is only reached when the x term passed. YStError is read only when both
                    ' terms are positive, so a value left over from an earlier pair is never used.
                    If TempVal <= 0 Then
                        NotDoTheCalculation = True
                    Else
                        YStError = Sqrt(TempVal)
                    End If
                End If
                ' Either variance term is zero or negative, for example a constant column, too few
                ' complete rows, or rounding. A small positive correlation and a zero slope are
                ' stored instead of dividing by zero.
                If NotDoTheCalculation Then
                    CorrMat(i, j) = 0.0000001
                    Slope(i, j) = 0
                    ' With no complete row pair the intercept is set to 5. Otherwise it is the
                    ' mean of column j over the complete rows, which is the fitted line when the
                    ' slope is 0.
                    If n = 0 Then
                        Intercept(i, j) = 5
                    Else
                        Intercept(i, j) = TempSumY / n
                    End If
                Else
                    CorrMat(i, j) = TempSSxy / (XStError * YStError)
                    ' This is the least-squares regression of column j (as y) on column i (as x).
                    ' The denominator was already checked to be positive above, so n is at least 1
                    ' here. Example: x=1,2,3 and y=2,4,6 give (84-72)/(42-36) = 2, and the
                    ' intercept is (12-2*6)/3 = 0.
                    Slope(i, j) = (n * TempSumXY - TempSumX * TempSumY) / (n * TempSumX2 - TempSumX * TempSumX)
                    Intercept(i, j) = (TempSumY - Slope(i, j) * TempSumX) / n
                End If
            Next
        Next
    End Sub

    ' Both purposes: construct cov mat and index and cov to monitor the cov struct.
    Function GetCovMat(ByRef InMat(,) As Double, ByRef OutCovMat(,) As Double, ByVal NumCase As Long, ByVal NumVar As Long, Optional ByVal bVarInCol As Boolean = True) As Boolean
        ' Object:   Construct cov mat and index and coVar to monitor the cov struct.
        ' Note:     The OutCovMat has only lower triangle element;
        '           The diagonal is the sample variance for that var.
        Dim CPMat(,) As Double, TempCoVar As Double
        Dim i As Long, j As Long
        Dim MultMean() As Double

        If bVarInCol Then
            ReDim CPMat(NumVar - 1, NumVar - 1)
            ReDim MultMean(NumVar - 1)
            ' GetCPLM ReDims MultMean itself because it is passed ByRef, so the ReDim just above
            ' is replaced. In the shown GetCPLM the result is always True.
            If GetCPLM(InMat, CPMat, NumCase, NumVar, MultMean, bVarInCol) = False Then
                GetCovMat = False
                Exit Function
            End If

            For i = 1 To NumVar - 1
                For j = 0 To i - 1
                    ' Off-diagonal entries divide the centred cross-products by NumCase - 1, like
                    ' the diagonal below, so all are sample covariances as the note says.
                    OutCovMat(i, j) = CPMat(i, j) / (NumCase - 1)
                Next
            Next
            For j = 0 To NumVar - 1
                TempCoVar = 0
                For i = 0 To NumCase - 1
                    TempCoVar = TempCoVar + (InMat(i, j) - MultMean(j)) ^ 2
                Next
                OutCovMat(j, j) = TempCoVar / (NumCase - 1)
            Next
        Else
            ReDim CPMat(NumCase - 1, NumCase - 1)
            ReDim MultMean(NumCase - 1)
            ' The counts are passed in swapped order, so that inside GetCPLM the dimension being
            ' correlated is the first index of InMat.
            If GetCPLM(InMat, CPMat, NumVar, NumCase, MultMean, bVarInCol) = False Then
                GetCovMat = False
                Exit Function
            End If

            For i = 1 To NumCase - 1
                For j = 0 To i - 1
                    OutCovMat(i, j) = CPMat(i, j) / (NumVar - 1)
                Next
            Next
            For i = 0 To NumCase - 1
                TempCoVar = 0
                For j = 0 To NumVar - 1
                    TempCoVar = TempCoVar + (InMat(i, j) - MultMean(i)) ^ 2
                Next
                OutCovMat(i, i) = TempCoVar / (NumVar - 1)
            Next
        End If

        GetCovMat = True
    End Function

    Function CovWithMissing(ByRef DataMatVarInCol(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal Col1 As Integer, ByVal Col2 As Integer, ByVal MissingVal As Double) As Double
        ' Object:   calculate the covariation for 2 vars in 2 cols with missing values.
        ' Inputs:   DataMatVarInCol, Datamat with vars in cols; Col1, Col2, Ind for each var; MissingVal, the missing value.
        ' Output:   the covariance.
        Dim RowInd As Integer
        Dim TempN As Integer
        Dim TempSumX As Double, TempSumY As Double, TempSumXY As Double

        For RowInd = 0 To NumRow - 1
            If DataMatVarInCol(RowInd, Col1) <> MissingVal AndAlso DataMatVarInCol(RowInd, Col2) <> MissingVal Then
                TempSumXY = TempSumXY + DataMatVarInCol(RowInd, Col1) * DataMatVarInCol(RowInd, Col2)
                TempSumX = TempSumX + DataMatVarInCol(RowInd, Col1)
                TempSumY = TempSumY + DataMatVarInCol(RowInd, Col2)
                TempN = TempN + 1
            End If
        Next

        ' Population covariance, divided by n. Example: x=1,2,3 and y=2,4,6 give (28-24)/3, about
        ' 1.333. With no complete rows, TempN = 0 makes the result NaN.
        CovWithMissing = (TempSumXY - TempSumX * TempSumY / TempN) / (TempN)
    End Function

    Function CovWithMissing2(ByRef DataMatVarInCol(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal Col1 As Integer, ByVal Col2 As Integer, ByVal MissingVal As Double) As Double
        ' Object:   calculate the covariation for 2 vars in 2 cols with missing values.
        ' Inputs:   DataMatVarInCol, Datamat with vars in cols; Col1, Col2, Ind for each var; MissingVal, the missing value.
        ' Output:   the sample covariance.
        Dim RowInd As Integer
        Dim TempN As Integer
        Dim TempSumX As Double, TempSumY As Double, TempSumXY As Double

        For RowInd = 0 To NumRow - 1
            If DataMatVarInCol(RowInd, Col1) <> MissingVal AndAlso DataMatVarInCol(RowInd, Col2) <> MissingVal Then
                TempSumXY = TempSumXY + DataMatVarInCol(RowInd, Col1) * DataMatVarInCol(RowInd, Col2)
                TempSumX = TempSumX + DataMatVarInCol(RowInd, Col1)
                TempSumY = TempSumY + DataMatVarInCol(RowInd, Col2)
                TempN = TempN + 1
            End If
        Next

        ' Sample covariance, divided by n - 1. The same example gives (28-24)/2 = 2. At least two
        ' complete rows are needed.
        CovWithMissing2 = (TempSumXY - TempSumX * TempSumY / TempN) / (TempN - 1)
    End Function

    Sub GetCovMatWithMissing(ByRef DataMat(,) As Double, ByRef CovMat(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal ProgressBar1 As System.Windows.Forms.ProgressBar, ByVal MissingVal As Double)
        ' Object:   Calculate the covariance relationship between 2 vars with missing values.
        ' Input:    DataMat, Datamat with vars in cols; MissingVal, the missing value.
        ' Output:   CovMat(,), the covariance for each pair of vars
        Dim i As Integer, j As Integer, N As Integer, NumActive As Integer
        Dim SumSq As Double, SumX As Double

        With ProgressBar1
            .Minimum = 0
            ' The number of lower-triangle pairs, for example NumCol = 5 gives 10. The product of
            ' two consecutive integers is always even, so "/" gives a whole number before it is
            ' converted to Integer.
            .Maximum = NumCol * (NumCol - 1) / 2
        End With

        For i = 1 To NumCol - 1
            For j = 0 To i - 1
                CovMat(i, j) = CovWithMissing(DataMat, NumRow, NumCol, i, j, MissingVal)
                ' Value is set before N is incremented, so it runs from 0 to Maximum - 1 and never
                ' exceeds Maximum.
                ProgressBar1.Value = N
                N = N + 1
            Next
        Next

        ' The bar is reused for the diagonal pass with one step per column, then reset to 0 at the
        ' end.
        ProgressBar1.Maximum = NumCol
        For j = 0 To NumCol - 1
            SumSq = 0
            SumX = 0
            NumActive = 0
            For i = 0 To NumRow - 1
                If DataMat(i, j) <> MissingVal Then
                    SumSq = SumSq + DataMat(i, j) ^ 2
                    SumX = SumX + DataMat(i, j)
                    NumActive = NumActive + 1
                End If
            Next
            ' Sample variance over the rows without the missing value: (n*Sum(x^2) - Sum(x)^2) /
            ' (n*(n-1)). Example: x=1,2,3 gives (42-36)/6 = 1. At least 2 such rows are needed.
            CovMat(j, j) = (NumActive * SumSq - SumX ^ 2) / (NumActive * (NumActive - 1))
            ProgressBar1.Value = j
        Next
        ProgressBar1.Value = 0
    End Sub

    Sub GetCovMatWithMissing2(ByRef DataMat(,) As Double, ByRef CovMat(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal MissingVal As Double)
        ' Object:   Calculate the covariance relationship between 2 vars with missing values.
        Dim i As Integer, j As Integer, NumActive As Integer
        Dim SumSq As Double, SumX As Double

        For i = 1 To NumCol - 1
            For j = 0 To i - 1
                CovMat(i, j) = CovWithMissing2(DataMat, NumRow, NumCol, i, j, MissingVal)
            Next
        Next

        For j = 0 To NumCol - 1
            SumSq = 0
            SumX = 0
            NumActive = 0
            For i = 0 To NumRow - 1
                If DataMat(i, j) <> MissingVal Then
                    SumSq = SumSq + DataMat(i, j) ^ 2
                    SumX = SumX + DataMat(i, j)
                    NumActive = NumActive + 1
                End If
            Next
            CovMat(j, j) = (NumActive * SumSq - SumX ^ 2) / (NumActive * (NumActive - 1))
        Next
    End Sub

    Function GetPartialR23(R23 As Double, R12 As Double, R13 As Double) As Double
        ' Object:   Return partial corr coef between var 2 and 3 with var1 partialled out.
        Dim R As Double
        ' Example: R23=0.5, R12=0.6 and R13=0.4 give (0.5-0.24)/Sqrt(0.64*0.84) = 0.26/0.7332,
        ' about 0.355. If R12 or R13 is +1 or -1 the denominator is zero.
        R = (R23 - R12 * R13) / Math.Sqrt((1 - R12 * R12) * (1 - R13 * R13))

        GetPartialR23 = R
    End Function

    Function GetCPLM(ByRef InMat(,) As Double, ByRef CPMat(,) As Double, ByVal NumCase As Long, ByVal NumVar As Long, ByRef OutMultMean() As Double, Optional ByVal bVarInCol As Boolean = True) As Boolean
        ' Object:   Return CPMat of invMat with x in col and mean of each col.
        Dim i As Integer, j As Integer, k As Integer
        ' The array passed in by the caller is replaced.
        ReDim OutMultMean(NumVar - 1)
        GetMultMean(InMat, OutMultMean, NumVar, NumCase, bVarInCol)

        If bVarInCol Then
            ' Centred cross-products Sum((x-mean x)*(y-mean y)) are stored for the strict lower
            ' triangle only.
            For j = 1 To NumVar - 1
                For i = 0 To j - 1
                    CPMat(j, i) = 0
                    For k = 0 To NumCase - 1
                        CPMat(j, i) = CPMat(j, i) + (InMat(k, j) - OutMultMean(j)) * (InMat(k, i) - OutMultMean(i))
                    Next
                Next
            Next
        Else
            For j = 1 To NumVar - 1
                For i = 0 To j - 1
                    CPMat(j, i) = 0
                    For k = 0 To NumCase - 1
                        CPMat(j, i) = CPMat(j, i) + (InMat(j, k) - OutMultMean(j)) * (InMat(i, k) - OutMultMean(i))
                    Next
                Next
            Next
        End If

        GetCPLM = True
    End Function

    Sub TransformXLDistMat(ByRef XLDistMat() As Double, ByVal MatSize As Integer, ByRef NewXLDistMat() As Double)
        Dim XLDistCol() As Double
        Dim LenXLDistMat As Long
        Dim MaxVal As Double

        ' The number of strict lower-triangle entries, for example MatSize = 4 gives 6.
        LenXLDistMat = MatSize * (MatSize - 1) / 2
        ReDim XLDistCol(LenXLDistMat - 1)

        LowerMat2Col(XLDistMat, MatSize, XLDistCol)
        MaxVal = MaxValueDbl(XLDistCol, LenXLDistMat)
        For i As Integer = 0 To LenXLDistMat - 1
            ' This scales the distances so the largest becomes 1. A maximum of 0 makes every entry
            ' NaN.
            XLDistCol(i) = XLDistCol(i) / MaxVal
        Next

        Col2LowerMat(XLDistCol, LenXLDistMat, NewXLDistMat, MatSize)

    End Sub

    Function Factorial(ByVal Number As Long) As Double
        'Pass in a positive integer. Returns its factorial.
        ' Object:   Return the factorial of an integer.
        If Number < 2 Then
            Factorial = 1
            Exit Function
        End If

        Dim factor As Long
        factor = Number

        Select Case factor
            ' Values up to 20 are exact. Larger entries carry about 15 significant digits, the
            ' precision of a Double.
            Case 2 To 40
                Select Case factor
                    Case 2
                        Factorial = 2
                    Case 3
                        Factorial = 6
                    Case 4
                        Factorial = 24
                    Case 5
                        Factorial = 120
                    Case 6
                        Factorial = 720
                    Case 7
                        Factorial = 5040
                    Case 8
                        Factorial = 40320
                    Case 9
                        Factorial = 362880
                    Case 10
                        Factorial = 3628800
                    Case 11
                        Factorial = 39916800
                    Case 12
                        Factorial = 479001600
                    Case 13
                        Factorial = 6227020800
                    Case 14
                        Factorial = 87178291200
                    Case 15
                        Factorial = 1307674368000
                    Case 16
                        Factorial = 20922789888000
                    Case 17
                        Factorial = 355687428096000
                    Case 18
                        Factorial = 6402373705728000
                    Case 19
                        Factorial = 121645100408832000
                    Case 20
                        Factorial = 2432902008176640000
                    Case 21
                        Factorial = 5.10909421717094E+19
                    Case 22
                        Factorial = 1.12400072777761E+21
                    Case 23
                        Factorial = 2.5852016738885E+22
                    Case 24
                        Factorial = 6.20448401733239E+23
                    Case 25
                        Factorial = 1.5511210043331E+25
                    Case 26
                        Factorial = 4.03291461126606E+26
                    Case 27
                        Factorial = 1.08888694504184E+28
                    Case 28
                        Factorial = 3.04888344611714E+29
                    Case 29
                        Factorial = 8.8417619937397E+30
                    Case 30
                        Factorial = 2.65252859812191E+32
                    Case 31
                        Factorial = 8.22283865417792E+33
                    Case 32
                        Factorial = 2.63130836933693E+35
                    Case 33
                        Factorial = 8.68331761881188E+36
                    Case 34
                        Factorial = 2.95232799039604E+38
                    Case 35
                        Factorial = 1.03331479663861E+40
                    Case 36
                        Factorial = 3.71993326789901E+41
                    Case 37
                        Factorial = 1.37637530912263E+43
                    Case 38
                        Factorial = 5.23022617466601E+44
                    Case 39
                        Factorial = 2.03978820811974E+46
                    Case 40
                        Factorial = 8.15915283247898E+47
                End Select
            Case Else
                ' Above 40 the value is taken from the log-gamma, since Gamma(n+1) = n!. A Double
                ' cannot hold n! above 170.
                Factorial = Exp(LnGamma(Number + 1))
        End Select

    End Function

    Function TetraNomial(Numerator As Long, Denom1 As Long, Denom2 As Long, Denom3 As Long, Denom4 As Long) As Object
        ' Object:   Return the value of a tetranomial with denominator Denom=Denom1!/(Denom2!*Denom3!*Denom4!)
        Dim TempVal As Double

        ' The sum is formed in log space, so the large factorials in the terms do not have to fit
        ' in a Double. The result is Numerator! / (Denom1! * Denom2! * Denom3! * Denom4!).
        ' Example: 4,1,1,1,1 gives 24.
        TempVal = LnGamma(Numerator + 1) - LnGamma(Denom1 + 1) - LnGamma(Denom2 + 1) - LnGamma(Denom3 + 1) - LnGamma(Denom4 + 1)
        TetraNomial = Exp(TempVal)
    End Function

    Sub Obs2Exp(FreqMat As Object, NumRow As Integer, NumCol As Integer, ExpMat(,) As Double, RowSum() As Double, ColSum() As Double, total As Double)
        ' Purpose:  Conver from observed freq to expcted freq in a contigency table.
        Dim i As Long, j As Long
        Dim NumCm1Row As Long, NumCm1Col As Long

        NumCm1Row = NumRow - 1
        NumCm1Col = NumCol - 1

        ' With a single row or column the outputs are left untouched.
        If NumRow = 1 Or NumCol = 1 Then
            MsgBox("The input is an array, not an matrix", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' The function Crosstab. can only handles matrix 2 X 2 or bigger.
        For i = 0 To NumRow - 1
            RowSum(i) = 0
        Next
        For j = 0 To NumCol - 1
            ColSum(j) = 0
        Next
        For i = 0 To NumRow - 1
            For j = 0 To NumCol - 1
                ExpMat(i, j) = 0
            Next
        Next
        total = 0
        For i = 0 To NumRow - 1
            For j = 0 To NumCol - 1
                RowSum(i) = RowSum(i) + FreqMat(i, j)
                ColSum(j) = ColSum(j) + FreqMat(i, j)
                total = total + FreqMat(i, j)
            Next
        Next
        For i = 0 To NumCm1Row
            For j = 0 To NumCm1Col
                ' Expected count = row sum * column sum / total. Example: [[10,20],[30,40]] gives
                ' 30*40/100 = 12 for the first cell. A zero total makes every cell NaN.
                ExpMat(i, j) = RowSum(i) * ColSum(j) / total
            Next
        Next
    End Sub

End Module
#End Region
