Module mXuInterpol
    ' This procedure is working but not sure on extrapolation see IntPol71Test
    Public Function IntPol71(ByRef SortedXarray As Object, ByRef YArray As Object, N As Integer, ByRef T As Double) As Double
        Dim I As Integer
        Dim J As Integer
        Dim Lower As Integer
        Dim Upper As Integer
        Dim Lifunc As Double
        Dim Sum As Double = 0.0#
        ' interpolations functions Ii of a specific input point T
        If N < 1 Then
            IntPol71 = Sum
            Exit Function
        End If
        If N = 1 Then
            IntPol71 = YArray(0)
            Exit Function
        End If
        ' If there are less than 3 points, then use only straight interpolation
        ' with two given points
        If N = 2 Then
            ' This is the two-point Lagrange form, the straight line through both points. It also
            ' extends that line for T outside them.
            IntPol71 = (YArray(0) * (T - SortedXarray(1)) - YArray(1) * (T - SortedXarray(0))) / (SortedXarray(0) - SortedXarray(1))
            Exit Function
        End If
        ' else  Find in which interval T lies, Smaller interval interpolation
        ' is more precise if T lies between x(1) and x(2); thus detect first these
        ' two intervals: X(LOWER) < T; X(UPPER) > T
        I = 0
        Do While I < N AndAlso SortedXarray(I) < T
            I = I + 1
        Loop
        ' The window runs from I-4 to I+3, clamped to the array. Example: N=20 and T between X(9)
        ' and X(10) gives I=10 and points 6..13; T past the end uses only the last four points.
        Lower = I - 4
        If Lower < 0 Then
            Lower = 0
        End If
        Upper = I + 3
        If Upper > N - 1 Then
            Upper = N - 1
        End If
        For I = Lower To Upper
            Lifunc = 1.0#
            For J = Lower To Upper
                If J <> I Then Lifunc = Lifunc * (T - SortedXarray(J)) / (SortedXarray(I) - SortedXarray(J))
            Next J
            Sum = Sum + Lifunc * YArray(I)
        Next I
        IntPol71 = Sum
    End Function

    ''' <summary>
    ''' Same as IntPol71 but for a falling SortedXarray. The sign-swapped factors give the same
    ''' Lagrange value.
    ''' </summary>
    Public Function IntPol71D(ByRef SortedXarray As Object, ByRef YArray As Object, N As Integer, ByRef T As Double) As Double
        Dim I As Integer
        Dim J As Integer
        Dim Lower As Integer
        Dim Upper As Integer
        Dim Lifunc As Double
        Dim Sum As Double = 0.0#
        ' interpolations functions Ii of a specific input point T
        If N < 1 Then
            IntPol71D = Sum
            Exit Function
        End If
        If N = 1 Then
            IntPol71D = YArray(0)
            Exit Function
        End If
        ' If there are less than 3 points, then use only straight interpolation
        ' with two given points
        If N = 2 Then
            IntPol71D = (YArray(0) * (SortedXarray(1) - T) - YArray(1) * (SortedXarray(0) - T)) / (SortedXarray(1) - SortedXarray(0))
            Exit Function
        End If
        ' else  Find in which interval T lies, Smaller interval interpolation
        ' is more precise if T lies between x(1) and x(2); thus detect first these
        ' two intervals: X(LOWER) > T; X(UPPER) < T
        I = 0
        ' Stops at the first point with X(I) <= T.
        Do While I < N AndAlso SortedXarray(I) > T
            I = I + 1
        Loop
        Lower = I - 4
        If Lower < 0 Then
            Lower = 0
        End If
        Upper = I + 3
        If Upper > N - 1 Then
            Upper = N - 1
        End If
        For I = Lower To Upper
            Lifunc = 1.0#
            For J = Lower To Upper
                If J <> I Then Lifunc = Lifunc * (SortedXarray(J) - T) / (SortedXarray(J) - SortedXarray(I))
            Next J
            Sum = Sum + Lifunc * YArray(I)
        Next I
        IntPol71D = Sum
    End Function
    'Procedure to interpolate a function of two variables
    Public Function IntPol2D(ByRef X() As Double, ByRef Y() As Double, ByRef Z(,) As Double, N As Integer, M As Integer, U As Double, V As Double) As Double
        Dim I As Integer
        Dim K As Integer
        Dim Tmp(9) As Object
        Dim Xval As Double
        Dim Yval As Double
        Dim Sum As Double
        Dim Nmin As Integer
        Dim Nmax As Integer
        Dim Mmin As Integer
        Dim Mmax As Integer
        Dim J As Integer
        Dim M1 As Integer

        ' Find the x and y interval
        ' For x-range
        If U <= X(0) Then
            Nmin = 1
            Nmax = 4
        ElseIf (U >= X(N - 1)) Then
            Nmin = N - 3
            Nmax = N
        Else
            I = 1
            K = N
            Do While Not (I - K = 1 Or I - K = -1)
                M1 = Int((I + K) / 2)
                If U < X(M1 - 1) Then
                    K = M1
                Else
                    I = M1
                End If
            Loop
            ' The window is I-3 to I+4, up to eight points, clamped below. Tmp holds ten, so the
            ' window always fits.
            Nmin = I - 3
            Nmax = I + 4
        End If 'ends if U<=X
        If Nmin < 1 Then
            Nmin = 1
        End If
        If Nmax > N Then
            Nmax = N
        End If
        ' For the y-range
        If V <= Y(0) Then
            Mmin = 1
            Mmax = 4
        ElseIf V >= Y(M - 1) Then
            Mmin = M - 3
            Mmax = M
        Else
            I = 1
            K = M
            Do While Not (I - K = 1 Or I - K = -1)
                M1 = Int((I + K) / 2)
                If V < Y(M1 - 1) Then
                    K = M1
                Else
                    I = M1
                End If
            Loop
            Mmin = I - 3
            Mmax = I + 4
        End If
        If Mmin < 1 Then Mmin = 1
        If Mmax > M Then Mmax = M
        For I = Nmin - 1 To Nmax - 1
            ' Tmp entry i is row Nmin+i interpolated at V across the Y window.
            Tmp(I - Nmin + 1) = 0
            For K = Mmin - 1 To Mmax - 1
                Yval = Z(I, K)
                For J = Mmin - 1 To Mmax - 1
                    If J <> K Then Yval = Yval * (V - Y(J)) / (Y(K) - Y(J))
                Next J
                Tmp(I - Nmin + 1) += Yval
            Next K
        Next I
        Sum = 0
        For I = Nmin - 1 To Nmax - 1
            Xval = Tmp(I - Nmin + 1)
            For K = Nmin - 1 To Nmax - 1
                If K <> I Then Xval = Xval * (U - X(K)) / (X(I) - X(K))
            Next K
            Sum += Xval
        Next I

        IntPol2D = Sum
    End Function

    ''' <summary>
    ''' Quadratic Lagrange fit through the three points nearest X; XArraySortedA must rise.
    ''' </summary>
    Public Function IntPol3PointUnequalInterval(ByRef XArraySortedA As Object, ByRef YArray As Object, N As Integer, X As Double) As Double
        Dim I As Integer
        Dim J As Integer
        Dim P As Double
        Dim Sum As Double
        Dim Imin As Integer
        Dim Imax As Integer
        Dim M As Integer
        If N < 1 Then 'if the number of data N < 1 then
            IntPol3PointUnequalInterval = 0 'set the function to 0 and exit
            Exit Function
        ElseIf N = 1 Then 'elseif an exact fit is possible with 1 data point.
            IntPol3PointUnequalInterval = YArray(0) 'set the function to y(0) and exit
            Exit Function
        End If
        Sum = 0
        If N = 2 Then 'If there are less than 3 points
            Sum = (YArray(0) * (X - XArraySortedA(1)) - YArray(1) * (X - XArraySortedA(0))) / (XArraySortedA(0) - XArraySortedA(1)) 'then use only straight interpolation with two given points
        Else 'else
            ' At or before the second point, or at or after the next-to-last, the end triple is
            ' used, so values outside the data come from the outer three points.
            If (X <= XArraySortedA(1)) Then
                Imin = 0
                Imax = 2
            ElseIf (X >= XArraySortedA(N - 2)) Then
                Imin = N - 3
                Imax = N - 1
            Else
                Imin = 1
                Imax = N
                ' Find search limits Imin and Imax for XArraySortedA
                Do While ((Imax - Imin) <> 1)
                    M = Int((Imin + Imax) / 2)
                    If X < XArraySortedA(M - 1) Then
                        Imax = M
                    Else
                        Imin = M
                    End If
                Loop
                Imin = Imin - 1
                Imax = Imax - 1
                ' The third point is added on the side of the nearer bracket end. X lies strictly
                ' between XArraySortedA(1) and XArraySortedA(N-2), so Imin-1 >= 0 and Imax+1 <=
                ' N-1. Example: x = 0,1,2,3,4 and X = 2.2 give bracket 2,3, nearer 2, so points
                ' 1,2,3.
                If Math.Abs(X - XArraySortedA(Imin)) < Math.Abs(X - XArraySortedA(Imax)) Then Imin = Imin - 1 Else Imax = Imax + 1
            End If
            ' * Calculate the function using Lagrange interpolation for cases
            ' * Imin > 1 and Imax < N.
            For I = Imin To Imax
                P = 1.0#
                For J = Imin To Imax
                    If J <> I Then
                        P = P * (X - XArraySortedA(J)) / (XArraySortedA(I) - XArraySortedA(J))
                    End If
                Next J
                Sum = Sum + P * YArray(I)
            Next I
        End If
        IntPol3PointUnequalInterval = Sum
    End Function

    ''' <summary>
    ''' ZArray(I,J) pairs XArray(I) with YArray(J). Each column J is interpolated at X, then the M
    ''' results are interpolated at Y.
    ''' </summary>
    Public Function IntPol3PointUnequalInterval2D(ByRef XArray As Object, ByRef YArray As Object, ByRef ZArray As Object, N As Integer, M As Integer, X As Double, Y As Double) As Double
        Dim I As Integer
        Dim J As Integer
        Dim tmp_array(N - 1) As Object
        Dim array_Y(M - 1) As Object

        For J = 0 To M - 1
            For I = 0 To N - 1
                tmp_array(I) = ZArray(I, J)
            Next I
            array_Y(J) = IntPol3PointUnequalInterval(XArray, tmp_array, N, X)

        Next J
        Return IntPol3PointUnequalInterval(YArray, array_Y, M, Y)
    End Function

    ''' <summary>
    ''' Same steps as IntPol3PointUnequalInterval, including the comparisons that assume XArray
    ''' rises.
    ''' </summary>
    Public Function IntPol3PointUnequalIntervalD(ByRef XArray As Object, ByRef YArray As Object, N As Integer, X As Double) As Double
        Dim I As Integer
        Dim J As Integer
        Dim P As Double
        Dim Sum As Double
        Dim Imin As Integer
        Dim Imax As Integer
        Dim M As Integer
        If N < 1 Then 'if the number of data N < 1 then
            IntPol3PointUnequalIntervalD = 0 'set the function to 0 and exit
            Exit Function
        ElseIf N = 1 Then 'elseif an exact fit is possible with 1 data point.
            IntPol3PointUnequalIntervalD = YArray(0) 'set the function to y(0) and exit
            Exit Function
        End If
        Sum = 0
        If N = 2 Then 'If there are less than 3 points
            Sum = (YArray(0) * (X - XArray(1)) - YArray(1) * (X - XArray(0))) / (XArray(0) - XArray(1)) 'then use only straight interpolation with two given points
        Else 'else
            If (X <= XArray(1)) Then
                Imin = 0
                Imax = 2
            ElseIf (X >= XArray(N - 2)) Then
                Imin = N - 3
                Imax = N - 1
            Else
                Imin = 1
                Imax = N
                ' Find search limits Imin and Imax for XArray
                Do While ((Imax - Imin) <> 1)
                    M = Int((Imin + Imax) / 2)
                    If X < XArray(M - 1) Then
                        Imax = M
                    Else
                        Imin = M
                    End If
                Loop
                Imin = Imin - 1
                Imax = Imax - 1
                If Math.Abs(X - XArray(Imin)) < Math.Abs(X - XArray(Imax)) Then Imin = Imin - 1 Else Imax = Imax + 1
            End If
            ' * Calculate the function using Lagrange interpolation for cases
            ' * Imin > 1 and Imax < N.

            For I = Imin To Imax
                P = 1.0#
                For J = Imin To Imax
                    If J <> I Then
                        P = P * (X - XArray(J)) / (XArray(I) - XArray(J))
                    End If
                Next J
                Sum = Sum + P * YArray(I)
            Next I

        End If

        IntPol3PointUnequalIntervalD = Sum
    End Function
End Module
