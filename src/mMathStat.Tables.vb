' Builds fixed lookup tables of statistical critical values and offers two small text-counting
' helpers. T95 returns a t-value for a degrees-of-freedom count, reading a 200-entry table and
' switching to a formula beyond it. qCVPrep fills caller-supplied arrays with a grid of
' studentized range q values, plus probability and k arrays whose lengths match the grid's rows
' and columns. FindNumOccurCh2 counts a byte in the ASCII encoding of a string. FindNumOccurStr
' counts a substring by measuring how much shorter the string gets once every match is removed. No
' state is shared between calls, and every table is rebuilt on each call.
Partial Module mMathStat
    ''' <summary>
    ''' DF is passed ByRef but only read. Valid inputs are 1 and above: a DF of 0 or below indexes
    ''' Tvals(-1) or lower and raises IndexOutOfRangeException.
    ''' </summary>
    Public Function T95(ByRef DF As Integer) As Double

        'This function finds the t-value for a 95% probability
        'given DF degrees of freedom
        Dim Tvals(199) As Double

        ' Entry i holds the value for DF = i + 1, so Tvals(0) serves DF 1 and Tvals(199) serves DF
        ' 200.
        Tvals(0) = 12.7062
        Tvals(1) = 4.3027
        Tvals(2) = 3.1824
        Tvals(3) = 2.7765
        Tvals(4) = 2.5706
        Tvals(5) = 2.4469
        Tvals(6) = 2.3646
        Tvals(7) = 2.306
        Tvals(8) = 2.2622
        Tvals(9) = 2.2281
        Tvals(10) = 2.201
        Tvals(11) = 2.1788
        Tvals(12) = 2.1604
        Tvals(13) = 2.1448
        Tvals(14) = 2.1315
        Tvals(15) = 2.1199
        Tvals(16) = 2.1098
        Tvals(17) = 2.1009
        Tvals(18) = 2.093
        Tvals(19) = 2.086
        Tvals(20) = 2.0796
        Tvals(21) = 2.0739
        Tvals(22) = 2.0687
        Tvals(23) = 2.0639
        Tvals(24) = 2.0595
        Tvals(25) = 2.0555
        Tvals(26) = 2.0518
        Tvals(27) = 2.0484
        Tvals(28) = 2.0452
        Tvals(29) = 2.0423
        Tvals(30) = 2.0395
        Tvals(31) = 2.0369
        Tvals(32) = 2.0345
        Tvals(33) = 2.0322
        Tvals(34) = 2.0301
        Tvals(35) = 2.0281
        Tvals(36) = 2.0262
        Tvals(37) = 2.0244
        Tvals(38) = 2.0227
        Tvals(39) = 2.0211
        Tvals(40) = 2.0195
        Tvals(41) = 2.0181
        Tvals(42) = 2.0167
        Tvals(43) = 2.0154
        Tvals(44) = 2.0141
        Tvals(45) = 2.0129
        Tvals(46) = 2.0117
        Tvals(47) = 2.0106
        Tvals(48) = 2.0096
        Tvals(49) = 2.0086
        Tvals(50) = 2.0076
        Tvals(51) = 2.0066
        Tvals(52) = 2.0057
        Tvals(53) = 2.0049
        Tvals(54) = 2.004
        Tvals(55) = 2.0032
        Tvals(56) = 2.0025
        Tvals(57) = 2.0017
        Tvals(58) = 2.001
        Tvals(59) = 2.0003
        Tvals(60) = 1.9996
        Tvals(61) = 1.999
        Tvals(62) = 1.9983
        Tvals(63) = 1.9977
        Tvals(64) = 1.9971
        Tvals(65) = 1.9966
        Tvals(66) = 1.996
        Tvals(67) = 1.9955
        Tvals(68) = 1.9949
        Tvals(69) = 1.9944
        Tvals(70) = 1.9939
        Tvals(71) = 1.9935
        Tvals(72) = 1.993
        Tvals(73) = 1.9925
        Tvals(74) = 1.9921
        Tvals(75) = 1.9917
        Tvals(76) = 1.9913
        Tvals(77) = 1.9908
        Tvals(78) = 1.9905
        Tvals(79) = 1.9901
        Tvals(80) = 1.9897
        Tvals(81) = 1.9893
        Tvals(82) = 1.989
        Tvals(83) = 1.9886
        Tvals(84) = 1.9883
        Tvals(85) = 1.9879
        Tvals(86) = 1.9876
        Tvals(87) = 1.9873
        Tvals(88) = 1.987
        Tvals(89) = 1.9867
        Tvals(90) = 1.9864
        Tvals(91) = 1.9861
        Tvals(92) = 1.9858
        Tvals(93) = 1.9855
        Tvals(94) = 1.9852
        Tvals(95) = 1.985
        Tvals(96) = 1.9847
        Tvals(97) = 1.9845
        Tvals(98) = 1.9842
        Tvals(99) = 1.984
        Tvals(100) = 1.9837
        Tvals(101) = 1.9835
        Tvals(102) = 1.9833
        Tvals(103) = 1.983
        Tvals(104) = 1.9828
        Tvals(105) = 1.9826
        Tvals(106) = 1.9824
        Tvals(107) = 1.9822
        Tvals(108) = 1.982
        Tvals(109) = 1.9818
        Tvals(110) = 1.9816
        Tvals(111) = 1.9814
        Tvals(112) = 1.9812
        Tvals(113) = 1.981
        Tvals(114) = 1.9808
        Tvals(115) = 1.9806
        Tvals(116) = 1.9804
        Tvals(117) = 1.9803
        Tvals(118) = 1.9801
        Tvals(119) = 1.9799
        Tvals(120) = 1.9798
        Tvals(121) = 1.9796
        Tvals(122) = 1.9794
        Tvals(123) = 1.9793
        Tvals(124) = 1.9791
        Tvals(125) = 1.979
        Tvals(126) = 1.9788
        Tvals(127) = 1.9787
        Tvals(128) = 1.9785
        Tvals(129) = 1.9784
        Tvals(130) = 1.9782
        Tvals(131) = 1.9781
        Tvals(132) = 1.978
        Tvals(133) = 1.9778
        Tvals(134) = 1.9777
        Tvals(135) = 1.9776
        Tvals(136) = 1.9774
        Tvals(137) = 1.9773
        Tvals(138) = 1.9772
        Tvals(139) = 1.9771
        Tvals(140) = 1.9769
        Tvals(141) = 1.9768
        Tvals(142) = 1.9767
        Tvals(143) = 1.9766
        Tvals(144) = 1.9765
        Tvals(145) = 1.9763
        Tvals(146) = 1.9762
        Tvals(147) = 1.9761
        Tvals(148) = 1.976
        Tvals(149) = 1.9759
        Tvals(150) = 1.9758
        Tvals(151) = 1.9757
        Tvals(152) = 1.9756
        Tvals(153) = 1.9755
        Tvals(154) = 1.9754
        Tvals(155) = 1.9753
        Tvals(156) = 1.9752
        Tvals(157) = 1.9751
        Tvals(158) = 1.975
        Tvals(159) = 1.9749
        Tvals(160) = 1.9748
        Tvals(161) = 1.9747
        Tvals(162) = 1.9746
        Tvals(163) = 1.9745
        Tvals(164) = 1.9744
        Tvals(165) = 1.9744
        Tvals(166) = 1.9743
        Tvals(167) = 1.9742
        Tvals(168) = 1.9741
        Tvals(169) = 1.974
        Tvals(170) = 1.9739
        Tvals(171) = 1.9739
        Tvals(172) = 1.9738
        Tvals(173) = 1.9737
        Tvals(174) = 1.9736
        Tvals(175) = 1.9735
        Tvals(176) = 1.9735
        Tvals(177) = 1.9734
        Tvals(178) = 1.9733
        Tvals(179) = 1.9732
        Tvals(180) = 1.9732
        Tvals(181) = 1.9731
        Tvals(182) = 1.973
        Tvals(183) = 1.9729
        Tvals(184) = 1.9729
        Tvals(185) = 1.9728
        Tvals(186) = 1.9727
        Tvals(187) = 1.9727
        Tvals(188) = 1.9726
        Tvals(189) = 1.9725
        Tvals(190) = 1.9725
        Tvals(191) = 1.9724
        Tvals(192) = 1.9723
        Tvals(193) = 1.9723
        Tvals(194) = 1.9722
        Tvals(195) = 1.9721
        Tvals(196) = 1.9721
        Tvals(197) = 1.972
        Tvals(198) = 1.972
        Tvals(199) = 1.9719

        Dim RetVal As Double

        ' Above 200 the table ends and an approximation takes over that tends toward 1.96 as DF
        ' grows; DF = 250 gives 1.96 + 2.0 / 250 = 1.968. The / operator divides as Double, so
        ' there is no integer truncation. DF = 200 itself still reads the table.
        If DF > 200 Then
            RetVal = 1.96 + 2.0 / DF
        Else
            ' The index is offset by one because the table starts at DF 1: DF = 5 reads Tvals(4) =
            ' 2.5706.
            RetVal = Tvals(DF - 1)
        End If

        T95 = RetVal

    End Function

    ''' <summary>
    ''' SearchCh is compared against ASCII-encoded bytes, which only range from 0 to 127, so a
    ''' SearchCh of 128 or more never matches and the result is 0.
    ''' </summary>
    Public Function FindNumOccurCh2(ByRef InputStr As String, ByVal SearchCh As Byte) As Integer

        '******************************************************************************************
        'Purpose: The function returns the number of times a byte Value ("SearchCh") occurs in a "string".
        '******************************************************************************************

        Dim i As Integer
        Dim RetVal As Integer
        Dim InputEncoded() As Byte  ' The encoded "string" for the ASCII alphabet.

        ' Encoding.ASCII turns each character it cannot represent into the byte for "?", so
        ' searching for that byte also counts every non-ASCII character.
        InputEncoded = System.Text.Encoding.ASCII.GetBytes(InputStr) 'Gets the encoding for the ASCII alphabet

        ' The loop runs over the bytes, which are fewer than the chars when a surrogate pair
        ' encodes to one "?".
        For i = 0 To UBound(InputEncoded) 'Read each value in the array "InputEncoded"
            If InputEncoded(i) = SearchCh Then 'If the value of the array at element i is the same as SearchCh, then RetVal is increased by 1.
                RetVal = RetVal + 1
            End If
        Next i

        ' RetVal starts at 0 by default, so an empty string, whose byte array has UBound -1 and
        ' skips the loop, or a string with no match returns 0.
        FindNumOccurCh2 = RetVal 'Returns the number of times the search Value occurs.

    End Function
    ''' <summary>
    ''' Counts non-overlapping matches, which Replace finds left to right using its default
    ''' case-sensitive binary compare. For example, "aaa" searched for "aa" gives 1, not 2, and
    ''' "ABC" searched for "b" gives 0.
    ''' </summary>
    Public Function FindNumOccurStr(ByRef InputStr As String, ByRef SearchStr As String) As Integer

        '******************************************************************************************
        'Purpose: The function returns the number of substrings in a string.
        '******************************************************************************************
        Dim RetVal As Integer
        Dim Trimere As String

        ' Removing every match shortens the string by exactly Len(SearchStr) per match, which the
        ' division below relies on.
        Trimere = Replace(InputStr, SearchStr, "")

        ' Example: "abcabc" with "bc" leaves "aa", so (6 - 2) / 2 = 2. The / operator yields a
        ' Double, but the difference is always a whole multiple of Len(SearchStr), so storing the
        ' result in an Integer loses nothing.
        RetVal = (Len(InputStr) - Len(Trimere)) / Len(SearchStr)

        FindNumOccurStr = RetVal

    End Function

    ''' <summary>
    ''' All five parameters are outputs. The three arrays are reallocated with ReDim, which discards
    ''' whatever the caller passed in, and the two sizes are overwritten with 8 and 35.
    ''' </summary>
    Public Sub qCVPrep(ByRef qCVMatOut As Double(,), ByRef ProbArrayOut As Double(), ByRef PArraySize As Integer, ByRef kArrayOut As Double(), ByRef kArraySize As Integer)
        'Purpose: Fill in the values of the studentized range q. Used in calculating critical value for the Tukey multiple range test.

        Dim j As Integer
        Dim k As Integer

        ' These two sizes fix every later shape. qCVMat1 and qCVMat05 each hold 4 x 35 = 140
        ' values, so changing either size also requires changing those arrays and the 4 that
        ' starts the second fill loop.
        PArraySize = 8
        kArraySize = 35

        ' Row indices run 0 to 7, the same range as ProbArrayOut, and column indices run 0 to 34,
        ' the same range as kArrayOut.
        ReDim qCVMatOut(0 To PArraySize - 1, 0 To kArraySize - 1) 'Creates a 2D array.

        ReDim ProbArrayOut(0 To PArraySize - 1) 'Creates a 1D array
        ReDim kArrayOut(0 To kArraySize - 1) 'Creates a 1D array

        'Initialize variables
        Dim Index As Integer
        ' Declared as Object, so qCVMat(Index) below is a late-bound index into the Double array
        ' assigned to it.
        Dim qCVMat As Object
        Index = 0

        ' These are the local sources for the output arrays; their bounds of 7 and 34 equal
        ' PArraySize - 1 and kArraySize - 1.
        Dim ProbArray(7) As Double
        Dim kArray(34) As Integer

        ' Probabilities descend from 0.5 to 0.001, and the q grid's rows are filled in this same
        ' index order.
        ProbArray(0) = 0.5 'Initialize array
        ProbArray(1) = 0.2 'Initialize array
        ProbArray(2) = 0.1 'Initialize array
        ProbArray(3) = 0.05 'Initialize array
        ProbArray(4) = 0.025 'Initialize array
        ProbArray(5) = 0.01 'Initialize array
        ProbArray(6) = 0.005 'Initialize array
        ProbArray(7) = 0.001 'Initialize array

        ' The k values step by 1 from 2 to 20, by 2 from 22 to 40 and by 10 from 50 to 100, giving
        ' 19 + 10 + 6 = 35 columns.
        kArray(0) = 2 'Initialize array
        kArray(1) = 3 'Initialize array
        kArray(2) = 4 'Initialize array
        kArray(3) = 5 'Initialize array
        kArray(4) = 6 'Initialize array
        kArray(5) = 7 'Initialize array
        kArray(6) = 8 'Initialize array
        kArray(7) = 9 'Initialize array
        kArray(8) = 10 'Initialize array
        kArray(9) = 11 'Initialize array
        kArray(10) = 12 'Initialize array
        kArray(11) = 13 'Initialize array
        kArray(12) = 14 'Initialize array
        kArray(13) = 15 'Initialize array
        kArray(14) = 16 'Initialize array
        kArray(15) = 17 'Initialize array
        kArray(16) = 18 'Initialize array
        kArray(17) = 19 'Initialize array
        kArray(18) = 20 'Initialize array
        kArray(19) = 22 'Initialize array
        kArray(20) = 24 'Initialize array
        kArray(21) = 26 'Initialize array
        kArray(22) = 28 'Initialize array
        kArray(23) = 30 'Initialize array
        kArray(24) = 32 'Initialize array
        kArray(25) = 34 'Initialize array
        kArray(26) = 36 'Initialize array
        kArray(27) = 38 'Initialize array
        kArray(28) = 40 'Initialize array
        kArray(29) = 50 'Initialize array
        kArray(30) = 60 'Initialize array
        kArray(31) = 70 'Initialize array
        kArray(32) = 80 'Initialize array
        kArray(33) = 90 'Initialize array
        kArray(34) = 100 'Initialize array

        ' Copies element by element into the newly allocated output array rather than handing out
        ' the local array.
        For j = 0 To PArraySize - 1
            ProbArrayOut(j) = ProbArray(j) 'Returns ProbArray as ProbArrayOut.
        Next j

        For j = 0 To kArraySize - 1
            ' Each Integer k value widens to Double in kArrayOut, so kArrayOut(0) = 2.0.
            kArrayOut(j) = kArray(j) 'Returns kArray as kArrayOut.
        Next j

        'Initialize values in qCVMat
        Dim qCVMat1(0 To 139) As Double

        ' The values are laid out row by row: indices 0 to 34 become row 0 of qCVMatOut, 35 to 69
        ' row 1, 70 to 104 row 2 and 105 to 139 row 3, with one value per k column in kArray
        ' order.
        qCVMat1(0) = 0.9539
        qCVMat1(1) = 1.588
        qCVMat1(2) = 1.978
        qCVMat1(3) = 2.257
        qCVMat1(4) = 2.472
        qCVMat1(5) = 2.645
        qCVMat1(6) = 2.791
        qCVMat1(7) = 2.915
        qCVMat1(8) = 3.024
        qCVMat1(9) = 3.121
        qCVMat1(10) = 3.207
        qCVMat1(11) = 3.285
        qCVMat1(12) = 3.356
        qCVMat1(13) = 3.422
        qCVMat1(14) = 3.482
        qCVMat1(15) = 3.538
        qCVMat1(16) = 3.591
        qCVMat1(17) = 3.64
        qCVMat1(18) = 3.686
        qCVMat1(19) = 3.771
        qCVMat1(20) = 3.847
        qCVMat1(21) = 3.916
        qCVMat1(22) = 3.979
        qCVMat1(23) = 4.037
        qCVMat1(24) = 4.091
        qCVMat1(25) = 4.141
        qCVMat1(26) = 4.188
        qCVMat1(27) = 4.232
        qCVMat1(28) = 4.274
        qCVMat1(29) = 4.45
        qCVMat1(30) = 4.591
        qCVMat1(31) = 4.707
        qCVMat1(32) = 4.806
        qCVMat1(33) = 4.892
        qCVMat1(34) = 4.968

        qCVMat1(35) = 1.812
        qCVMat1(36) = 2.424
        qCVMat1(37) = 2.784
        qCVMat1(38) = 3.037
        qCVMat1(39) = 3.232
        qCVMat1(40) = 3.389
        qCVMat1(41) = 3.52
        qCVMat1(42) = 3.632
        qCVMat1(43) = 3.73
        qCVMat1(44) = 3.817
        qCVMat1(45) = 3.895
        qCVMat1(46) = 3.966
        qCVMat1(47) = 4.03
        qCVMat1(48) = 4.089
        qCVMat1(49) = 4.144
        qCVMat1(50) = 4.195
        qCVMat1(51) = 4.242
        qCVMat1(52) = 4.287
        qCVMat1(53) = 4.329
        qCVMat1(54) = 4.405
        qCVMat1(55) = 4.475
        qCVMat1(56) = 4.537
        qCVMat1(57) = 4.595
        qCVMat1(58) = 4.648
        qCVMat1(59) = 4.697
        qCVMat1(60) = 4.743
        qCVMat1(61) = 4.786
        qCVMat1(62) = 4.826
        qCVMat1(63) = 4.864
        qCVMat1(64) = 5.026
        qCVMat1(65) = 5.155
        qCVMat1(66) = 5.262
        qCVMat1(67) = 5.353
        qCVMat1(68) = 5.433
        qCVMat1(69) = 5.503

        qCVMat1(70) = 2.326
        qCVMat1(71) = 2.902
        qCVMat1(72) = 3.24
        qCVMat1(73) = 3.478
        qCVMat1(74) = 3.661
        qCVMat1(75) = 3.808
        qCVMat1(76) = 3.931
        qCVMat1(77) = 4.037
        qCVMat1(78) = 4.129
        qCVMat1(79) = 4.211
        qCVMat1(80) = 4.285
        qCVMat1(81) = 4.351
        qCVMat1(82) = 4.412
        qCVMat1(83) = 4.468
        qCVMat1(84) = 4.519
        qCVMat1(85) = 4.568
        qCVMat1(86) = 4.612
        qCVMat1(87) = 4.654
        qCVMat1(88) = 4.694
        qCVMat1(89) = 4.767
        qCVMat1(90) = 4.832
        qCVMat1(91) = 4.892
        qCVMat1(92) = 4.947
        qCVMat1(93) = 4.997
        qCVMat1(94) = 5.044
        qCVMat1(95) = 5.087
        qCVMat1(96) = 5.128
        qCVMat1(97) = 5.166
        qCVMat1(98) = 5.202
        qCVMat1(99) = 5.357
        qCVMat1(100) = 5.48
        qCVMat1(101) = 5.582
        qCVMat1(102) = 5.669
        qCVMat1(103) = 5.745
        qCVMat1(104) = 5.812

        qCVMat1(105) = 2.772
        qCVMat1(106) = 3.314
        qCVMat1(107) = 3.633
        qCVMat1(108) = 3.858
        qCVMat1(109) = 4.03
        qCVMat1(110) = 4.17
        qCVMat1(111) = 4.286
        qCVMat1(112) = 4.387
        qCVMat1(113) = 4.474
        qCVMat1(114) = 4.552
        qCVMat1(115) = 4.622
        qCVMat1(116) = 4.685
        qCVMat1(117) = 4.743
        qCVMat1(118) = 4.796
        qCVMat1(119) = 4.845
        qCVMat1(120) = 4.891
        qCVMat1(121) = 4.934
        qCVMat1(122) = 4.974
        qCVMat1(123) = 5.012
        qCVMat1(124) = 5.081
        qCVMat1(125) = 5.144
        qCVMat1(126) = 5.201
        qCVMat1(127) = 5.253
        qCVMat1(128) = 5.301
        qCVMat1(129) = 5.346
        qCVMat1(130) = 5.388
        qCVMat1(131) = 5.427
        qCVMat1(132) = 5.463
        qCVMat1(133) = 5.498
        qCVMat1(134) = 5.646
        qCVMat1(135) = 5.764
        qCVMat1(136) = 5.863
        qCVMat1(137) = 5.947
        qCVMat1(138) = 6.02
        qCVMat1(139) = 6.085

        ' Arrays are reference types, so this makes qCVMat refer to qCVMat1 rather than a copy of
        ' it; the first fill loop reads through this reference.
        qCVMat = qCVMat1

        Dim qCVMat05(0 To 139) As Double

        ' Uses the same row-by-row layout as qCVMat1, but these 140 values fill rows 4 to 7 of
        ' qCVMatOut.
        qCVMat05(0) = 3.17
        qCVMat05(1) = 3.682
        qCVMat05(2) = 3.984
        qCVMat05(3) = 4.197
        qCVMat05(4) = 4.361
        qCVMat05(5) = 4.494
        qCVMat05(6) = 4.605
        qCVMat05(7) = 4.7
        qCVMat05(8) = 4.784
        qCVMat05(9) = 4.858
        qCVMat05(10) = 4.925
        qCVMat05(11) = 4.985
        qCVMat05(12) = 5.041
        qCVMat05(13) = 5.092
        qCVMat05(14) = 5.139
        qCVMat05(15) = 5.183
        qCVMat05(16) = 5.224
        qCVMat05(17) = 5.262
        qCVMat05(18) = 5.299
        qCVMat05(19) = 5.365
        qCVMat05(20) = 5.425
        qCVMat05(21) = 5.48
        qCVMat05(22) = 5.53
        qCVMat05(23) = 5.577
        qCVMat05(24) = 5.62
        qCVMat05(25) = 5.66
        qCVMat05(26) = 5.698
        qCVMat05(27) = 5.733
        qCVMat05(28) = 5.766
        qCVMat05(29) = 5.909
        qCVMat05(30) = 6.023
        qCVMat05(31) = 6.118
        qCVMat05(32) = 6.199
        qCVMat05(33) = 6.27
        qCVMat05(34) = 6.333

        qCVMat05(35) = 3.643
        qCVMat05(36) = 4.12
        qCVMat05(37) = 4.403
        qCVMat05(38) = 4.603
        qCVMat05(39) = 4.757
        qCVMat05(40) = 4.882
        qCVMat05(41) = 4.987
        qCVMat05(42) = 5.078
        qCVMat05(43) = 5.157
        qCVMat05(44) = 5.227
        qCVMat05(45) = 5.29
        qCVMat05(46) = 5.348
        qCVMat05(47) = 5.4
        qCVMat05(48) = 5.448
        qCVMat05(49) = 5.493
        qCVMat05(50) = 5.535
        qCVMat05(51) = 5.574
        qCVMat05(52) = 5.611
        qCVMat05(53) = 5.645
        qCVMat05(54) = 5.709
        qCVMat05(55) = 5.766
        qCVMat05(56) = 5.818
        qCVMat05(57) = 5.866
        qCVMat05(58) = 5.911
        qCVMat05(59) = 5.952
        qCVMat05(60) = 5.99
        qCVMat05(61) = 6.026
        qCVMat05(62) = 6.06
        qCVMat05(63) = 6.092
        qCVMat05(64) = 6.228
        qCVMat05(65) = 6.338
        qCVMat05(66) = 6.429
        qCVMat05(67) = 6.507
        qCVMat05(68) = 6.575
        qCVMat05(69) = 6.636

        qCVMat05(70) = 3.97
        qCVMat05(71) = 4.424
        qCVMat05(72) = 4.694
        qCVMat05(73) = 4.886
        qCVMat05(74) = 5.033
        qCVMat05(75) = 5.154
        qCVMat05(76) = 5.255
        qCVMat05(77) = 5.341
        qCVMat05(78) = 5.418
        qCVMat05(79) = 5.485
        qCVMat05(80) = 5.546
        qCVMat05(81) = 5.602
        qCVMat05(82) = 5.652
        qCVMat05(83) = 5.699
        qCVMat05(84) = 5.742
        qCVMat05(85) = 5.783
        qCVMat05(86) = 5.82
        qCVMat05(87) = 5.856
        qCVMat05(88) = 5.889
        qCVMat05(89) = 5.951
        qCVMat05(90) = 6.006
        qCVMat05(91) = 6.057
        qCVMat05(92) = 6.103
        qCVMat05(93) = 6.146
        qCVMat05(94) = 6.186
        qCVMat05(95) = 6.223
        qCVMat05(96) = 6.258
        qCVMat05(97) = 6.291
        qCVMat05(98) = 6.322
        qCVMat05(99) = 6.454
        qCVMat05(100) = 6.561
        qCVMat05(101) = 6.649
        qCVMat05(102) = 6.725
        qCVMat05(103) = 6.792
        qCVMat05(104) = 6.85

        qCVMat05(105) = 4.654
        qCVMat05(106) = 5.063
        qCVMat05(107) = 5.309
        qCVMat05(108) = 5.484
        qCVMat05(109) = 5.619
        qCVMat05(110) = 5.73
        qCVMat05(111) = 5.823
        qCVMat05(112) = 5.903
        qCVMat05(113) = 5.973
        qCVMat05(114) = 6.036
        qCVMat05(115) = 6.092
        qCVMat05(116) = 6.144
        qCVMat05(117) = 6.191
        qCVMat05(118) = 6.234
        qCVMat05(119) = 6.274
        qCVMat05(120) = 6.312
        qCVMat05(121) = 6.347
        qCVMat05(122) = 6.38
        qCVMat05(123) = 6.411
        qCVMat05(124) = 6.469
        qCVMat05(125) = 6.52
        qCVMat05(126) = 6.568
        qCVMat05(127) = 6.611
        qCVMat05(128) = 6.651
        qCVMat05(129) = 6.689
        qCVMat05(130) = 6.723
        qCVMat05(131) = 6.756
        qCVMat05(132) = 6.787
        qCVMat05(133) = 6.816
        qCVMat05(134) = 6.941
        qCVMat05(135) = 7.041
        qCVMat05(136) = 7.124
        qCVMat05(137) = 7.196
        qCVMat05(138) = 7.259
        qCVMat05(139) = 7.314

        ' PArraySize / 2 evaluates to the Double 4.0, so the bound is 3 and this loop fills rows 0
        ' to 3. Index keeps counting across rows, so qCVMatOut(j, k) = qCVMat1(j * 35 + k); for
        ' example, qCVMatOut(2, 0) = qCVMat1(70) = 2.326.
        For j = 0 To PArraySize / 2 - 1
            For k = 0 To kArraySize - 1
                qCVMatOut(j, k) = qCVMat(Index) 'Returns elements of qCVMat as qCVMatOut
                Index = Index + 1
            Next k

        Next j

        ' Index must restart at 0 because qCVMat05 is a separate array; without this reset it
        ' would start at 140 and run past the end of qCVMat05.
        Index = 0
        ' Starts at row 4 to continue where the first loop stopped, so qCVMatOut(j, k) =
        ' qCVMat05((j - 4) * 35 + k); for example, qCVMatOut(5, 1) = qCVMat05(36) = 4.12.
        For j = 4 To PArraySize - 1
            For k = 0 To kArraySize - 1
                qCVMatOut(j, k) = qCVMat05(Index) 'Returns elements of qCVMat05 as qCVMatOut
                Index = Index + 1
            Next k

        Next j

    End Sub
End Module
