''' <summary>
''' mMat and mOTUNameTree are module-level and written by InterNodeDis. Each routine must ReDim them
''' before walking a tree, and concurrent calls would share them.
''' </summary>
Module mPatristic
    'mMat holds the patristic distance matrix
    Private mMat As Double(,)

    'mOTUNameTree holds the otu names, one-to-one correspond to the index
    Private mOTUNameTree As String()

    ''' <summary>
    ''' Builds the tip-to-tip patristic distances of one Newick tree. Only the strict lower triangle
    ''' of DistMat (i &gt; j) is filled; the diagonal and upper triangle stay 0.
    ''' </summary>
    Public Function PatristicFromNHTree(ByVal sNHTree As String, ByVal lNumOTU As Integer, ByRef DistMat As Double(,) _
                                          , ByRef sErr As String, ByVal bReIndex As Boolean, Optional ByVal sSeqNameArray As Object = Nothing _
                                          , Optional ByVal ImpossiblyLargeDis As Double = 1000) As Boolean
        'Created on 07/18/2004
        'Last modified on 08/18/2008

        'sNHTree contains a rooted tree in Newick format
        'lNumOTU is the number of OTUs (tip nodes) in the tree

        'ImpossiblyLargeDis is used to indicate a really large distance
        'between two nodes. The default is 1000
        'When a tree does have multifurcations, I use a very large distance
        'between two nodes in multifurcation in order to calculate distance
        'between all the tree nodes. For example, for a four-taxon tree: (2,(3,(1,4)5)6)root;
        'the distances for nodes 3 and 1, three and 4... are ImpossiblyLargeDis.
        'When I call this distance matrix to calculate OTU-OTU distance,
        'I ignorance these impossibly large distances. It can not affect the OTU-OTU distance

        Dim bRootBifurcate As Boolean

        Dim Temp1D() As Double = {}
        Dim lNumNode As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim treeRoot As MyNode

        Dim Index2() As Integer
        Dim Index3() As Integer
        Dim sOTUName As String()

        If GetTreeInfo(sNHTree, lNumNode, lNumOTU, bRootBifurcate) Then
            ReDim mMat(lNumNode - 1, lNumNode - 1)
            ReDim Temp1D(lNumNode * lNumNode - 1)
            ReDim mOTUNameTree(lNumOTU - 1)

            ReDim DistMat(lNumOTU - 1, lNumOTU - 1)

            ' Every pair starts at ImpossiblyLargeDis so that only real edges hold a finite value.
            ' It must exceed every path length in the tree, or the min(d) step would keep the
            ' placeholder instead of the path.
            For i = 0 To lNumNode - 1
                For j = 0 To lNumNode - 1
                    mMat(i, j) = ImpossiblyLargeDis
                Next
            Next
        Else
            sErr = "Error in GetTreeInfo" & vbCrLf
            PatristicFromNHTree = False
            Exit Function
        End If

        treeRoot = New MyNode
        If ReadNHTree(sNHTree, treeRoot, False, sErr, " ") = False Then
            sErr = "Error in ReadNHTree" & vbCrLf & sErr
            PatristicFromNHTree = False
            Exit Function
        End If

        ' Tips must carry Index values 0 to lNumOTU - 1, because mOTUNameTree is sized lNumOTU and
        ' the tip distances are read from those rows of mMat.
        Call InterNodeDis(treeRoot)

        ' This flattens mMat row-major, while MinD reads column-major. The two agree because mMat
        ' is symmetric.
        k = 0
        For i = 0 To lNumNode - 1
            For j = 0 To lNumNode - 1
                Temp1D(k) = mMat(i, j)
                k = k + 1
            Next
        Next

        ' MinD always returns True, so the completed matrix is always copied back.
        If MinD(False, lNumNode, Temp1D, False) Then
            k = 0
            For i = 0 To lNumNode - 1
                For j = 0 To lNumNode - 1
                    mMat(i, j) = Temp1D(k)
                    k = k + 1
                Next
            Next
        End If

        If bReIndex Then
            ReDim Index2(lNumOTU - 1)
            ReDim Index3(lNumOTU - 1)
            ReDim sOTUName(lNumOTU - 1)

            ' Index2 starts as 0 to lNumOTU - 1 and goes into the sort with the names, so that a
            ' sorted position can be mapped back to a position in sSeqNameArray.
            For i = 0 To lNumOTU - 1
                Index2(i) = i
                sOTUName(i) = sSeqNameArray(i)
            Next

            Call QuickSort2ArrayA(sOTUName, Index2, 0, lNumOTU - 1)

            For i = 0 To lNumOTU - 1
                ' Index3(i) is the position in sSeqNameArray of the tip with tree index i. Every
                ' tip caption must occur among the names, and two tips with the same caption get
                ' the same position.
                Index3(i) = Index2(FindOneInSortedStrArray(sOTUName, lNumOTU, mOTUNameTree(i), 0))
            Next

            ' This reads only the lower triangle (i > j) and writes only the upper one (smaller
            ' new index as row), so no source value is overwritten before it is read.
            For i = 1 To lNumOTU - 1
                For j = 0 To i - 1
                    If Index3(i) > Index3(j) Then
                        mMat(Index3(j), Index3(i)) = mMat(i, j)
                    Else
                        mMat(Index3(i), Index3(j)) = mMat(i, j)
                    End If
                Next
            Next

            ' Mirror the reindexed upper triangle into the lower one, which is what gets copied to
            ' DistMat.
            For i = 1 To lNumOTU - 1
                For j = 0 To i - 1
                    mMat(i, j) = mMat(j, i)
                Next
            Next
        End If

        For i = 1 To lNumOTU - 1
            For j = 0 To i - 1
                DistMat(i, j) = mMat(i, j)
            Next
        Next
        treeRoot = Nothing
        PatristicFromNHTree = True

    End Function

    ''' <summary>
    ''' Computes patristic distances for every tree in sNHTreeMult, one tree per line, and writes a
    ''' fixed-width table to sOut: a tree number column, then one 11-character column per tip pair.
    ''' A tree that fails to parse is noted in sErr and gets a row with only its number; the
    ''' function still returns True.
    ''' </summary>
    Public Function PatristicFromNHTreeMult(ByRef sNHTreeMult As String, ByRef sErr As String _
                                            , ByRef sOut As String, ByRef ProgressBar1 As ProgressBar, Optional ByVal ImpossiblyLargeDis As Double = 1000) As Boolean
        'Created on 07/18/2004
        'last modified on 08/18/2008

        'sNHTreeMult contains multiple trees in Newick format
        'ProgressBar1 used to show the calculation progress
        'ImpossiblyLargeDis is used to indicate a really large distance
        'between two nodes. The default is 1000
        'When a tree does have multifurcations, I use a very large distance
        'between two nodes in multifurcation in order to calculate distance
        'between all the tree nodes. For example, for a four-taxon tree: (2,(3,(1,4)5)6)root;
        'the distances for nodes 3 and 1, three and 4... are ImpossiblyLargeDis.
        'When I call this distance matrix to calculate OTU-OTU distance,
        'I ignorance these impossibly large distances. It can not affect the OTU-OTU distance

        Dim Temp1D() As Double
        Dim treeRoot As MyNode

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim FirstIndex As Integer
        Dim Index2() As Integer
        Dim Index3() As Integer

        Dim NumNodeSqMat As Integer
        Dim NumOTU As Integer
        Dim lNumOTUDropTree As Integer
        Dim m As Integer
        Dim ToStrLen As Integer
        Dim aLine As String
        Dim sOTUName As String()
        Dim sOTUNameDropTree As String()

        Dim sAllTrees() As String
        Dim lAllTreesLen As Integer
        Dim sLineEnd As String
        Dim TreeID As Integer
        Dim bRootBifurcate As Boolean
        Dim bDropTree() As Boolean
        Dim dDropped2DArray(,) As Double

        PatristicFromNHTreeMult = False
        aLine = ""
        treeRoot = New MyNode
        ReDim sOTUName(-1)
        ' Text before the first "(" and after the last ";" is dropped, so surrounding text does
        ' not become an extra tree. Text without "(" holds no tree.
        i = InStr(sNHTreeMult, "(")
        If i = 0 Then
            sErr = "No tree found" & vbCrLf
            Exit Function
        End If
        sNHTreeMult = Mid(sNHTreeMult, i)
        i = InStrRev(sNHTreeMult, ";")
        sNHTreeMult = Left(sNHTreeMult, i)

        'correct file format
        sLineEnd = GetLineEnd(sNHTreeMult)
        sAllTrees = Split(sNHTreeMult, sLineEnd)

        lAllTreesLen = UBound(sAllTrees) + 1
        ReDim bDropTree(lAllTreesLen - 1)


        '******************************************************************************************************************************************
        'Create empty DistMat, make it must big enough to accomadate all the trees
        'This step also will make all the Distance matrix with the same size (numNode X NumNode)
        If GetTreeInfo(sAllTrees(0), NumNodeSqMat, NumOTU, bRootBifurcate) Then
            ' Node and tip counts come from the first tree only, so every tree must have the same
            ' tips and node count. With 5 tips there are 5 * 4 / 2 = 10 pair columns; n(n-1) is
            ' always even, so the division is exact.
            lNumOTUDropTree = NumOTU * (NumOTU - 1) / 2
            ReDim dDropped2DArray(lAllTreesLen - 1, lNumOTUDropTree - 1)
        Else
            sErr = "Error in GetTreeInfo" & vbCrLf
            Exit Function
        End If

        ' Tip names from the first tree fix the column order for every tree, so the columns mean
        ' the same pair in every row.
        GetOTUFromTreeStr(sAllTrees(0), sOTUName, NumOTU, bRootBifurcate)
        '******************************************************************************************************************************************

        With ProgressBar1
            .Minimum = 0
            .Maximum = lAllTreesLen
        End With

        For TreeID = 0 To lAllTreesLen - 1
            If ReadNHTree(sAllTrees(TreeID), treeRoot, False, aLine, " ") = False Then
                bDropTree(TreeID) = True
                sErr = sErr & "Error in tree " & (TreeID + 1) & ": " & aLine
            Else

                ' mMat is rebuilt for each tree so no distances carry over from the previous one.
                ReDim mMat(NumNodeSqMat - 1, NumNodeSqMat - 1)
                ReDim Temp1D(NumNodeSqMat * NumNodeSqMat - 1)
                ReDim mOTUNameTree(NumOTU - 1)

                For i = 0 To NumNodeSqMat - 1
                    For j = 0 To NumNodeSqMat - 1
                        mMat(i, j) = ImpossiblyLargeDis 'This line helps the tree T=(1:1,2:2);
                    Next
                Next
                Call InterNodeDis(treeRoot)

                FirstIndex = 0
                For i = 0 To NumNodeSqMat - 1
                    For j = 0 To NumNodeSqMat - 1
                        Temp1D(FirstIndex) = mMat(i, j)
                        FirstIndex = FirstIndex + 1
                    Next
                Next

                If MinD(False, NumNodeSqMat, Temp1D, False) Then
                    FirstIndex = 0
                    For i = 0 To NumNodeSqMat - 1
                        For j = 0 To NumNodeSqMat - 1
                            mMat(i, j) = Temp1D(FirstIndex)
                            FirstIndex = FirstIndex + 1
                        Next
                    Next
                End If

                ReDim Index2(NumOTU - 1)

                ReDim Index3(NumOTU - 1)
                ReDim sOTUNameDropTree(NumOTU - 1)

                For m = 0 To NumOTU - 1
                    Index2(m) = m
                    sOTUNameDropTree(m) = sOTUName(m)
                Next

                Call QuickSort2ArrayA(sOTUNameDropTree, Index2, 0, NumOTU - 1)

                For m = 0 To NumOTU - 1
                    Index3(m) = Index2(FindOneInSortedStrArray(sOTUNameDropTree, NumOTU, mOTUNameTree(m), 0))
                Next

                For m = 1 To NumOTU - 1
                    For l = 0 To m - 1
                        If Index3(m) > Index3(l) Then
                            mMat(Index3(l), Index3(m)) = mMat(m, l)
                        Else
                            mMat(Index3(m), Index3(l)) = mMat(m, l)
                        End If
                    Next
                Next

                ' This reads the upper triangle (l < m), which holds the reindexed values. The
                ' order m = 1 onward, l = 0 to m - 1, matches the header labels "m,l".
                FirstIndex = 0
                For m = 1 To NumOTU - 1
                    For l = 0 To m - 1
                        dDropped2DArray(TreeID, FirstIndex) = mMat(l, m)
                        FirstIndex = FirstIndex + 1
                    Next
                Next

            End If
            ' Value runs from 0 to lAllTreesLen - 1, within Maximum.
            ProgressBar1.Value = TreeID
        Next
        ProgressBar1.Value = 0

        treeRoot = Nothing

        FirstIndex = 0
        sOut = "Tree  "


        For m = 1 To NumOTU - 1
            For l = 0 To m - 1
                sOut = sOut & FmtStr(m & "," & l, 11, False)
            Next
        Next
        sOut = sOut & vbCrLf

        ' The table is preallocated as spaces and filled with the Mid statement, which replaces
        ' characters without changing the length, so the string is not regrown per row. Each row
        ' is budgeted 6 + 11 per pair + 2 for vbCrLf; with 10 pairs and 3 trees that is 118 * 3 =
        ' 354 characters.
        ToStrLen = Len(sOut) + 1
        sOut = sOut & Space((6 + lNumOTUDropTree * 11 + 2) * lAllTreesLen)

        For j = 0 To lAllTreesLen - 1
            'this loop fit every tree
            aLine = FmtStr(j + 1, 6, True)
            If bDropTree(j) = False Then
                'If the tree is cut off from the original tree and this tree is replaced with NullNode
                For k = 0 To lNumOTUDropTree - 1
                    aLine = aLine & NF(dDropped2DArray(j, k), 11, 6)
                Next
            End If
            aLine = aLine & vbCrLf

            Mid(sOut, ToStrLen) = aLine
            ToStrLen = ToStrLen + Len(aLine)
        Next
        ' Rows of dropped trees are shorter than their budget, so the unused tail is cut off.
        sOut = Left(sOut, ToStrLen - 1)
        PatristicFromNHTreeMult = True
    End Function

    ''' <summary>
    ''' Same computation as PatristicFromNHTree, but for a tree that is already parsed. The node
    ''' count depends on whether the root has exactly two children.
    ''' </summary>
    Public Function PatristicFromRootNode(ByVal RootNode As MyNode, ByVal lNumOTU As Integer, ByRef DistMat As Double(,) _
                                          , ByRef sErr As String, ByVal bReIndex As Boolean, Optional ByRef sSeqNameArray As Object = Nothing _
                                          , Optional ByVal ImpossiblyLargeDis As Double = 1000) As Boolean
        'Created on 07/18/2004
        'Last modified on 08/18/2008

        'This function calculates patristic distance based on a tree with a root

        'RootNode, the root of the tree, which can be obtanined from ReadNHTree function
        'bReIndex is only for NDT. When it is true, OTU codes are changed to 0, 1, ... lNumOTU
        'When bReIndex is False, RootNode must not be jackknifed or bootstraped tree
        'lNumOTU is the number of OTUs (tip nodes) in the tree


        Dim Temp1D() As Double
        Dim lNumNode As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim Index2() As Integer
        Dim Index3() As Integer
        Dim sOTUName As String()

        lNumNode = NumNode(lNumOTU, RootNode.Children.Count = 2)

        ReDim mMat(lNumNode - 1, lNumNode - 1)
        ReDim Temp1D(lNumNode * lNumNode - 1)
        ReDim mOTUNameTree(lNumOTU - 1)

        ReDim DistMat(lNumOTU - 1, lNumOTU - 1)

        For i = 0 To lNumNode - 1
            For j = 0 To lNumNode - 1
                mMat(i, j) = ImpossiblyLargeDis
            Next
        Next

        Call InterNodeDis(RootNode)

        k = 0
        For i = 0 To lNumNode - 1
            For j = 0 To lNumNode - 1
                Temp1D(k) = mMat(i, j)
                k = k + 1
            Next
        Next

        If MinD(False, lNumNode, Temp1D, False) Then
            k = 0
            For i = 0 To lNumNode - 1
                For j = 0 To lNumNode - 1
                    mMat(i, j) = Temp1D(k)
                    k = k + 1
                Next
            Next
        End If

        If bReIndex Then
            ReDim Index2(lNumOTU - 1)
            ReDim Index3(lNumOTU - 1)
            ReDim sOTUName(lNumOTU - 1)

            For i = 0 To lNumOTU - 1
                Index2(i) = i
                sOTUName(i) = sSeqNameArray(i)
            Next

            Call QuickSort2ArrayA(sOTUName, Index2, 0, lNumOTU - 1)

            For i = 0 To lNumOTU - 1
                Index3(i) = Index2(FindOneInSortedStrArray(sOTUName, lNumOTU, mOTUNameTree(i), 0))
            Next

            For i = 1 To lNumOTU - 1
                For j = 0 To i - 1
                    If Index3(i) > Index3(j) Then
                        mMat(Index3(j), Index3(i)) = mMat(i, j)
                    Else
                        mMat(Index3(i), Index3(j)) = mMat(i, j)
                    End If
                Next
            Next

            For i = 1 To lNumOTU - 1
                For j = 0 To i - 1
                    mMat(i, j) = mMat(j, i)
                Next
            Next
        End If

        For i = 1 To lNumOTU - 1
            For j = 0 To i - 1
                DistMat(i, j) = mMat(i, j)
            Next
        Next
        PatristicFromRootNode = True
    End Function

    ''' <summary>
    ''' Depth-first walk that records each tip caption by its Index and writes every parent-child
    ''' branch length in both directions. MinD reads both triangles, so both entries are needed.
    ''' Recursion depth equals tree depth.
    ''' </summary>
    Private Sub InterNodeDis(ByVal InNode As MyNode)
        For Each aNode As MyNode In InNode.Children
            If aNode.Tip Then
                mOTUNameTree(aNode.Index) = aNode.Caption
            Else
                InterNodeDis(aNode)
            End If
            mMat(InNode.Index, aNode.Index) = aNode.BranchLen
            mMat(aNode.Index, InNode.Index) = aNode.BranchLen
        Next
    End Sub

End Module
