Option Strict Off
Option Explicit On

Partial Module mMathStat

    Public Sub ArrayFreq2Prop(ByVal vArray As Object, ByVal NumDat As Long, ByVal Prop() As Double, Optional ByVal total As Double = 0.0#)
        '------------------------------
        'if total is zero, the we create prop using the total of the array
        '-----------------------------
        Dim i As Long

        For i = 0 To NumDat - 1
            Prop(i) = 0.0#
        Next i

        ' Only a zero total is replaced by the array's own sum; counts 2, 3, 5 then give 0.2, 0.3,
        ' 0.5.
        If total = 0.0# Then
            For i = 0 To NumDat - 1
                total = total + vArray(i)
            Next i
        End If

        ' When the sum is zero or negative, Prop keeps the zeros set above.
        If total > 0 Then
            For i = 0 To NumDat - 1
                Prop(i) = vArray(i) / total
            Next i
        End If
    End Sub
    Public Sub Array2Mat(ByRef InArray() As Double, ByVal ArraySize As Integer, ByVal NumRow As Integer, ByVal NumCol As Integer, ByRef OutMat(,) As Double)

        Dim i, j As Integer

        ' On a size mismatch only the message is shown and OutMat is left unchanged.
        If ArraySize <> NumRow * NumCol Then
            MsgBox("Sub: Array2Mat for reading an array into a matrix." & CRCR & "The array has " & ArraySize & " elements, which is not equal to the product of input number of rows (" & NumRow & ") and columns (" & NumCol & ") for the matrix.")
            Exit Sub
        End If

        For i = 0 To NumRow - 1
            For j = 0 To NumCol - 1
                ' Row-major order: with NumCol = 3, OutMat(1, 2) takes InArray(5).
                OutMat(i, j) = InArray(i * NumCol + j)
            Next j
        Next i
    End Sub

    '=============================================================================
    Public Sub CheckDimension(ByRef ArrayName As Object, ByVal ArrayCount As Integer, ByVal NumRemain As Integer, ByVal ArraySizeIncre As Integer)

        ' Growth happens only when fewer than NumRemain slots remain past ArrayCount.
        If ArrayCount + NumRemain > UBound(ArrayName) Then ReDim Preserve ArrayName(ArrayCount + ArraySizeIncre)

    End Sub

    '==================================================================
    Public Sub QuickSort(ByRef List As Object, ByVal Min As Long, ByVal Max As Long)
        '==================================================================
        '> This is a common recursive algorithm.
        '> Pick a random number within the range of the sublist, and
        '> use that number as a pivot point.
        '> Move values in the sublist as necessary to cause all of those
        '> less than the pivot point to be located BEFORE the pivot,
        '> and all of those greater than the pivot to be located AFTER it.
        '> Then recursively sort the two sublists created.
        '> The pivot element is NOT touched, so it is already in the
        '> correct location and need not be sorted in this phase

        '> QUICK_MIN_SORT_ENTRIES is the threshold where you want
        '> the algorithm to switch from a Quick Sort to a Selection Sort.
        Dim QUICK_MIN_SORT_ENTRIES As Long

        Dim varPivot As Object
        Dim PivotIndex As Long
        Dim Ascend As Long
        Dim Descend As Long

        ' QUICK_MIN_SORT_ENTRIES is never assigned, so it stays 0 and this branch runs only when
        ' Max < Min, where SelectionSort does nothing; this is what ends the recursion.
        If (Max - Min) < QUICK_MIN_SORT_ENTRIES Then
            SelectionSort(List, Min, Max)
        Else
            '> Select a random mid point between Min and Max
            PivotIndex = Int(((Max - Min) + 1) * Rnd() + Min)
            ' Rnd() is in [0, 1), so PivotIndex falls in Min..Max. The pivot value is held here
            ' because its slot is overwritten next.
            varPivot = List(PivotIndex)

            '> Begin the swap operation. Note: The pivot element
            '> remains untouched, therefore it is already in the
            '> position it should # be in.
            '> So the swap operation starts at the element
            '> BEFORE Pivot and AFTER Pivot
            '>
            '> Move last element to pivot location
            '> (temporary storage of last element)
            List(PivotIndex) = List(Min)

            ' Initialize the array elements Starting like we talked about
            Ascend = Min                         ' Assign the Starting Element
            ' Slot Ascend is now the free hole; each move below fills the hole and opens a new one
            ' at the source, so no value is lost.
            Descend = Max                         ' Ending Element

            ' Start the list swapping!
ContinueFromHere:
            ' Values equal to the pivot stay on the right side.
            Do While List(Descend) >= varPivot    ' Just work your way DOWN to the first element that is smaller than varPivot
                Descend = Descend - 1
                If Descend <= Ascend Then Exit Do
            Loop

            ' When the scans meet, the pivot goes into the hole, which is its final position.
            If Descend <= Ascend Then
                List(Ascend) = varPivot
            Else
                '> Move first element to Descend position
                '> (Do not touch the pivot element)
                List(Ascend) = List(Descend)
                Ascend = Ascend + 1
                ' Now do the opposite, we move UP through the array until we get to a varPivot or bigger element
                Do While List(Ascend) < varPivot      ' Work UP through the array until you get to a varPivot or bigger element
                    Ascend = Ascend + 1
                    If Ascend >= Descend Then Exit Do
                Loop

                If Ascend >= Descend Then
                    Ascend = Descend
                    '> We hit the pivot point. Move Pivot to current location
                    List(Descend) = varPivot
                Else
                    '> Move last element to Ascend position
                    List(Descend) = List(Ascend)
                    ' The hole is now at Descend, so the downward scan restarts from there.
                    GoTo ContinueFromHere
                End If
            End If

            ' Since we have to swap to the upper or lower segment, we've separated into two pieces, now we call
            ' the QuickSort func on each to sort their range
            '> Sort the two sublists
            QuickSort(List, Min, Ascend - 1)    ' Now do the Upper Section
            ' Ascend holds the pivot's final index, so it is excluded from both sublists.
            QuickSort(List, Ascend + 1, Max)    ' Now do the Lower Section

        End If

    End Sub

    '===================================================
    Public Sub SelectionSort(ByRef List As Object, ByVal Min As Long, ByVal Max As Long)
        '---------------------------------------------------
        Dim j As Long, k As Long, varLowValue As Object, lngLowEntry As Long
        '> Purpose:   Perform a selection sort routine

        For j = Min To Max - 1         ' Change the value of the array
            varLowValue = List(j)
            lngLowEntry = j

            For k = j + 1 To Max        ' Get the next value for comparison
                ' Strict < keeps the first of equal minimums.
                If List(k) < varLowValue Then
                    varLowValue = List(k)
                    lngLowEntry = k
                End If
            Next k

            ' Set our current position with the current
            ' lowest value in the array
            List(lngLowEntry) = List(j)     ' Set low point
            ' When no smaller value was found, lngLowEntry = j and the swap leaves List unchanged.
            List(j) = varLowValue
        Next j
    End Sub

    '===================================================
    ' Sorts List(Min..Max) in ascending order.
    Public Sub QuickSortA(ByRef List As Object, ByVal Min As Long, ByVal Max As Long)
        QuickSortAlong(List, Nothing, Nothing, Min, Max, False)
    End Sub

    ' Sorts List(Min..Max) in ascending order and moves List2 in step.
    Public Sub QuickSort2ArrayA(ByRef List As Object, ByRef List2 As Object, ByVal Min As Long, ByVal Max As Long)
        QuickSortAlong(List, List2, Nothing, Min, Max, False)
    End Sub

    ' Sorts List(Min..Max) in ascending order and moves List2 and List3 in step.
    Public Sub QuickSort3ArrayA(ByRef List As Object, ByRef List2 As Object, ByRef List3 As Object, ByVal Min As Long, ByVal Max As Long)
        QuickSortAlong(List, List2, List3, Min, Max, False)
    End Sub

    ' Sorts List(Min..Max) in descending order and moves List2 and List3 in step.
    Public Sub QuickSort3ArrayD(ByRef List As Object, ByRef List2 As Object, ByRef List3 As Object, ByVal Min As Long, ByVal Max As Long)
        QuickSortAlong(List, List2, List3, Min, Max, True)
    End Sub

    '===================================================
    Private Sub QuickSortAlong(ByRef List As Object, ByRef List2 As Object, ByRef List3 As Object, ByVal Min As Long, ByVal Max As Long, ByVal bDescend As Boolean)
        '> Hoare partition around the middle element; List2 and List3, where given, take every swap
        '> that List takes. Min and Max are inclusive.
        Dim Ascend As Long, Descend As Long, varPivot As Object

        If Min >= Max Then Exit Sub
        varPivot = List((Min + Max) \ 2)
        Ascend = Min
        Descend = Max
        Do While Ascend <= Descend
            If bDescend Then
                Do While List(Ascend) > varPivot : Ascend = Ascend + 1 : Loop
                Do While List(Descend) < varPivot : Descend = Descend - 1 : Loop
            Else
                Do While List(Ascend) < varPivot : Ascend = Ascend + 1 : Loop
                Do While List(Descend) > varPivot : Descend = Descend - 1 : Loop
            End If
            If Ascend <= Descend Then
                SwapItem(List, Ascend, Descend)
                If List2 IsNot Nothing Then SwapItem(List2, Ascend, Descend)
                If List3 IsNot Nothing Then SwapItem(List3, Ascend, Descend)
                Ascend = Ascend + 1
                Descend = Descend - 1
            End If
        Loop
        QuickSortAlong(List, List2, List3, Min, Descend, bDescend)
        QuickSortAlong(List, List2, List3, Ascend, Max, bDescend)
    End Sub

    Private Sub SwapItem(ByRef List As Object, ByVal i As Long, ByVal j As Long)
        Dim varTemp As Object = List(i)
        List(i) = List(j)
        List(j) = varTemp
    End Sub

    Public Function Median(ByRef NumArray() As Double, ByVal N As Integer) As Object

        ' N of 0 or 1 returns element 0 unsorted, so the array needs at least one element.
        If N < 2 Then
            Median = NumArray(0)
        Else
            QuickSortA(NumArray, 0, N - 1)

            If N Mod 2 = 0 Then
                ' For N = 4 this averages sorted indices 1 and 2.
                Median = (NumArray(N \ 2) + NumArray(N \ 2 - 1)) / 2
            Else
                Median = NumArray((N) \ 2)     ' This is integer arithmetic (N-1)/2 for odd N; it gives the middle point
            End If
        End If

    End Function

    Public Sub LowerMat2Col(ByRef LowerMat As Object, ByVal MatSize As Integer, ByRef col As Object)
        '       transform lower matrix to a column

        Dim i, j, Count As Integer

        Count = 0
        ' Only entries below the diagonal are taken, row by row; MatSize 4 gives 6 values.
        For i = 1 To MatSize - 1
            For j = 0 To i - 1
                col(Count) = LowerMat(i, j)
                Count = Count + 1
            Next j
        Next i
    End Sub

    Public Sub SqMat2Col(ByRef SqMat As Object, ByVal MatSize As Integer, ByRef col As Object, ByRef Count As Integer)
        '       transform Square matrix of n to a column

        Dim i, j As Integer
        Count = 0

        For i = 0 To MatSize - 1
            For j = 0 To MatSize - 1
                col(Count) = SqMat(i, j)
                Count = Count + 1
            Next j
        Next i
    End Sub

    Public Sub Col2LowerMat(ByRef col As Object, ByVal Count As Integer, ByRef LowerMat As Object, ByRef MatSize As Object)
        ' transform a column into a lower triangualr matrix, with the row/col size being
        ' calcualted from the Count = MatSize*(MatSize - 1)/2
        'This function presumes diagonal Count was purged

        Dim i, j, Counter As Integer

        ' Inverts Count = MatSize*(MatSize - 1)/2; Count 6 gives 1 + (-1 + 7)/2 = 4.
        MatSize = 1 + (-1 + Math.Sqrt(1 + 8 * Count)) / 2 ' so the square matrix contains lower marix of Count+1

        Counter = 0
        For i = 1 To MatSize - 1
            For j = 0 To i - 1
                LowerMat(i, j) = col(Counter)
                Counter = Counter + 1
            Next j
        Next i
    End Sub

    Public Function IsValInArray(ByRef SearchVal As Object, ByRef Array1 As Object, ByRef ArraySize As Integer) As Boolean
        '------------------------------------------------------------------------
        ' This function checks if SearchVal is in the array.
        '------------------------------------------------------------------------
        Dim i, lngUBound As Integer

        IsValInArray = False

        lngUBound = UBound(Array1)
        ' Only the first ArraySize entries are searched, and the first match returns True.
        For i = 0 To ArraySize - 1
            If SearchVal = Array1(i) Then
                IsValInArray = True

                Exit Function
            End If
        Next i
    End Function

    ''' <summary>
    ''' The divisor is NumCase, not NumCase - 1.
    ''' </summary>
    Public Function Covar(ByRef XArray As Object, ByRef YArray As Object, ByRef NumCase As Integer) As Object
        '       Covariance between X and Y

        Covar = CrossProduct(XArray, YArray, NumCase) / NumCase

    End Function

    Public Sub CatStrArray(ByRef TopArray() As String, ByRef Count1 As Integer, ByRef BottomArray() As String, ByRef Count2 As Integer, ByRef NewArray() As String)
        ' This function combines two dimensional string arrays:top and bottom

        Dim Count, i As Integer

        ' NewArray must already hold Count1 + Count2 entries.
        Count = 0
        For i = 0 To Count1 - 1
            NewArray(Count) = TopArray(i)
            Count = Count + 1
        Next i

        For i = 0 To Count2 - 1
            NewArray(Count) = BottomArray(i)
            Count = Count + 1
        Next i

    End Sub


    Public Sub AttachStrArray(ByRef TopArray As Object, ByRef Count1 As Integer, ByRef BottomArray As Object, ByRef Count2 As Integer)
        'This routine ASSUMES the position isn't there yet so it adds count2 to arrays
        ' This function combines two dimensional string arrays:top and bottom

        Dim i, j As Integer

        If Count2 > 0 Then
            ' TopArray is resized to exactly Count1 + Count2, so any entries past Count1 are
            ' replaced or dropped, and Count1 returns the new size.
            j = Count1 + Count2
            ReDim Preserve TopArray(j - 1)

            For i = Count1 To j - 1
                TopArray(i) = BottomArray(i - Count1)
            Next i

            Count1 = j
        End If
    End Sub


    Public Sub CatNumArray(ByRef TopArray As Object, ByRef Count1 As Integer, ByRef BottomArray As Object, ByRef Count2 As Integer, ByRef NewArray As Object)
        ' This function combines two numeric arrays:Top and Bottom

        Dim i, Count As Integer

        ' Count starts at 0 by default.
        For i = 0 To Count1 - 1
            NewArray(Count) = TopArray(i)
            Count = Count + 1
        Next i

        For i = 0 To Count2 - 1
            NewArray(Count) = BottomArray(i)
            Count = Count + 1
        Next i

    End Sub

    Public Sub AttachNumArray(ByRef TopArray As Object, ByRef Count1 As Integer, ByRef BottomArray As Object, ByRef Count2 As Integer)
        'This routine ASSUMES the position isn't there yet so it adds count2 to arrays
        ' This function combines two numeric arrays:top and bottom

        Dim i, j As Integer

        'Top array is always numeric array

        If Count2 > 0 Then
            j = Count1 + Count2
            ReDim Preserve TopArray(j - 1)

            For i = Count1 To j - 1
                TopArray(i) = BottomArray(i - Count1)
            Next i

            Count1 = j
        End If
    End Sub

    Public Sub Sort2Freq(ByRef SortedID As Object, ByRef Count As Integer, ByRef WinSize As Short, ByRef FreqArray As Object, ByRef NumGroup As Integer)
        '       This routinep generate frequency distribution array using SortedID and FreqArray, and get var for
        '       number of groups in this freqarray
        '       NumGroup is actually returned with size+1 becuase it starts with 0 to size

        Dim j As Short, i As Short, Val1 As Integer, WinOffset As Short

        NumGroup = 0
        ' SortedID must be ascending. Each pass counts how many IDs fall in Val1..Val1 + WinOffset
        ' and adds one to FreqArray at that count; FreqArray is not cleared and must be large
        ' enough beforehand. IDs 1, 2, 5 with WinSize 2 add one at 2 and one at 1, then NumGroup
        ' returns 3.
        WinOffset = WinSize - 1
        For i = 0 To Count - 1
            j = 0
            Val1 = SortedID(i)

            Do
                j = j + 1
                i = i + 1

                ' Leaves before SortedID(i) is read past the end.
                If i > Count - 1 Then Exit Do
            Loop While Val1 >= SortedID(i) - WinOffset

            If j > NumGroup Then NumGroup = j
            FreqArray(j) = FreqArray(j) + 1
            ' The loop variable is moved back so Next lands on the first ID outside the window.
            i = i - 1
        Next i

        ReDim Preserve FreqArray(NumGroup)
        NumGroup = NumGroup + 1             'changed so it is size and not the max value
    End Sub

    Public Function Sum(ByRef NumArray() As Double, ByRef NumCase As Integer) As Double
        '------------------------------------------------------------------------
        ' This function computes Summation of a numeric array, and it can be used
        ' in repeated calls, such as from sum to avg and variance.
        '------------------------------------------------------------------------
        Dim i As Integer
        Dim Total As Double
        ' Zero cases give a sum of 0.
        If NumCase = 0 Then Sum = 0 : Exit Function
        Total = 0#

        For i = 0 To NumCase - 1
            Total = Total + NumArray(i)
        Next i

        Sum = Total
        Exit Function
    End Function

    Public Function SumInt(ByRef NumArray() As Integer, ByRef NumCase As Integer) As Double
        '------------------------------------------------------------------------
        ' This function computes Summation of a numeric array, and it can be used
        ' in repeated calls, such as from sum to avg and variance.
        '------------------------------------------------------------------------
        Dim i As Integer
        Dim Total As Double
        If NumCase = 0 Then SumInt = 0 : Exit Function
        Total = 0#

        For i = 0 To NumCase - 1
            Total = Total + NumArray(i)
        Next i

        SumInt = Total
        Exit Function
    End Function

    Public Function SS(ByRef NumArray As Object, ByRef NumCase As Integer) As Object
        '------------------------------------------------------------------------
        ' This routine computes the sum of the squares the numeric array.
        '------------------------------------------------------------------------
        Dim i As Short
        Dim Total As Object

        ' No cases give 0.
        If NumCase < 1 Then
            SS = 0
            Exit Function
        End If

        Total = 0

        For i = 0 To NumCase - 1
            Total = Total + NumArray(i) ^ 2
        Next i

        SS = Total
        Exit Function

    End Function

    Public Function SumSqDev(ByRef NumArray As Object, ByRef NumCase As Integer) As Object
        '------------------------------------------------------------------------
        ' This routine computes the sum of the squared deviation (SS) using the sum of squares minus the square of sum divided by n of the numeric array.
        ' Other inputs:
        '   NumArray   = numeric array,
        '   NumCase    = number of cases in the numeric array.
        '------------------------------------------------------------------------
        Dim i As Integer
        Dim Total, SumSq As Double

        For i = 0 To NumCase - 1
            SumSq = SumSq + NumArray(i) ^ 2
            Total = Total + NumArray(i)
        Next i

        ' For 1, 2, 3: 14 - 6^2/3 = 2.
        SumSqDev = SumSq - Total ^ 2 / NumCase
        Exit Function

    End Function

    Public Sub GetFullID(ByRef ID As Object, ByRef Count As Integer, ByRef FullID() As Integer)
        '   This routine derives the short ID into the full ID

        Dim i, j, NextID As Integer

        NextID = 1
        For i = 0 To Count - 1
            ' IDs are expected ascending from 1. FullID(k) ends as the number of records with ID
            ' k; skipped IDs are set to 0. IDs 1, 1, 3 give FullID(1) = 2, FullID(2) = 0,
            ' FullID(3) = 1.
            If NextID = ID(i) Then
                ' This slot is incremented without being cleared, so FullID must start at zero
                ' here.
                FullID(ID(i)) = FullID(ID(i)) + 1
                NextID = ID(i) + 1
            ElseIf NextID > ID(i) Then
                '   repeating records
                FullID(ID(i)) = FullID(ID(i)) + 1
            Else
                ' The range includes ID(i) itself, so its count restarts at 1 below.
                For j = NextID To ID(i)
                    FullID(j) = 0

                Next j

                FullID(ID(i)) = FullID(ID(i)) + 1
                NextID = ID(i) + 1
            End If
        Next i
    End Sub

    Public Sub GetGroupSum(ByRef VecA() As Integer, ByRef Count As Integer, ByRef WinSize As Short, ByRef Freq() As Integer, ByRef NumGroup As Integer)
        '       This routine generates the maximum sum of variable A in a moving window with size WinSize
        '       Count = Total number of cases in VecA()
        '       Freq() = Frequency distribuiton of each window sum
        '       NumGroup = Side of the Freq()

        Dim i, j, Total, MaxNum As Integer

        ' Windows do not overlap and a trailing partial window is dropped; Count 7 with WinSize 3
        ' sums indices 0-2 and 3-5 and ignores 6.
        For i = 0 To Count - WinSize Step WinSize
            Total = 0
            For j = i To i + WinSize - 1
                Total = Total + VecA(j)
            Next j

            If Total > MaxNum Then MaxNum = Total
            ' Freq is indexed by the window sum, so it needs room for the largest sum, and sums
            ' must not be negative.
            Freq(Total) = Freq(Total) + 1
        Next i

        NumGroup = MaxNum + 1
    End Sub
End Module
