Option Strict Off
Option Explicit On


Partial Module mMathStat

    'REGRESSION
    '********************************************************************
    '   ROUTINE: RegLS (XArray, YArray, NumCase, Intercept, Slope, SigmaSlope,
    '              PearsonR, T, Prob)
    '
    '   PURPOSE: Perform an ordinary least squares linear regression on
    '              a set of data.
    '
    '    USAGE: Errors:
    '           On Error GoTo <ERR_HANDLER LABEL>
    '
    '        In: <ARRAY NAME> (e.g., XData (10), etc.)
    '            <NUMBER OF POINTS> (e.g, NumCases% = 10)
    '
    '       Out: <VARIABLE NAMES> (e.g., Intt#, Slope#, etc.)
    '
    '  EXAMPLE:
    '
    '   MODIFIED: 8/98 to make compatible with Visual Basic
    '
    '********************************************************************

    Public Sub RegLS(ByRef XArray As Object, ByRef YArray As Object, ByVal NumCase As Integer, ByRef Intercept As Double, ByRef Slope As Double, ByRef SigmaSlope As Double, ByRef PearsonR As Double, ByRef T As Double, ByRef Prob As Double)
        Dim MeanX, MeanY, SXX, SXY, SumDY, SumDX, SumDYDX, SS As Double
        Dim SumYY, SumDX2, SYY As Double
        Dim ii As Integer


        SumDX = 0 : SumDY = 0 : SumDYDX = 0 : SumDX2 = 0
        For ii = 0 To NumCase - 1
            SumDX = SumDX + XArray(ii)
            SumDY = SumDY + YArray(ii)
            SumDYDX = SumDYDX + XArray(ii) * YArray(ii)
            SumDX2 = SumDX2 + XArray(ii) ^ 2
            SumYY = SumYY + YArray(ii) ^ 2
        Next ii

        MeanX = SumDX / NumCase
        MeanY = SumDY / NumCase
        ' Centred sums use the one-pass formula; for example, x = 1,2,3 gives 14 - 36/3 = 2. If
        ' every x is equal, SXX is 0 and Slope becomes Infinity or NaN, since Double division
        ' raises no exception.
        SXX = SumDX2 - (SumDX ^ 2) / NumCase
        SYY = SumYY - (SumDY ^ 2) / NumCase
        SXY = SumDYDX - (SumDX * SumDY) / NumCase
        Slope = SXY / SXX
        Intercept = MeanY - (Slope * MeanX)
        PearsonR = SXY / ((SXX * SYY) ^ 0.5)
        ' SYY*(1-r^2) is the residual sum of squares. The (NumCase-1) factor cancels against the
        ' division in the next line, leaving residual/(NumCase-2)/SXX, so NumCase must be at least
        ' 3.
        SS = SYY * ((1 - (PearsonR ^ 2)) * (NumCase - 1) / (NumCase - 2))
        SigmaSlope = (SS / (NumCase - 1) / SXX) ^ 0.5
        T = Slope / SigmaSlope
        Prob = TArea(Math.Abs(T), NumCase - 2)

    End Sub
    '********************************************************************
    '   ROUTINE: RegLSThroOrigin
    '
    '   PURPOSE: Performs an ordinary least squares one parameter (slope)
    '              linear fit of y = sum over all i of m * x(i).  In other
    '              words, the best straight line fit is forced through the
    '              origin.
    '
    '   PASSED: XArray(), YArray(), NumCase
    '
    '   RETURNED: Slope, SigmaSlope, T, Prob, MultipleR
    '
    '    USAGE: Errors:
    '           On Error Goto <ERR_LABEL>
    '
    '   CREATED: 6/98 for Visual Basic
    '
    '   MODIFIED: 7/98 to make a one parameter linear
    '               least squares fit.
    '
    '********************************************************************

    Public Sub RegLSThroOrigin(ByRef XArray As Object, ByRef YArray As Object, ByVal NumCase As Integer, ByRef Slope As Double, ByRef SigmaSlope As Double, ByRef T As Double, ByRef Prob As Double, ByRef MultipleR As Double)
        Dim SS As Double   'sum of the squares of the x values
        Dim p As Double   'sum of the products x(i)*y(i)
        Dim q As Double   'sum of the y(i)^2
        Dim vSSquare As Double
        Dim df As Integer 'degrees of freedom
        Dim i As Integer
        Dim vSigmaSquare As Double    'sum of the variances (ljk - Lj L.k/n)

        SS = 0.0#
        p = 0.0#
        q = 0.0#

        For i = 0 To NumCase - 1
            p = p + (XArray(i) * YArray(i))
            SS = SS + (XArray(i) ^ 2)
            q = q + (YArray(i) ^ 2)
        Next i

        ' With no intercept, p^2/SS is the explained sum of squares about zero. MultipleR is
        ' therefore uncentred and is not the Pearson r of RegLS.
        vSSquare = p ^ 2 / SS
        MultipleR = Math.Sqrt(vSSquare / q)

        Slope = p / SS

        ' Only the slope is fitted, so one degree of freedom is used. For example, x = 1,2,3 and y
        ' = 2,4,6 give p = 28, SS = 14, Slope = 2 and a zero residual, which makes SigmaSlope 0.
        df = NumCase - 1
        vSigmaSquare = (q - (p ^ 2) / SS) / df

        SigmaSlope = Math.Sqrt(vSigmaSquare / SS)

        T = Slope / SigmaSlope

        Prob = 2 * TArea(Math.Abs(T), df)

    End Sub
    '********************************************************************
    '   ROUTINE: RegLSThroOriginMult(XMat, NumCase, NumX, Slope, Prob,
    '              MultipleR)
    '
    '   PURPOSE: Performs an ordinary least squares one parameter (slope)
    '              linear fit of y(m) = sum over all i of m(ij) * x(i).  In
    '              other words, the best straight line fit for a y value as
    '              a function of an x (independent variable) is forced through
    '              the origin.  Then the fit slope is outputted into a
    '              NumXxNumX symmetric matrix Slopes.  This means that Slopes()
    '              contains the values for the slope of an independent
    '              variable as a function of which dependent variable.  For
    '              example, If X(1,3) represents Temperature and X(1,4)
    '              represents pH, then Slopes(3,4) would be the slope of
    '              Temperature as a function of pH and Slopes(4,3) would be
    '              the slope of PH as a function of Temperature.
    '
    '   PASSED: XMat (NumCase x NumX), NumCase, NumX
    '
    '   RETURNED: Slope (NumX x NumX), Prob(NumX, NumX),
    '              MultipleR(NumX, NumX)
    '
    '    USAGE: Errors:
    '           On Error Goto <ERR_LABEL>
    '
    '   CREATED: 6/98 for Visual Basic
    '
    '   MODIFIED: 7/98 to make a one parameter linear
    '               least squares fit.
    '
    '********************************************************************

    Public Sub RegLSThroOriginMult(ByRef XMat As Object, ByVal NumCase As Integer, ByVal NumX As Integer, ByRef Slope(,) As Double, ByRef Prob(,) As Double, ByRef MultipleR(,) As Double)
        Dim df As Integer 'degrees of freedom
        Dim i, j, k As Integer
        Dim vSigmaSquare As Double  'sum of the variances (ljk - Lj L.k/n)
        Dim Sigma As Double  'sqrt(ResidSquare/(n-1))
        Dim SS As Double   'sum of the squares of the x values
        Dim p As Double   'sum of the products x(i)*y(i)
        Dim q As Double   'sum of the y(i)^2
        Dim vSSquare As Double
        Dim t0 As Double 'student t statistic for a sample linear least squares

        ' Each unordered pair of columns is visited once, with i > j. For Slope(i,j), column i is
        ' x and column j is y; Slope(j,i) is the reverse fit. Slope, Prob and MultipleR must
        ' already be sized at least NumX by NumX.
        For i = 1 To NumX - 1
            For j = 0 To i - 1

                SS = 0.0#
                p = 0.0#
                q = 0.0#

                For k = 0 To NumCase - 1
                    p = p + (XMat(k, i) * XMat(k, j))
                    SS = SS + (XMat(k, i) ^ 2)
                    q = q + (XMat(k, j) ^ 2)
                Next k

                'if SS = 0, then X(i) is all zero so theres'
                'no point in calculating T, SigmaSlope, etc. Also'
                'if q = 0, then YArray is zero.  no point in calculating'
                'other important stuff either.'

                If SS = 0 Or q = 0 Then
                    Slope(i, j) = 0
                    Slope(j, i) = 0
                    Prob(i, j) = 1
                    MultipleR(i, j) = 0
                Else

                    vSSquare = p ^ 2 / SS
                    MultipleR(i, j) = Math.Sqrt(vSSquare / q)


                    Slope(i, j) = p / SS

                    df = NumCase - 1
                    vSigmaSquare = (q - (p ^ 2) / SS) / df

                    ' A near-perfect fit leaves a residual variance close to zero, so Prob is set
                    ' to 0 instead of dividing the slope by a vanishing sigma.
                    If vSigmaSquare > 1.0E-10 Then
                        Sigma = Math.Sqrt(vSigmaSquare / SS)

                        t0 = Slope(i, j) / Sigma

                        Prob(i, j) = 2 * TArea(Math.Abs(t0), df)
                    Else
                        Prob(i, j) = 0
                    End If

                    ' Prob and MultipleR are stored only at (i,j), so their upper triangle and
                    ' diagonal are left as the caller gave them. MultipleR equals |p|/Sqrt(SS*q),
                    ' which is the same for either direction of fit.
                    Slope(j, i) = p / q

                End If

            Next j
        Next i

    End Sub
    '-----------------------------------------------------------------
    '   Routine: SlopeAndInterceptWithMissing(X, Y, N, Intercept,
    '                Slope, MissingVal)
    '
    '   Purpose: Least Squares
    '
    '   Modification history
    '   6/14/95, Initial Release
    '
    '   -------Error Handling--------
    '   On Error GoTo <LABEL>
    '-----------------------------------------------------------------
    Public Sub SlopeAndInterceptWithMissing(ByRef X() As Double, ByRef Y() As Double, ByVal N As Integer, ByRef Intercept As Double, ByRef Slope As Double, Optional ByVal MissingVal As Double = 0)
        Dim i As Integer
        Dim P, Sx, SY, SXPLUSY, Sx2 As Double
        Dim ND As Integer
        P = 0
        Sx = 0
        SY = 0
        SXPLUSY = 0
        Sx2 = 0
        ND = 0
        For i = 0 To N - 1
            ' The comparison is exact: a pair is skipped when either value equals MissingVal. With
            ' the default of 0, genuine zero readings are dropped as well.
            If X(i) <> MissingVal AndAlso Y(i) <> MissingVal Then

                P = P + (X(i) * Y(i))
                Sx = Sx + X(i)
                SY = SY + Y(i)
                Sx2 = Sx2 + (X(i) * X(i))
                SXPLUSY = SXPLUSY + (Y(i) * Y(i))
                ND = ND + 1
            End If
        Next i
        ' This is the same least-squares line as RegLS, written in raw sums over the ND kept
        ' pairs. If ND is 0 or all kept x are equal, the result is NaN or Infinity.
        Slope = (ND * P - Sx * SY) / (ND * Sx2 - Sx * Sx)
        Intercept = (SY - Slope * Sx) / ND
    End Sub
    '********************************************************************
    '   ROUTINE: Discretize (SortedStepDiff, ArraySize, NumGroup,
    '              dynULimitArray, dynFreqArray)
    '
    '   PURPOSE: Ordered the array Xs an Ns*1 sorted array, found the
    '              difference between all the entries (Ns-1), and
    '              made Ng groups whose bounds were contained in dynULimitArray
    '              with the frequency contained in dynFreqArray.  Fills and
    '              manages the arrays.
    '
    '   PASSED:  SortStepDiff  - The array you want ordered.
    '            ArraySize     - The size of the sorted array
    '            NumGroup      - The number of groups you want it ordered into.
    '
    '   RETURNED:
    '            dynULimitArray - The upper bounds on each of the groups
    '            dynFreqArray   - The frequency of values inside each respective group.
    '              bounds.
    '
    '    USAGE: Errors:
    '           On Error GoTo <ERR_HANDLER LABEL>
    '
    '  EXAMPLE:
    '
    '   MODIFIED: 8/98 to make compatible with Visual Basic
    '
    '********************************************************************
    Public Sub Discretize(ByRef SortedStepDiff As Object, ByVal ArraySize As Object, ByRef NumGroup As Object, ByRef dynULimitArray As Object, ByRef dynFreqArray As Object)
        Dim Counter As Integer 'counter on the Xs array
        Dim i As Integer 'counter on the NumGroup

        ReDim dynULimitArray(NumGroup - 1)
        ReDim dynFreqArray(NumGroup - 1)

        Dim XMax, GroupInterval As Double

        ' Bins run from 0 up to the last value, so the input must be sorted ascending. For
        ' example, a maximum of 10 in 4 groups gives upper limits 2.5, 5, 7.5 and 10. Values at or
        ' below the first limit, negatives included, fall in the first bin.
        XMax = SortedStepDiff(ArraySize - 1)
        GroupInterval = XMax / NumGroup

        'ordering
        For i = 0 To NumGroup - 1

            dynULimitArray(i) = GroupInterval * (i + 1)

            ' Counter carries on from bin to bin, relying on the sort order; once every element is
            ' counted, the later bins read nothing.
            While Counter <= ArraySize - 1 AndAlso SortedStepDiff(Counter) <= dynULimitArray(i)
                dynFreqArray(i) = dynFreqArray(i) + 1
                Counter = Counter + 1
            End While
        Next i

        i = NumGroup - 1
        'try to fill up the empty bins
        While i >= 1
            If dynFreqArray(i) < 2 Then
                dynFreqArray(i - 1) = dynFreqArray(i - 1) + dynFreqArray(i)
            Else
                Exit While
            End If
            i = i - 1
        End While
        ' Only the trailing sparse bins are folded. The kept last bin takes their counts but keeps
        ' its own upper limit. For example, counts 5,3,1,0 with limits 2.5,5,7.5,10 become counts
        ' 5,4 with limits 2.5,5. Interior bins with fewer than two entries stay as they are.
        ReDim Preserve dynFreqArray(i)
        ReDim Preserve dynULimitArray(i)
        ' NumGroup is passed ByRef and returns the number of bins actually kept.
        NumGroup = i + 1
    End Sub

    '********************************************************************
    '   ROUTINE: Smooth5_0(N, YArray, dynSmoothedArray)
    '
    '   PURPOSE: To smooth vector YArray into the new vector
    '              dynSmoothedArray using the 5, -0 method equations
    '              which are explained in the "SmoothXY" file under the
    '              "MathThematics" help file.
    '
    '   PASSED: Np, N, YArray
    '
    '   RETURNED: dynSmoothedArray
    '
    '    USAGE: Errors:
    '           On Error GoTo <ERR_HANDLER LABEL>
    '
    '        In: Smooth5_0(N, YArray, dynSmoothedArray)
    '           <NUMBER OF POINTS> (e.g, NumCases% = 10)
    '
    '       Out: dynSmoothedArray()
    '
    '  EXAMPLE:
    '
    '   MODIFIED: 8/98 to make compatible with Visual Basic
    '
    '********************************************************************

    Public Sub Smooth53(ByVal N As Object, ByRef YArray As Object, ByRef dynSmoothedArray As Object)
        Dim i As Integer

        ReDim dynSmoothedArray(N - 1)

        ' Every formula below reads five neighbouring points, so shorter series are copied
        ' unchanged.
        If N < 5 Then

            For i = 0 To N - 1
                dynSmoothedArray(i) = YArray(i)
            Next i

            Exit Sub

        End If


        'calculate the first value
        dynSmoothedArray(0) = (69 * YArray(0)) + (4 * YArray(1)) - (6 * YArray(2)) + (4 * YArray(3)) - YArray(4)
        ' The end weights 69,4,-6,4,-1 sum to 70, and the second-point weights 2,27,12,-8,2 sum to
        ' 35, so the ends also keep a constant series. The last two points use the same weights
        ' mirrored.
        dynSmoothedArray(0) = dynSmoothedArray(0) / 70

        'calculate the second value
        dynSmoothedArray(1) = (2 * YArray(0)) + (27 * YArray(1)) + (12 * YArray(2)) - (8 * YArray(3))
        dynSmoothedArray(1) = (dynSmoothedArray(1) + (2 * YArray(4))) / 35

        'calculate the Third thru N-2nd values

        For i = 2 To N - 3
            ' The interior weights -3,12,17,12,-3 sum to 35, so a constant series passes through
            ' unchanged. With N = 5 this loop runs only for index 2.
            dynSmoothedArray(i) = (-3 * YArray(i - 2)) + (12 * YArray(i - 1)) + (17 * YArray(i))
            dynSmoothedArray(i) = (dynSmoothedArray(i) + (12 * YArray(i + 1)) - (3 * YArray(i + 2))) / 35
        Next i

        '(N-1)th Value
        dynSmoothedArray(N - 2) = (2 * YArray(N - 5)) - (8 * YArray(N - 4)) + (12 * YArray(N - 3))
        dynSmoothedArray(N - 2) = (dynSmoothedArray(N - 2) + (27 * YArray(N - 2)) + (2 * YArray(N - 1))) / 35

        'Nth Value
        dynSmoothedArray(N - 1) = -YArray(N - 5) + (4 * YArray(N - 4)) - (6 * YArray(N - 3))
        dynSmoothedArray(N - 1) = (dynSmoothedArray(N - 1) + (4 * YArray(N - 2)) + (69 * YArray(N - 1))) / 70

    End Sub

End Module
