Option Explicit On

Imports System.Math

Partial Module mMathStat

    '***********************************************************************
    ' Subroutine GetGroupSum2
    ' Purpose: Calculates group frequency and relative frequency
    ' The input array is sorted in ascending order first
    ' Note: group ID begins with zero
    '***********************************************************************
    Public Sub GetGroupSum2(ByRef InArray As Object, ByVal NumItem1 As Object, _
                                       ByRef dynOutIDArray As Object, ByRef dynOutFreq As Object, _
                                       ByRef dynOutProp As Object, ByRef NumItem2 As Object)
        Dim i As Integer

        'Initialize size of Output array
        ReDim dynOutFreq(NumItem1 - 1), dynOutIDArray(NumItem1 - 1)

        ' InArray is sorted in place, so the caller gets it back in ascending order. Empty input
        ' fails at index 0 below.
        QuickSort(InArray, 0, NumItem1 - 1)
        'The first item is set up to be group 0.
        dynOutIDArray(0) = InArray(0)
        dynOutFreq(0) = 1
        NumItem2 = 0
        For i = 1 To NumItem1 - 1
            If InArray(i) = dynOutIDArray(NumItem2) Then
                dynOutFreq(NumItem2) = dynOutFreq(NumItem2) + 1
            Else
                NumItem2 = NumItem2 + 1
                dynOutIDArray(NumItem2) = InArray(i)
                ' The new slot is still Nothing from the ReDim, which late binding treats as 0, so
                ' the count starts at 1.
                dynOutFreq(NumItem2) = dynOutFreq(NumItem2) + 1
            End If
        Next i

        'Calculate proportions
        ReDim dynOutProp(NumItem2)
        For i = 0 To NumItem2
            dynOutProp(i) = dynOutFreq(i) / NumItem1
        Next i

        ReDim Preserve dynOutFreq(NumItem2), dynOutIDArray(NumItem2)
        ' NumItem2 changes from the last group index to the group count. Example: 4,1,4 gives IDs
        ' 1,4, frequencies 1,2, proportions 1/3, 2/3 and NumItem2 = 2.
        NumItem2 = NumItem2 + 1

    End Sub

    '***********************************************************************
    ' Function SeriesAdd
    ' Purpose: Calculates the sum of the whole numbers from MinVal to MaxVal
    '***********************************************************************
    Public Function SeriesAdd(ByVal MinVal As Integer, ByVal MaxVal As Integer) As Integer
        Dim NumTerms As Integer
        NumTerms = MaxVal - MinVal + 1
        ' (MinVal + MaxVal) * NumTerms is always even, so halving is exact. Example: 2 to 3 gives
        ' 5 * 2 / 2 = 5. An empty range (MaxVal = MinVal - 1) gives 0. The product must fit in an
        ' Integer.
        SeriesAdd = (MinVal + MaxVal) * NumTerms / 2
    End Function

    '***********************************************************************
    ' Function SeriesSum2PowerI
    ' Purpose: Calculates the sum of 2^i for i = 0 to N
    '***********************************************************************
    Public Function SeriesSum2PowerI(ByVal N As Integer)
        ' No return type is declared, so the result is an Object holding a Double. Example: N = 3
        ' gives 15.
        SeriesSum2PowerI = 2 ^ (N + 1) - 1
    End Function

    '***********************************************************************
    ' Function SeriesSumAPowerI
    ' Purpose: Calculates the sum of A^i for i = 0 to N
    '***********************************************************************
    Public Function SeriesSumAPowerI(ByVal A As Double, ByVal N As Integer)
        ' Example: A = 3, N = 2 gives (27 - 1) / 2 = 13 = 1 + 3 + 9. A = 1 gives 0/0, which is
        ' NaN.
        SeriesSumAPowerI = (A ^ (N + 1) - 1) / (A - 1)
    End Function

    '***********************************************************************
    ' Subroutine Ranking
    ' Purpose: Calculates rank of an array
    '***********************************************************************
    Public Sub Ranking(ByRef InArray As Object, ByVal ArraySize As Integer, _
                             ByRef SF As Double, Optional ByRef Threshold As Double = 0.000001)
        Dim GroupLen As Integer
        Dim I As Integer
        Dim RankVal As Double
        Dim iGroupStart As Integer
        GroupLen = 1
        iGroupStart = 1
        SF = 0
        For I = 1 To ArraySize - 1
            ' The input must already be sorted ascending: any difference below Threshold, negative
            ' ones included, is treated as a tie. Ranks are written only to indices below I, so
            ' later comparisons still see the original values.
            If (InArray(I) - InArray(I - 1)) < Threshold Then
                GroupLen = GroupLen + 1 'if tie of obs, find the next until nextlen jump
            Else
                'if jump is not less than threshold, the end of the group is found
                If GroupLen > 1 Then
                    'at the end of each group, the rank values is calculated and assigned
                    RankVal = SeriesAdd(iGroupStart, I) / GroupLen
                    ' Ranks are 1-based, so 0-based positions iGroupStart-1 to I-1 share the mean
                    ' of ranks iGroupStart to I.
                    For J = iGroupStart - 1 To I - 1
                        InArray(J) = RankVal
                    Next
                    ' Tie correction adds t^3 - t for each tie group of length t. Example: 2,5,5,9
                    ' gives ranks 1, 2.5, 2.5, 4 and SF = 8 - 2 = 6.
                    SF = SF + GroupLen ^ 3 - GroupLen
                Else
                    InArray(I - 1) = iGroupStart
                End If
                iGroupStart = I + 1
                GroupLen = 1
            End If
        Next I
        If GroupLen > 1 Then
            'at the end of each group, the rank value is calculated and assigned
            RankVal = SeriesAdd(iGroupStart, I) / GroupLen
            For J = iGroupStart - 1 To I - 1
                InArray(J) = RankVal
            Next
            SF = SF + GroupLen ^ 3 - GroupLen
        Else
            InArray(I - 1) = iGroupStart
        End If
    End Sub

    '***********************************************************************
    ' Subroutine RankingGroup
    ' Purpose: Calculates rank of an array with sorted group ID
    '***********************************************************************
    Public Sub RankingGroup(ByRef InArray As Object, ByVal ArraySize As Object, _
                                  ByRef OrderInd() As Integer, ByRef Freq() As Integer, _
                                  Optional ByRef Threshold As Double = 0.000001)
        Dim GroupLen As Integer
        Dim I As Integer
        Dim RangeFirst As Double
        Dim RangeLast As Double
        Dim GroupRankValue As Double
        Dim IndFirst As Integer

        'sort variables in the ascending order using the quick sort algorithm
        QuickSort3ArrayA(InArray, OrderInd, Freq, 0, ArraySize - 1)
        RangeFirst = 1.0#
        IndFirst = 0
        GroupLen = Freq(0)
        For I = 1 To ArraySize - 1
            'Within the group, the same values indicates diff in frequencies
            If (InArray(I) - InArray(I - 1)) < Threshold Then
                GroupLen = GroupLen + Freq(I) 'if tie of obs, find the next until nextlen jump
            Else
                'if jump is not less than threshold, the end of the group is found
                RangeLast = RangeFirst + GroupLen - 1.0#
                ' Each entry stands for Freq(i) observations, so a group covers GroupLen rank
                ' positions. Example: 3 (freq 2), 7 (freq 1) gives 3 -> 1.5 and 7 -> 3.
                GroupRankValue = SeriesAdd(RangeFirst, RangeLast) / GroupLen
                'all elements from the origina to the new group has the same rank value
                For J = IndFirst To I - 1
                    InArray(J) = GroupRankValue
                Next
                'setup the next range
                RangeFirst = RangeLast + 1.0#
                IndFirst = I
                GroupLen = Freq(I)
            End If
        Next I
        RangeLast = RangeFirst + GroupLen - 1.0#
        GroupRankValue = SeriesAdd(RangeFirst, RangeLast) / GroupLen
        'all elements from the originato the new group has the same rank value
        For J = IndFirst To I - 1
            InArray(J) = GroupRankValue
        Next
        ' Sorting again on OrderInd returns the ranks in OrderInd order rather than value order.
        QuickSort3ArrayA(OrderInd, InArray, Freq, 0, ArraySize - 1)
    End Sub

    '***********************************************************************
    ' Subroutine GetGroupSum3
    ' Purpose: Calculates group frequency and relative frequency
    '          from values with frequencies
    ' The input arrays are sorted in ascending order first
    ' Note: group ID begins with zero
    '***********************************************************************
    Public Sub GetGroupSum3(ByRef InArray As Object, ByRef InFreqArray As Object, _
                         ByVal NumItem1 As Object, ByRef dynOutIDArray As Object, _
                         ByRef dynOutFreq As Object, _
                         ByRef dynOutProp As Object, ByRef NumItem2 As Object)

        Dim Size As Integer
        Dim i As Integer

        'Initialize size of Output array
        ReDim dynOutFreq(NumItem1 - 1), dynOutIDArray(NumItem1 - 1)

        NumItem2 = 0
        QuickSort2ArrayA(InArray, InFreqArray, 0, NumItem1 - 1)

        'The first item is set up to be group 0.
        dynOutIDArray(NumItem2) = InArray(NumItem2)
        dynOutFreq(NumItem2) = InFreqArray(NumItem2)
        ' Size totals all weights, so proportions are relative to total weight, not item count.
        ' Example: values 2,2,5 with weights 1,3,4 give frequencies 4,4 and proportions 0.5,0.5.
        Size = InFreqArray(NumItem2) ' size of the sub array
        For i = 1 To NumItem1 - 1
            Size = Size + InFreqArray(i)
            If InArray(i) = dynOutIDArray(NumItem2) Then
                dynOutFreq(NumItem2) = dynOutFreq(NumItem2) + InFreqArray(i)
            Else
                NumItem2 = NumItem2 + 1
                dynOutIDArray(NumItem2) = InArray(i)
                dynOutFreq(NumItem2) = dynOutFreq(NumItem2) + InFreqArray(i)
            End If
        Next i

        'Calculate proportions
        ReDim dynOutProp(NumItem2)
        For i = 0 To NumItem2
            dynOutProp(i) = dynOutFreq(i) / Size
        Next i

        ReDim Preserve dynOutProp(NumItem2), dynOutIDArray(NumItem2), dynOutFreq(NumItem2)

        NumItem2 = NumItem2 + 1

    End Sub


    '***********************************************************************
    ' Subroutine Histogram 
    ' Purpose: Calculates group frequencies for a given array
    '***********************************************************************
    Public Sub Histogram(ByRef InArray As Object, ByVal Nin As Integer, _
                               ByRef Nout As Integer, _
                               ByRef dynOutFreqArray As Object, _
                               ByRef dynOutMidValArray As Object)
        'calcualte an absolute histogram for an array.
        Dim intC As Integer
        Dim dblValWidth As Double
        Dim dblValueBegin As Double
        Dim dblValueEnd As Double
        ReDim dynOutFreqArray(Nout), dynOutMidValArray(Nout)
        intC = 0
        ' SortedArray refers to the same array, so the caller's InArray is sorted as well.
        Dim SortedArray As Object = InArray
        QuickSort(SortedArray, 0, Nin - 1)
        ' Bin width is the data range split into Nout parts. Example: values from 0 to 10 with
        ' Nout 5 give width 2, first bin [0, 2).
        dblValWidth = (SortedArray(Nin - 1) - SortedArray(0)) / Nout
        dblValueBegin = SortedArray(0)
        dblValueEnd = SortedArray(0) + dblValWidth
        ' A value at or past the bin's end moves on, over empty bins too, to the bin that holds it;
        ' the largest value goes in the last of the Nout bins.
        For i = 0 To Nin - 1
            While SortedArray(i) >= dblValueEnd And intC < Nout - 1
                dynOutMidValArray(intC) = (dblValueBegin + dblValueEnd) / 2
                dblValueBegin = dblValueEnd
                dblValueEnd = dblValueBegin + dblValWidth
                intC = intC + 1
            End While
            dynOutFreqArray(intC) = dynOutFreqArray(intC) + 1
        Next
        dynOutMidValArray(intC) = (dblValueBegin + dblValueEnd) / 2
        ' Nout comes back as the number of bins up to the one of the largest value.
        ReDim Preserve dynOutFreqArray(intC), dynOutMidValArray(intC)
        Nout = intC + 1
    End Sub

    '***********************************************************************
    ' Function GetMatSS 
    ' Purpose: get sums of square for a matrix
    '***********************************************************************
    Public Function GetMatSS(ByRef InMat(,) As Double, ByRef Dim1 As Short, ByRef Dim2 As Short) As Double
        Dim I As Short
        Dim J As Short
        Dim V As Double
        V = 0
        For I = 0 To Dim1 - 1
            For J = 0 To Dim2 - 1
                ' These are raw squares with no mean removed. Short counters limit each dimension
                ' to 32767.
                V = V + InMat(I, J) * InMat(I, J)
            Next
        Next
        GetMatSS = V
    End Function

    'Purpose:   get number of equal pairs
    '***********************************************************************
    Public Function NumSame(ByRef vec() As Object, ByRef N As Integer) As Integer
        Dim I As Integer
        Dim J As Integer
        Dim Cnt As Integer
        ' Each pair i < j is counted once, so a value appearing k times adds k(k-1)/2. Example:
        ' 3,3,3 gives 3.
        For I = 0 To N - 2
            For J = I + 1 To N - 1
                If vec(I) = vec(J) Then
                    Cnt = Cnt + 1
                End If
            Next J
        Next I
        NumSame = Cnt
    End Function

    Public Sub Long2VarArray(ByRef LongArray() As Integer, ByRef N As Integer, _
                                   ByRef varArray() As Object)
        ReDim varArray(N)
        For i = 0 To N - 1
            varArray(i) = LongArray(i)
        Next
    End Sub

    Public Sub Dbl2VarArray(ByRef DblArray() As Integer, ByRef N As Integer, _
                            ByRef varArray() As Object)
        ReDim varArray(N)
        For i = 0 To N - 1
            varArray(i) = DblArray(i)
        Next
    End Sub

    Public Sub Int2VarArray(ByRef IntArray() As Integer, ByRef N As Integer, _
                            ByRef varArray() As Object)
        ReDim varArray(N)
        For i = 0 To N - 1
            varArray(i) = IntArray(i)
        Next
    End Sub

End Module
