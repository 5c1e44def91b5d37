' Parses parenthesised tree strings (Newick style, with colon branch lengths and optional
' bracketed values) into MyNode trees, reshapes those trees, and writes them back as text. Each
' public Read function calls a Make function, which checks parenthesis balance, counts leaves from
' commas, resets the shared parse state and strips the outer parentheses. The Make function then
' hands the bytes to a recursive parser, which adds internal nodes and leaves under whatever node
' Root.FindNodeIndex returns for the current index. The parse state lives in module fields, so
' only one parse can run at a time and each parse replaces Root. The Out routines recurse over
' Children to rebuild text, while the reroot and unroot routines rewire Children and Parent links
' first.
Imports System.Text
Module NHTreeRead
    ''' <summary>
    ''' Length given to internal edges that have no ':' value, and in the plain parser to
    ''' comma-ended leaves when the tree has lengths elsewhere.
    ''' </summary>
    Const mDefaultBranchLen As Double = 0.0001 '默认的枝长
    ''' <summary>
    ''' Tree built by the latest Make call; each Make call replaces it, and the Read, ReRoot and
    ''' UnRoot functions hand it back or reshape it.
    ''' </summary>
    Private Root As MyNode
    ''' <summary>
    ''' Node that the next add attaches to. It is looked up again before every add because AddNode,
    ''' AddLeaf and AddMRCNode leave it as Nothing.
    ''' </summary>
    Private SelectedNode As MyNode
    ''' <summary>
    ''' Leaf names in parse order, sized by the Make functions to the leaf count (commas plus one);
    ''' NumOTU is the next free slot.
    ''' </summary>
    Private OTUName() As String
    ''' <summary>
    ''' Number of leaves added so far; AddLeaf uses it as the new leaf's Index, so leaves are
    ''' numbered 0, 1, 2 and the caller raises it after each add.
    ''' </summary>
    Private NumOTU As Integer
    ''' <summary>
    ''' Last index given to an internal node. The Make functions start it at the leaf count, which
    ''' is also the root's Index, so internal nodes are numbered from leaf count plus one upward.
    ''' </summary>
    Private InNodeCount As Integer
    ''' <summary>
    ''' Builds the tree through MakeTree and returns it in RootNode; on False, sError holds the
    ''' parenthesis message and RootNode is left as passed.
    ''' </summary>
    Public Function ReadNHTree(ByVal sNHTree As String, ByRef RootNode As MyNode, ByRef bReRoot As Boolean, ByRef sError As String, Optional ByRef sRootOTUName As String = " ") As Boolean
        If MakeTree(sNHTree, sError) Then
            If bReRoot Then
                Dim mTempNode As New MyNode
                Dim mSubTreeNode As New MyNode
                ' With bReRoot set, the node Root.FindNodeParent gives for sRootOTUName becomes
                ' the new top: ReRoot reverses the Parent links on its path to the old top and
                ' carries each edge length across.
                mSubTreeNode = Root.FindNodeParent(sRootOTUName)
                ReRoot(mSubTreeNode)  '树根重定位到新分支(newly selected "tip")
                Root = mSubTreeNode
                ' Rotates the child list, moving the first child to the end, until the child
                ' captioned sRootOTUName is first, so output starts with it; [A, B, X] becomes [B,
                ' X, A], then [X, A, B]. The loop needs such a child to exist.
                While Root.Children.Item(0).Caption <> sRootOTUName
                    mTempNode = Root.Children.Item(0) 'sub branch
                    Root.Children.RemoveAt(0)
                    Root.Children.Add(mTempNode)
                End While
                mTempNode = Nothing
                mSubTreeNode = Nothing
            End If
            RootNode = Root
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same flow as ReadNHTree but parsed by MakeMRCTree, which reads ':[value]length' on internal
    ''' edges; sMRCTree is passed on ByRef, so the caller's string comes back with spaces removed
    ''' and its outer parentheses and ';' cut off.
    ''' </summary>
    Public Function ReadMRCTree(ByRef sMRCTree As String, ByRef RootNode As MyNode, ByRef bReRoot As Boolean, ByRef sError As String, Optional ByRef sRootOTUName As String = " ") As Boolean
        If MakeMRCTree(sMRCTree, sError) Then
            If bReRoot Then
                Dim mTempNode As New MyNode
                Dim mSubTreeNode As New MyNode
                mSubTreeNode = Root.FindNodeParent(sRootOTUName)
                ReRoot(mSubTreeNode)
                Root = mSubTreeNode
                While Root.Children.Item(0).Caption <> sRootOTUName
                    mTempNode = Root.Children.Item(0) 'sub branch
                    Root.Children.RemoveAt(0)
                    Root.Children.Add(mTempNode)
                End While
                mTempNode = Nothing
                mSubTreeNode = Nothing
            End If
            RootNode = Root
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Parses with MakeDatedTree and returns the tree as built, without rerooting; the caller's
    ''' string is trimmed in place as in ReadMRCTree.
    ''' </summary>
    Public Function ReadDatedTree(ByRef sDatedTree As String, ByRef RootNode As MyNode, ByRef sError As String, Optional ByRef sRootOTUName As String = " ") As Boolean
        If MakeDatedTree(sDatedTree, sError) Then
            RootNode = Root
            Return True
        Else
            Return False
        End If
    End Function
    '重定位到任一节点(node)的树(ReRootedNHTree);
    '定向标记为根，其它分支向外延伸，最后根节点(root)的分枝最多
    Public Function ReRootNHTree(ByVal sNHTree As String, ByRef sRootOTUName As String, ByRef ReRootedNHTree As String, ByRef SumBranchLen As Double, ByRef sError As String) As Boolean
        Dim mTempNode As New MyNode
        Dim mSubTreeNode As New MyNode
        If MakeTree(sNHTree, sError) Then
            mSubTreeNode = Root.FindNodeParent(sRootOTUName)
            ReRoot(mSubTreeNode) '树根重定位到新分支(newly selected "tip")
            Root = mSubTreeNode
            While Root.Children.Item(0).Caption <> sRootOTUName
                mTempNode = Root.Children.Item(0) 'sub branch
                Root.Children.RemoveAt(0)
                Root.Children.Add(mTempNode)
            End While
            OutTreeBranchlen(Root, ReRootedNHTree, SumBranchLen)
            mTempNode = Nothing
            mSubTreeNode = Nothing
            ReRootedNHTree += ";"
            Return True
        Else
            Return False  'Error Tree format
        End If
    End Function
    ''' <summary>
    ''' Makes NewRoot the top of the tree MyRoot heads. Afterwards the two ByRef arguments are
    ''' swapped: MyRoot refers to the new top and NewRoot to the old top node, which now hangs below
    ''' it.
    ''' </summary>
    Public Sub ReRootMyTree(ByRef MyRoot As MyNode, ByRef NewRoot As MyNode)
        ReRootNode(NewRoot)
        Dim mTempNode As MyNode
        mTempNode = MyRoot
        MyRoot = NewRoot
        NewRoot = mTempNode
        ' ReRootNode leaves the new top's Parent pointing at its former parent, so it is cleared
        ' here.
        MyRoot.Parent = Nothing
        mTempNode = Nothing
    End Sub
    '重定位到任一节点(node)的基因树;
    '定向标记为根，其它分支向外延伸，最后root分枝最多
    Private Sub ReRootNode(ByRef NewRoot As MyNode)
        If NewRoot.Parent Is Nothing Then Exit Sub
        ReRootNode(NewRoot.Parent) '进入到外层循环
        NewRoot.Parent.BranchLen = NewRoot.BranchLen
        NewRoot.Parent.BootstrapVal = NewRoot.BootstrapVal
        Dim i As Integer
        ' Finds NewRoot in its parent's list by reference, removes it, then adopts the parent as a
        ' child, turning the edge around.
        For i = 0 To NewRoot.Parent.Children.Count - 1
            If NewRoot.Parent.Children.Item(i) Is NewRoot Then
                NewRoot.Parent.Children.RemoveAt(i)
                Exit For
            End If
        Next i
        NewRoot.Children.Add(NewRoot.Parent)
        NewRoot.Parent.Parent = NewRoot
    End Sub
    ''' <summary>
    ''' Counts every comma and ')' byte, including any inside names or brackets. A binary rooted
    ''' tree of n leaves has n − 1 of each, an even total, while one with three children at the top
    ''' has one ')' fewer: '((A,B),C);' gives 4, rooted, and '(A,B,C);' gives 3, unrooted.
    ''' </summary>
    Public Function IsRooted(ByVal sNHTree As String) As Boolean
        Dim AscTree() As Byte
        Dim i As Integer
        Dim BranchNum As Integer
        AscTree = Encoding.Default.GetBytes(sNHTree)
        For i = 0 To UBound(AscTree)
            If AscTree(i) = 44 Then '","
                BranchNum += 1
            ElseIf AscTree(i) = 41 Then ')
                BranchNum += 1
            End If
        Next
        If (BranchNum Mod 2 = 0) Then
            Return True 'Rooted tree
        Else
            Return False 'UnRooted tree
        End If
    End Function

    ''' <summary>
    ''' Parses one child list (bytes 0 to EndAt) and attaches the children to the node whose Index
    ''' is RootIndex. A '(' group is copied without its closing parenthesis into IntDNDTreeByte,
    ''' becomes a new internal node via AddNode and is parsed by a recursive call with that node's
    ''' index; plain names become leaves. MakeTree sets bHasBranchLen when any ':' appears.
    ''' </summary>
    Private Sub ReadTreeByte(ByVal RootIndex As Integer, ByVal DNDTreeByte() As Byte, ByVal EndAt As Integer, ByVal bHasBranchLen As Boolean)
        Dim k As Integer, BranchLen As Double
        Dim NodeCount As Integer
        Dim sTemp As String = ""
        Dim VNumTemp() As Byte
        Dim i As Integer, j As Integer
        Dim VTemp() As Byte '枝长
        Dim StartAt As Integer
        Dim l As Integer
        ' Holds the inner bytes of the current group for the recursive call; a group is always
        ' shorter than the span, so EndAt + 1 bytes are enough.
        Dim IntDNDTreeByte(EndAt) As Byte
        For StartAt = 0 To EndAt  'position
            If DNDTreeByte(StartAt) = 40 Then '"("
                NodeCount = 0
                l = 1 '括号的对数，为了检查括号是否匹配
                ' l is the nesting depth; the group ends at the ')' that brings it back to zero,
                ' and bytes copied before then keep their nested parentheses.
                For i = StartAt + 1 To EndAt
                    If DNDTreeByte(i) = 40 Then '"("
                        l = l + 1
                    End If
                    If DNDTreeByte(i) = 41 Then ')
                        l = l - 1
                        If l = 0 Then
                            If i >= EndAt Then
                                Exit For
                            End If
                            ' A byte after the closing ')' that is not ')', ',' or ':' starts an
                            ' internal-node label. k counts it and the bytes up to the next ')' or
                            ' ':', and the text goes to sTemp, which AddNode stores as Caption.
                            ' Setting i to j − 1 makes StartAt land on that stop byte.
                            Select Case DNDTreeByte(i + 1)
                                Case 41, 44, 58 'tips caption
                                Case Else
                                    k = 1
                                    For j = i + 2 To EndAt
                                        Select Case DNDTreeByte(j)
                                            Case 41, 58 ') ":"
                                                Exit For
                                            Case Else
                                                k = k + 1
                                        End Select
                                    Next j
                                    ReDim VNumTemp(k - 1)
                                    System.Buffer.BlockCopy(DNDTreeByte, i + 1, VNumTemp, 0, k)
                                    sTemp = Encoding.Default.GetString(VNumTemp)
                                    k = 0
                                    i = j - 1
                            End Select
                            Exit For
                        End If
                    End If
                    IntDNDTreeByte(NodeCount) = DNDTreeByte(i)
                    NodeCount = NodeCount + 1
                Next i
                ' NodeCount is now the last index filled in IntDNDTreeByte and serves as EndAt for
                ' the recursion.
                NodeCount = NodeCount - 1
                StartAt = i + 1
                '不管有没有BranchLen，child.caption都不可能是Numeric；枝长两个位置可互换
                If StartAt < EndAt AndAlso (Not DNDTreeByte(StartAt) = 41 Or Not DNDTreeByte(i + 1) = 58 Or Not DNDTreeByte(i + 1) = 44) Then
                    ' Moves StartAt to the next ')', ',' or ':' so any text left after the group
                    ' is passed over before the length is read.
                    For i = StartAt To EndAt '查找一个分枝结束的位置
                        Select Case DNDTreeByte(i)
                            Case 41, 44, 58 ' ")", ","  ":"
                                Exit For
                        End Select
                    Next i
                    StartAt = i
                End If
                '开始看看有没有枝长
                If bHasBranchLen Then
                    ' A ':' introduces the length, read with Val from the bytes up to the next ','
                    ' or the end, so '):0.25,' gives 0.25. StartAt is left on the comma so Next
                    ' StartAt steps past it to the next sibling.
                    If DNDTreeByte(StartAt) = 58 Then  ':"
                        k = 0
                        For i = StartAt + 1 To EndAt
                            If DNDTreeByte(i) = 44 Then '","
                                Exit For
                            End If
                            k = k + 1
                        Next
                        ReDim VTemp(k - 1)
                        System.Buffer.BlockCopy(DNDTreeByte, StartAt + 1, VTemp, 0, k)
                        BranchLen = Val(Encoding.Default.GetString(VTemp)) '枝长
                        StartAt = i
                    Else '没有标值，设置默认值
                        BranchLen = mDefaultBranchLen
                    End If
                Else
                    '没有stTreeHasBranchLen---枝长=mDefaultBranchLen
                    BranchLen = mDefaultBranchLen
                End If
                '以前的枝的枝长
                SelectedNode = Root.FindNodeIndex(RootIndex)
                ' AddNode raises InNodeCount to the new node's index, and the recursive call
                ' passes that value so the group's children attach to the node just made.
                AddNode(SelectedNode, BranchLen, sTemp)
                ReadTreeByte(InNodeCount, IntDNDTreeByte, NodeCount, bHasBranchLen)
            Else
                ' Reads leaf names: k counts bytes since the last separator, and each name is the
                ' k bytes ending just before the ':' or ',' that closes it.
                k = 0
                For i = StartAt To EndAt
                    Select Case DNDTreeByte(i)
                        ' A name followed by ':' becomes a leaf with the Val of the text up to the
                        ' next comma; in 'A:1,B:2', A gets 1 and the scan stops on the comma so
                        ' the outer loop resumes at B.
                        Case 58 ': caption
                            Dim VCaption() As Byte
                            ReDim VCaption(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i - k, VCaption, 0, k)
                            OTUName(NumOTU) = Encoding.Default.GetString(VCaption) '枝的名字，(*bootstrap value)?
                            k = 0
                            For j = i + 1 To EndAt
                                If DNDTreeByte(j) = 44 Then '","
                                    Exit For
                                End If
                                k = k + 1
                            Next
                            ReDim VTemp(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i + 1, VTemp, 0, k)
                            SelectedNode = Root.FindNodeIndex(RootIndex)
                            AddLeaf(SelectedNode, OTUName(NumOTU), Val(Encoding.Default.GetString(VTemp))) '枝长
                            NumOTU += 1
                            k = 0
                            ' Unless the byte before the stop is itself a comma, StartAt takes the
                            ' comma's position (or EndAt + 1 at the end) and the scan stops; Next
                            ' StartAt then moves past it.
                            If DNDTreeByte(j - 1) = 44 Then
                                i = j
                            Else
                                StartAt = j
                                Exit For
                            End If
                        ' A name ended by ',' with no length gets the default length when the tree
                        ' has lengths elsewhere and AddLeaf's 0 otherwise; scanning then goes on
                        ' to the next name.
                        Case 44 ',
                            Dim VCaption() As Byte
                            ReDim VCaption(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i - k, VCaption, 0, k)
                            OTUName(NumOTU) = Encoding.Default.GetString(VCaption)
                            SelectedNode = Root.FindNodeIndex(RootIndex)
                            If bHasBranchLen Then
                                AddLeaf(SelectedNode, OTUName(NumOTU), mDefaultBranchLen)
                            Else
                                AddLeaf(SelectedNode, OTUName(NumOTU))
                            End If
                            NumOTU += 1
                            k = 0
                        ' A nested group starts here; StartAt is set one byte back so Next StartAt
                        ' lands exactly on the '(' and the group branch handles it.
                        Case 40 '"("  begining of built in segment!
                            StartAt = i - 1
                            Exit For
                        Case Else
                            k = k + 1
                    End Select
                Next i
                ' Running off the end means the last name had no ':' or ',' after it; it is added
                ' with length 0, and StartAt = EndAt + 1 ends the outer loop.
                If i = EndAt + 1 Then
                    Dim VCaption() As Byte
                    ReDim VCaption(k - 1)
                    System.Buffer.BlockCopy(DNDTreeByte, i - k, VCaption, 0, k)
                    OTUName(NumOTU) = Encoding.Default.GetString(VCaption)
                    SelectedNode = Root.FindNodeIndex(RootIndex)
                    AddLeaf(SelectedNode, OTUName(NumOTU))
                    NumOTU += 1
                    StartAt = i
                End If
            End If
        Next StartAt '下一个分枝
    End Sub
    ''' <summary>
    ''' Parses one child list like ReadTreeByte, but internal edges carry ':[value]length', the
    ''' layout OutTreeDated writes, and internal nodes get no caption. New internal nodes come from
    ''' AddMRCNode, which attaches to SelectedNode.
    ''' </summary>
    Private Sub ReadTreeMRCByte(ByVal RootIndex As Integer, ByVal DNDTreeByte() As Byte, ByVal EndAt As Integer)
        Dim k As Integer, i As Integer
        Dim NodeCount As Integer
        Dim VTemp() As Byte
        Dim VNumTemp() As Byte
        Dim StartAt As Integer
        Dim l As Integer
        Dim j As Integer
        Dim Bootstrap As Double
        Dim BranchLen As Double
        Dim sTemp As String
        Dim IntDNDTreeByte(EndAt) As Byte
        For StartAt = 0 To EndAt  'NewPosition
            If DNDTreeByte(StartAt) = 40 Then '"("
                NodeCount = 0
                l = 1 '括号的对数，为了检查括号是否匹配
                ' The closing ')' stops the copy before it is stored, so IntDNDTreeByte holds only
                ' the inner bytes and NodeCount − 1 is their last index.
                For i = StartAt + 1 To EndAt
                    If DNDTreeByte(i) = 40 Then '"("
                        l = l + 1
                    End If
                    If DNDTreeByte(i) = 41 Then ')
                        l = l - 1
                    End If
                    If l = 0 Then
                        Exit For
                    Else
                        IntDNDTreeByte(NodeCount) = DNDTreeByte(i)
                    End If
                    NodeCount = NodeCount + 1
                Next i
                NodeCount = NodeCount - 1
                StartAt = i + 1
                ' After ':' one more byte is skipped (the '[' of ':[value]length') and the text up
                ' to the next ',' is split at ']'. ':[95]0.12,' gives Bootstrap 95 and BranchLen
                ' 0.12; with no ']' InStr gives 0, so Bootstrap is 0 and the whole text is the
                ' length.
                If DNDTreeByte(StartAt) = 58 Then  ': 有支edge index
                    k = 0
                    For i = StartAt + 2 To EndAt
                        If DNDTreeByte(i) = 44 Then '","
                            Exit For
                        End If
                        k = k + 1
                    Next
                    ReDim VNumTemp(k - 1)
                    System.Buffer.BlockCopy(DNDTreeByte, StartAt + 2, VNumTemp, 0, k)
                    sTemp = Encoding.Default.GetString(VNumTemp)
                    k = InStr(sTemp, "]")
                    Bootstrap = Val(Left(sTemp, k))
                    BranchLen = Val(Mid(sTemp, k + 1))
                    StartAt = i
                Else '没有标值，设置默认值
                    BranchLen = mDefaultBranchLen
                    Bootstrap = 0
                End If
                '以前的枝的枝长
                SelectedNode = Root.FindNodeIndex(RootIndex)
                ' AddMRCNode reads SelectedNode, set just above, and clears it; InNodeCount then
                ' holds the new node's index for the recursion.
                AddMRCNode(BranchLen, Bootstrap)
                ReadTreeMRCByte(InNodeCount, IntDNDTreeByte, NodeCount)
            Else
                k = 0
                For i = StartAt To EndAt
                    Select Case DNDTreeByte(i)
                        Case 58 ': caption
                            ReDim VTemp(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i - k, VTemp, 0, k)
                            OTUName(NumOTU) = Encoding.Default.GetString(VTemp) '枝的名字，(*bootstrap value)?
                            k = 0
                            For j = i + 1 To EndAt
                                If DNDTreeByte(j) = 44 Then '","
                                    Exit For
                                End If
                                k = k + 1
                            Next
                            ReDim VNumTemp(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i + 1, VNumTemp, 0, k)
                            SelectedNode = Root.FindNodeIndex(RootIndex)
                            AddLeaf(SelectedNode, OTUName(NumOTU), Val(Encoding.Default.GetString(VNumTemp))) '叶子node的caption，
                            NumOTU += 1
                            k = 0
                            If DNDTreeByte(j - 1) = 44 Then
                                i = j
                            Else
                                StartAt = j
                                Exit For
                            End If
                        Case 44 ',
                            ReDim VTemp(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i - k, VTemp, 0, k)
                            OTUName(NumOTU) = Encoding.Default.GetString(VTemp)
                            SelectedNode = Root.FindNodeIndex(RootIndex)
                            ' Comma-ended names without a length get 0 here, not the default
                            ' length.
                            AddLeaf(SelectedNode, OTUName(NumOTU))
                            NumOTU += 1
                            k = 0
                        Case 40 '"("  begining of built in segment!
                            StartAt = i - 1
                            Exit For
                        Case Else
                            k = k + 1
                    End Select
                Next i
                If i = EndAt + 1 Then
                    ReDim VTemp(k - 1)
                    System.Buffer.BlockCopy(DNDTreeByte, i - k, VTemp, 0, k)
                    OTUName(NumOTU) = Encoding.Default.GetString(VTemp)
                    SelectedNode = Root.FindNodeIndex(RootIndex)
                    AddLeaf(SelectedNode, OTUName(NumOTU))
                    NumOTU += 1
                    StartAt = i
                End If
            End If
        Next StartAt '下一个分枝
    End Sub
    ''' <summary>
    ''' Same parsing as ReadTreeMRCByte, step for step, except that internal nodes are made by
    ''' AddDatedNode, so they get no Parent link; leaves still get one through AddLeaf.
    ''' </summary>
    Private Sub ReadTreeDatedByte(ByVal RootIndex As Integer, ByVal DNDTreeByte() As Byte, ByVal EndAt As Integer)
        Dim k As Integer
        Dim i As Integer
        Dim NodeCount As Integer
        Dim VTemp() As Byte
        Dim VNumTemp() As Byte
        Dim StartAt As Integer
        Dim l As Integer
        Dim j As Integer
        Dim Bootstrap As Double
        Dim BranchLen As Double
        Dim sTemp As String
        Dim IntDNDTreeByte(EndAt) As Byte
        For StartAt = 0 To EndAt  'NewPosition
            If DNDTreeByte(StartAt) = 40 Then '"("
                NodeCount = 0
                l = 1 '括号的对数，为了检查括号是否匹配
                For i = StartAt + 1 To EndAt
                    If DNDTreeByte(i) = 40 Then '"("
                        l = l + 1
                    End If
                    If DNDTreeByte(i) = 41 Then ')
                        l = l - 1
                    End If
                    If l = 0 Then
                        Exit For
                    Else
                        IntDNDTreeByte(NodeCount) = DNDTreeByte(i)
                    End If
                    NodeCount = NodeCount + 1
                Next i
                NodeCount = NodeCount - 1
                StartAt = i + 1
                If DNDTreeByte(StartAt) = 58 Then  ': 有支edge index
                    k = 0
                    For i = StartAt + 2 To EndAt
                        If DNDTreeByte(i) = 44 Then '","
                            Exit For
                        End If
                        k = k + 1
                    Next
                    ReDim VNumTemp(k - 1)
                    System.Buffer.BlockCopy(DNDTreeByte, StartAt + 2, VNumTemp, 0, k)
                    sTemp = Encoding.Default.GetString(VNumTemp)
                    k = InStr(sTemp, "]")
                    Bootstrap = Val(Left(sTemp, k))
                    BranchLen = Val(Mid(sTemp, k + 1))
                    StartAt = i
                Else '没有标值，设置默认值
                    BranchLen = mDefaultBranchLen
                    Bootstrap = 0
                End If
                '以前的枝的枝长
                SelectedNode = Root.FindNodeIndex(RootIndex)
                ' AddDatedNode leaves SelectedNode set, but it is looked up again before every add
                ' anyway.
                AddDatedNode(BranchLen, Bootstrap)
                ReadTreeDatedByte(InNodeCount, IntDNDTreeByte, NodeCount)
            Else
                k = 0
                For i = StartAt To EndAt
                    Select Case DNDTreeByte(i)
                        Case 58 ': caption
                            ReDim VTemp(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i - k, VTemp, 0, k)
                            OTUName(NumOTU) = Encoding.Default.GetString(VTemp) '枝的名字，(*bootstrap value)?
                            k = 0
                            For j = i + 1 To EndAt
                                If DNDTreeByte(j) = 44 Then '","
                                    Exit For
                                End If
                                k = k + 1
                            Next
                            ReDim VNumTemp(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i + 1, VNumTemp, 0, k)
                            SelectedNode = Root.FindNodeIndex(RootIndex)
                            AddLeaf(SelectedNode, OTUName(NumOTU), Val(Encoding.Default.GetString(VNumTemp))) '叶子node的caption，
                            NumOTU += 1
                            k = 0
                            If DNDTreeByte(j - 1) = 44 Then
                                i = j
                            Else
                                StartAt = j
                                Exit For
                            End If
                        Case 44 ',
                            ReDim VTemp(k - 1)
                            System.Buffer.BlockCopy(DNDTreeByte, i - k, VTemp, 0, k)
                            OTUName(NumOTU) = Encoding.Default.GetString(VTemp)
                            SelectedNode = Root.FindNodeIndex(RootIndex)
                            AddLeaf(SelectedNode, OTUName(NumOTU))
                            NumOTU += 1
                            k = 0
                        Case 40 '"("  begining of built in segment!
                            StartAt = i - 1
                            Exit For
                        Case Else
                            k = k + 1
                    End Select
                Next i
                If i = EndAt + 1 Then
                    ReDim VTemp(k - 1)
                    System.Buffer.BlockCopy(DNDTreeByte, i - k, VTemp, 0, k)
                    OTUName(NumOTU) = Encoding.Default.GetString(VTemp)
                    SelectedNode = Root.FindNodeIndex(RootIndex)
                    AddLeaf(SelectedNode, OTUName(NumOTU))
                    NumOTU += 1
                    StartAt = i
                End If
            End If
        Next StartAt '下一个分枝
    End Sub
    ''' <summary>
    ''' Checks that the '(' and ')' counts match, then resets the shared state: Root is a new node
    ''' whose Index is the leaf count (commas + 1), and InNodeCount, NumOTU and OTUName start over.
    ''' On a mismatch sError gets a message plus the tree and False is returned with Root unchanged.
    ''' </summary>
    Private Function MakeTree(ByVal sNHTree As String, ByRef sError As String) As Boolean
        Dim i As Integer, L As Integer
        Dim NumLeftP As Integer, NumRightP As Integer
        Dim BranchNum As Integer
        Dim AscTree() As Byte
        ' Counting uses the raw string, so parentheses or commas inside bracketed comments are
        ' counted too.
        L = Len(sNHTree)
        AscTree = Encoding.Default.GetBytes(sNHTree)
        BranchNum = 1
        For i = 0 To L - 1
            If AscTree(i) = 40 Then '"("
                NumLeftP = NumLeftP + 1
            ElseIf AscTree(i) = 41 Then ')
                NumRightP = NumRightP + 1
            ElseIf AscTree(i) = 44 Then 'tips ","
                BranchNum = BranchNum + 1
            End If
        Next
        If NumLeftP <> NumRightP Then
            sError = "Error in input tree: Left and right parentheses do not match." & Environment.NewLine & sNHTree
            Return False
        End If
        Root = New MyNode
        Root.Index = BranchNum
        InNodeCount = BranchNum
        NumOTU = 0
        ' InStr is 1-based. Any '[' means bracketed comments, which are blanked before all spaces
        ' are removed; otherwise only spaces are removed.
        i = InStr(sNHTree, "[")
        If i > 0 Then
            sNHTree = RidTreeCommentAndSpace(sNHTree, i)
        Else
            sNHTree = Replace(sNHTree, " ", "")
        End If
        ' With the last ')' at 1-based position i, any text between it and ';' is the root's label
        ' and becomes Root.Caption, so '...)0.5;' gives '0.5'. NodeDist of 1 means ')' is followed
        ' directly by ';'.
        i = InStrRev(sNHTree, ")") '获取内的根到叶的距离
        Dim NodeDist As Integer = InStrRev(sNHTree, ";") - i
        Dim strNodeDist As String
        If NodeDist > 1 Then
            strNodeDist = Mid(sNHTree, i + 1, NodeDist - 1)
            Root.Caption = strNodeDist
        End If
        ' Keeps characters 2 to i − 1, dropping the outer '(' and ')'. For '((A:1,B:2):3,C:4);' i
        ' is 17, giving the 15 bytes '(A:1,B:2):3,C:4', whose last 0-based index is i − 3 = 14.
        sNHTree = Mid(sNHTree, 2, i - 2)
        ReDim OTUName(BranchNum - 1) 'reset
        '根据(*是否有枝长信息重载readtree。然后去掉值
        ReadTreeByte(Root.Index, Encoding.Default.GetBytes(sNHTree), i - 3, (InStr(sNHTree, ":") > 0))
        Return True
    End Function
    ''' <summary>
    ''' Same checks and reset as MakeTree, but comments are not stripped, no root label is read, and
    ''' the string is cut by position. The i = (position of the last ';') − 3 characters from the
    ''' second are kept, so '(A:1,B:2);' gives i = 7 and 'A:1,B:2'; this drops exactly the outer
    ''' parentheses when ');' ends the text. sMRCTree is changed for the caller.
    ''' </summary>
    Private Function MakeMRCTree(ByRef sMRCTree As String, ByRef sError As String) As Boolean
        Dim i As Integer, L As Integer
        Dim NumLeftP As Integer, NumRightP As Integer
        Dim BranchNum As Integer
        Dim AscTree() As Byte
        L = Len(sMRCTree)
        AscTree = Encoding.Default.GetBytes(sMRCTree)
        BranchNum = 1
        For i = 0 To L - 1
            If AscTree(i) = 40 Then '"("
                NumLeftP = NumLeftP + 1
            ElseIf AscTree(i) = 41 Then ')
                NumRightP = NumRightP + 1
            ElseIf AscTree(i) = 44 Then 'tips ","
                BranchNum = BranchNum + 1
            End If
        Next
        If NumLeftP <> NumRightP Then
            sError = "Left and right parentheses do not match."
            Return False
        End If
        Root = New MyNode
        Root.Index = BranchNum
        InNodeCount = BranchNum
        NumOTU = 0
        sMRCTree = Replace(sMRCTree, " ", "")
        i = InStrRev(sMRCTree, ";") - 3 '获取内的根到叶的距离
        sMRCTree = Mid(sMRCTree, 2, i)
        ReDim OTUName(BranchNum - 1)
        ReadTreeMRCByte(Root.Index, Encoding.Default.GetBytes(sMRCTree), i - 1)
        Return True
    End Function
    ''' <summary>
    ''' Identical to MakeMRCTree apart from handing the bytes to ReadTreeDatedByte; the caller's
    ''' string is trimmed in place the same way.
    ''' </summary>
    Private Function MakeDatedTree(ByRef sDatedTree As String, ByRef sError As String) As Boolean
        Dim i As Integer, L As Integer
        Dim NumLeftP As Integer, NumRightP As Integer
        Dim BranchNum As Integer
        Dim AscTree() As Byte
        L = Len(sDatedTree)
        AscTree = Encoding.Default.GetBytes(sDatedTree)
        BranchNum = 1
        For i = 0 To L - 1
            If AscTree(i) = 40 Then '"("
                NumLeftP = NumLeftP + 1
            ElseIf AscTree(i) = 41 Then ')
                NumRightP = NumRightP + 1
            ElseIf AscTree(i) = 44 Then 'tips ","
                BranchNum = BranchNum + 1
            End If
        Next
        If NumLeftP <> NumRightP Then
            sError = "Left and right parentheses do not match."
            Return False
        End If
        Root = New MyNode
        Root.Index = BranchNum
        InNodeCount = BranchNum
        NumOTU = 0
        sDatedTree = Replace(sDatedTree, " ", "")
        i = InStrRev(sDatedTree, ";") - 3 '获取内的根到叶的距离
        sDatedTree = Mid(sDatedTree, 2, i)
        ReDim OTUName(BranchNum - 1)
        ReadTreeDatedByte(Root.Index, Encoding.Default.GetBytes(sDatedTree), i - 1)
        Return True
    End Function

    ''' <summary>
    ''' Appends an internal node with the next InNodeCount index, the given length and caption, and
    ''' links it back to Parent. Parent is ByRef and set to Nothing at the end, so the variable
    ''' passed in (SelectedNode) is cleared, which is why callers fetch the parent again before each
    ''' add.
    ''' </summary>
    Private Sub AddNode(ByRef Parent As MyNode, Optional ByVal BranchLen As Double = 0, Optional ByVal sCaption As String = " ")
        Dim ChildNode As New MyNode
        InNodeCount += 1
        With ChildNode
            .Tip = False
            .Index = InNodeCount '序号
            .BranchLen = BranchLen
            .Caption = sCaption
        End With
        Parent.Children.Add(ChildNode)
        '自己父亲是谁
        ChildNode.Parent = Parent
        Parent = Nothing
    End Sub
    ''' <summary>
    ''' Like AddNode without a caption but with a bootstrap value; it works on SelectedNode, which
    ''' must be set beforehand and is cleared afterwards.
    ''' </summary>
    Private Sub AddMRCNode(ByVal BranchLen As Double, ByVal BootstrapVal As Double)
        Dim ChildNode As New MyNode
        InNodeCount = InNodeCount + 1
        With ChildNode
            .Tip = False
            .Index = InNodeCount
            .BranchLen = BranchLen
            .BootstrapVal = BootstrapVal
        End With
        SelectedNode.Children.Add(ChildNode)
        ChildNode.Parent = SelectedNode
        SelectedNode = Nothing
    End Sub
    ''' <summary>
    ''' Same as AddMRCNode except that the child's Parent is not set and SelectedNode is kept.
    ''' </summary>
    Private Sub AddDatedNode(ByVal BranchLen As Double, ByVal BootstrapVal As Double)
        Dim ChildNode As New MyNode
        InNodeCount = InNodeCount + 1
        With ChildNode
            .Tip = False
            .Index = InNodeCount
            .BranchLen = BranchLen
            .BootstrapVal = BootstrapVal
        End With
        SelectedNode.Children.Add(ChildNode)
    End Sub
    ''' <summary>
    ''' Adds a tip named ChildName whose Index is the current NumOTU, so callers raise NumOTU
    ''' afterwards. The parent link is set, and the caller's Parent variable is cleared because it
    ''' is passed ByRef.
    ''' </summary>
    Private Sub AddLeaf(ByRef Parent As MyNode, ByRef ChildName As String, Optional ByVal BranchLen As Double = 0)
        Dim CurrentLeaf As New MyNode
        With CurrentLeaf
            .Tip = True
            .Caption = ChildName
            .BranchLen = BranchLen
            .Index = NumOTU
        End With
        Parent.Children.Add(CurrentLeaf)
        CurrentLeaf.Parent = Parent  '根据数据情况，会有枝长///
        Parent = Nothing
    End Sub
    '输出当前node没有枝长的子树NHTree(NoBranchLenTree)
    Public Sub OutTreeNoBranchLen(ByRef node As MyNode, ByRef TreeOut As String)
        TreeOut += "("
        Dim SubNode As MyNode
        Dim i As Integer = 0
        For Each SubNode In node.Children
            i = i + 1
            If SubNode.Children.Count = 0 Then
                TreeOut += SubNode.Caption '枝的名字
                ' i counts the children written so far, so a comma goes between siblings but not
                ' after the last one.
                If i < node.Children.Count Then
                    TreeOut += ","  '内分枝
                End If
            Else
                OutTreeNoBranchLen(SubNode, TreeOut)
                If i < node.Children.Count Then
                    TreeOut += ","
                End If
            End If
        Next
        TreeOut += ")"
    End Sub
    '输出当前node的子树NHTree
    Public Sub OutTreeBranchlen(ByRef node As MyNode, ByRef TreeOut As String, ByRef SumBranchLen As Double)
        TreeOut += "("
        Dim SubNode As MyNode
        Dim i As Integer = 0
        For Each SubNode In node.Children
            i = i + 1
            If SubNode.Children.Count = 0 Then
                SumBranchLen += Math.Abs(SubNode.BranchLen)
                TreeOut += SubNode.Caption & ":"
                ' FormatNumber gives five decimals without digit grouping, and a decimal comma
                ' becomes '.', so 0.1 is written '0.10000' whether the culture uses '.' or ','.
                TreeOut += Replace(FormatNumber(SubNode.BranchLen, 5, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
                If i < node.Children.Count Then
                    TreeOut += ","  '内分枝
                End If
            Else
                OutTreeBranchlen(SubNode, TreeOut, SumBranchLen)
                TreeOut += ":"
                TreeOut += Replace(FormatNumber(SubNode.BranchLen, 5, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
                SumBranchLen += Math.Abs(SubNode.BranchLen)
                If i < node.Children.Count Then
                    TreeOut += ","
                End If
            End If
        Next SubNode
        TreeOut += ")"
    End Sub
    ''' <summary>
    ''' The root is expected to hold exactly three children. This writes, one per line, the three
    ''' trees that join two of them under a new node: (C,(A,B)), ((A,C),B) and ((B,C),A). Root ends
    ''' with no children, and SumBranchLen totals all three trees. A tree that can't be read gives
    ''' no trees.
    ''' </summary>
    Public Sub RootTree(ByRef sNHTree As String, ByRef sOTUname() As String, ByVal NumOTU As Integer, ByRef sOut3Tree As String)
        '三棵含所有deep-earlier branch的二叉树，最后面是最近的
        Dim mNHSubTree As String = ""
        Dim mOutThreeTree(2) As MyNode   '3 new branch nodes
        Dim mSubTreeNode As New MyNode
        Dim sError As String = ""
        Dim SumBranchLen As Double
        Dim i As Integer
        ReDim OTUName(NumOTU - 1)
        For i = 0 To NumOTU - 1
            OTUName(i) = sOTUname(i)
        Next
        sOut3Tree = ""
        ' If parsing fails, sOut3Tree stays empty and Root keeps its previous tree.
        If Not MakeTree(sNHTree, sError) Then Exit Sub
        ' Children(2) requires the parsed root to have at least three children.
        For i = 2 To 0 Step -1
            mOutThreeTree(i) = Root.Children(i) 'sub branch
        Next i
        ' Position 1 goes before position 0 because removing 0 first would shift the rest down.
        ' Root is left holding only the third subtree, so the first tree written is (C,(A,B)) for
        ' subtrees A, B, C.
        Root.Children.RemoveAt(1)
        Root.Children.RemoveAt(0)
        ' mSubTreeNode is the joining node for all three trees; only Children lists change, and
        ' the subtrees' Parent links stay as they were.
        mSubTreeNode.Children.Add(mOutThreeTree(0))
        mSubTreeNode.Children.Add(mOutThreeTree(1))
        Root.Children.Add(mSubTreeNode)
        ' The joining node's length is written from a fresh MyNode's BranchLen, since nothing here
        ' sets it.
        OutTreeBranchlen(Root, mNHSubTree, SumBranchLen)
        sOut3Tree = mNHSubTree + ";" + Environment.NewLine
        ' Each tree is taken apart before the next is built; the higher position goes first so the
        ' lower index stays valid, leaving Root and mSubTreeNode empty.
        mSubTreeNode.Children.RemoveAt(1)
        mSubTreeNode.Children.RemoveAt(0)
        Root.Children.RemoveAt(1)
        Root.Children.RemoveAt(0)
        mSubTreeNode.Children.Add(mOutThreeTree(0))
        mSubTreeNode.Children.Add(mOutThreeTree(2))
        Root.Children.Add(mSubTreeNode)
        Root.Children.Add(mOutThreeTree(1))
        mNHSubTree = ""
        OutTreeBranchlen(Root, mNHSubTree, SumBranchLen)
        sOut3Tree += mNHSubTree + ";" + Environment.NewLine
        mSubTreeNode.Children.RemoveAt(1)
        mSubTreeNode.Children.RemoveAt(0)
        Root.Children.RemoveAt(1)
        Root.Children.RemoveAt(0)
        mSubTreeNode.Children.Add(mOutThreeTree(1))
        mSubTreeNode.Children.Add(mOutThreeTree(2))
        Root.Children.Add(mSubTreeNode)
        Root.Children.Add(mOutThreeTree(0))
        mNHSubTree = ""
        OutTreeBranchlen(Root, mNHSubTree, SumBranchLen)
        sOut3Tree += mNHSubTree + ";" + Environment.NewLine
        mSubTreeNode.Children.RemoveAt(1)
        mSubTreeNode.Children.RemoveAt(0)
        Root.Children.RemoveAt(1)
        Root.Children.RemoveAt(0)
        mSubTreeNode = Nothing
        For i = 0 To 2
            mOutThreeTree(i) = Nothing
        Next i
    End Sub
    '输出当前node的子树NHTree
    Public Sub OutTreeDated(ByRef node As MyNode, ByRef TreeOut As String, ByRef SumBranchLen As Double, Optional ByVal bPrintSD As Boolean = False)
        TreeOut += "("
        Dim SubNode As MyNode
        Dim i As Integer = 0
        For Each SubNode In node.Children
            i = i + 1
            If SubNode.Children.Count = 0 Then
                SumBranchLen += Math.Abs(SubNode.BranchLen)
                TreeOut += SubNode.Caption & ":"
                TreeOut += Replace(FormatNumber(SubNode.BranchLen, 5, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
                If i < node.Children.Count Then
                    TreeOut += ","  '内分枝
                End If
            Else
                OutTreeDated(SubNode, TreeOut, SumBranchLen, bPrintSD)
                If bPrintSD Then
                    TreeOut += ":[" & Replace(SubNode.Caption, ",", "") & "]"
                Else
                    TreeOut += ":[" & Replace(FormatNumber(SubNode.Dist2Tip, 3, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".") & "]"
                End If
                TreeOut += Replace(FormatNumber(SubNode.BranchLen, 5, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
                SumBranchLen += Math.Abs(SubNode.BranchLen)
                If i < node.Children.Count Then
                    TreeOut += ","
                End If
            End If
        Next SubNode
        TreeOut += ")"
    End Sub
    ''' <summary>
    ''' Writes the tree through OutTreeDatedMult1, which sets each internal node's Caption from its
    ''' T values, then sets the root's Caption the same way and adds ';'. The root's own caption
    ''' does not appear in TreeOut.
    ''' </summary>
    Public Sub OutTreeDatedMult(ByRef RootNode As MyNode, ByRef TreeOut As String, ByRef SumBranchLen As Double)
        Dim i As Integer
        Dim tMean As Double '平均时间
        Dim size As Integer '数据个数
        Dim ss, s1, s2 As Double
        s2 = 0 : s1 = 0
        OutTreeDatedMult1(RootNode, TreeOut, SumBranchLen)
        size = RootNode.T.Count
        ' T is read at positions 1 to Count. s1 and s2 hold the sum and the sum of squares for the
        ' sample deviation sqrt((n·s2 − s1²)/(n(n − 1))); T = 2 and 4 give n = 2, s1 = 6, s2 = 20,
        ' mean 3 and deviation sqrt(4/2) ≈ 1.414.
        For i = 1 To size
            s2 += RootNode.T(i) * RootNode.T(i)
            s1 += RootNode.T(i)
        Next
        tMean = s1 / RootNode.T.Count '平均时间
        ' One value gives the mean alone, since n − 1 would be zero in the deviation; with no
        ' values the mean is NaN.
        If size = 1 Then
            RootNode.Caption = Replace(FormatNumber(tMean, 3, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
        Else
            '标准差
            ss = Math.Sqrt((size * s2 - s1 ^ 2) / (size * (size - 1)))
            ' Mean and deviation are joined by Chr(177), and every ',' in the result becomes '.'
            ' as in the lengths.
            RootNode.Caption = Replace(FormatNumber(tMean, 3, TriState.UseDefault, TriState.UseDefault, TriState.False) & Chr(177) & FormatNumber(ss, 3, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
        End If
        TreeOut += ";"
    End Sub
    ''' <summary>
    ''' Writes like OutTreeDated, but each internal child's bracketed value comes from its T values
    ''' after its subtree is written. Two or more values give mean and sample deviation to three
    ''' decimals; otherwise T(1) is used as it stands with a deviation of 0. The same text is stored
    ''' in that child's Caption.
    ''' </summary>
    Private Sub OutTreeDatedMult1(ByRef node As MyNode, ByRef TreeOut As String, ByRef SumBranchLen As Double)
        TreeOut += "("
        Dim SubNode As MyNode
        Dim i As Integer = 0
        Dim j As Integer
        Dim tMean As Double '平均时间
        Dim size As Integer '数据个数
        Dim ss, s1, s2 As Double
        For Each SubNode In node.Children
            i = i + 1
            If SubNode.Children.Count = 0 Then
                SumBranchLen += Math.Abs(SubNode.BranchLen)
                TreeOut += SubNode.Caption & ":"
                TreeOut += Replace(FormatNumber(SubNode.BranchLen, 5, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
                If i < node.Children.Count Then
                    TreeOut += ","  '内分枝
                End If
            Else
                OutTreeDatedMult1(SubNode, TreeOut, SumBranchLen)
                ' s1 and s2 belong to this call and would otherwise carry over from the previous
                ' sibling.
                s1 = 0.0 : s2 = 0.0
                size = SubNode.T.Count
                If size > 1 Then
                    For j = 1 To size
                        s2 += SubNode.T(j) * SubNode.T(j)
                        s1 += SubNode.T(j)
                    Next
                    tMean = s1 / SubNode.T.Count '平均时间
                    ss = Math.Sqrt((size * s2 - s1 ^ 2) / (size * (size - 1)))
                    SubNode.Caption = Replace(FormatNumber(tMean, 3, TriState.UseDefault, TriState.UseDefault, TriState.False) & Chr(177) & FormatNumber(ss, 3, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
                    TreeOut += ":[" & Replace(FormatNumber(tMean, 3, TriState.UseDefault, TriState.UseDefault, TriState.False) & Chr(177) & FormatNumber(ss, 3, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".") & "]"
                Else
                    ' A single value is written without FormatNumber, so its decimals and
                    ' separator follow the default string conversion.
                    SubNode.Caption = SubNode.T(1) & Chr(177) & "0"
                    TreeOut += ":[" & SubNode.T(1) & Chr(177) & "0]"
                End If
                TreeOut += Replace(FormatNumber(SubNode.BranchLen, 5, TriState.UseDefault, TriState.UseDefault, TriState.False), ",", ".")
                SumBranchLen += Math.Abs(SubNode.BranchLen)
                If i < node.Children.Count Then
                    TreeOut += ","
                End If
            End If
        Next SubNode
        TreeOut += ")"
    End Sub

    ''' <summary>
    ''' Parses sNHTree into Root and lets Root.GetNumPair fill NumPair.
    ''' </summary>
    Public Sub GetNumPair(ByVal sNHTree As String, ByRef sOTUname() As String, ByRef NumPair As Integer)
        '获取OCT相对的OTU，重新构建OCT
        Dim i As Integer
        Dim NumOTU As Integer
        Dim sError As String = ""
        NumOTU = UBound(sOTUname) + 1
        ReDim OTUName(NumOTU - 1)
        For i = 0 To NumOTU - 1
            OTUName(i) = sOTUname(i)
        Next
        MakeTree(sNHTree, sError)
        Root.GetNumPair(NumPair)
    End Sub

    '重定位到任一节点(node)的基因树;
    '定向标记为根，其它分支向外延伸，最后跟节点(root)的分枝最多
    Public Sub ReRoot(ByRef RootParent As MyNode)
        ' This works like ReRootNode, but only the branch length moves with each flipped edge.
        ' Parent is cleared at every level, so the new root ends with none. j is the child's
        ' position, counted from 0 as RemoveAt takes it.
        Dim j As Integer
        If RootParent.Parent Is Nothing Then Exit Sub
        ReRoot(RootParent.Parent) '进入到外层循环
        Dim Temp As MyNode
        Dim dTemp As Double
        ' For path R, A, N, R gets A's old length, then A gets N's, so every length stays with its
        ' edge after the turn.
        dTemp = RootParent.BranchLen
        RootParent.Parent.BranchLen = dTemp
        For Each Temp In RootParent.Parent.Children  '找到已经移除的分枝的节点
            If Temp Is RootParent Then
                ' The loop exits right after RemoveAt, so the enumeration never continues over the
                ' changed list.
                RootParent.Parent.Children.RemoveAt(j)
                Exit For
            End If
            j = j + 1
        Next Temp
        RootParent.Parent.Parent = RootParent
        RootParent.Children.Add(RootParent.Parent)
        RootParent.Parent = Nothing
    End Sub
    ''' <summary>
    ''' Counts from bytes alone: leaves are commas + 1, and each ')' closes one internal node, so
    ''' lNumNode = leaves + ')' count. Rooted means leaves exceed internal nodes by exactly one:
    ''' '((A,B),C);' gives 3, 2 and 5, rooted; '(A,B,C);' gives 3 and 1, unrooted. With unbalanced
    ''' parentheses the counts are still set, bRooted is not, and False is returned.
    ''' </summary>
    Public Function GetTreeInfo(ByVal sTree As String, ByRef lNumNode As Integer, ByRef lNumOTU As Integer, ByRef bRooted As Boolean) As Boolean
        Dim i As Integer
        Dim NumLeftP, NumRightP As Integer
        Dim nbyTree() As Byte
        nbyTree = Encoding.Default.GetBytes(sTree)
        lNumOTU = 1
        For i = 0 To UBound(nbyTree)
            If nbyTree(i) = 40 Then  '"("
                NumLeftP += 1
            ElseIf nbyTree(i) = 41 Then ')
                NumRightP += 1
            ElseIf nbyTree(i) = 44 Then  ', 只计算leaf
                lNumOTU += 1
            End If
        Next
        lNumNode = lNumOTU + NumRightP
        If NumLeftP = NumRightP Then
            bRooted = ((lNumOTU - NumRightP) = 1)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Uses the same comma-plus-')' count as IsRooted. For n leaves a binary rooted tree gives 2n −
    ''' 2 and one with three children at the top gives 2n − 3, so (count + 2) \ 2 and (count + 3) \
    ''' 2 both give n; 4 and 3 each give 3. bOutIsRooted is only ever set True, so callers should
    ''' clear it first.
    ''' </summary>
    Public Function GetNumOTUFromTreeStr(ByRef sTree As String, ByRef bOutIsRooted As Boolean) As Integer
        Dim NumOTU As Integer
        Dim i As Integer
        Dim iComma As Integer
        Dim nbyTree() As Byte
        nbyTree = Encoding.Default.GetBytes(sTree)
        For i = 0 To UBound(nbyTree)
            If nbyTree(i) = 44 Then '","
                iComma += 1
            ElseIf nbyTree(i) = 41 Then ')
                iComma += 1
            End If
        Next
        If (iComma Mod 2 = 0) Then
            bOutIsRooted = True
            NumOTU = ((iComma + 2) \ 2)
        Else
            NumOTU = ((iComma + 3) \ 2)
        End If
        Return NumOTU
    End Function
    ''' <summary>
    ''' Collects leaf names without building a tree: a name starts after '(' or ',' and ends at the
    ''' next ':', ',' or ')', and it is copied into nbyNames followed by one space. Text after ')'
    ''' is skipped because no start is set there, so '((A:1,B:2):3,C:4);' yields 'A B C', a count of
    ''' 4, NumOTU 3, rooted. The OTUName parameter hides the module field, which is not touched.
    ''' </summary>
    Public Sub GetOTUFromTreeStr(ByRef sTree As String, ByRef OTUName() As String, ByRef NumOTU As Integer, ByRef bOutIsRooted As Boolean)
        Dim iComma As Integer
        Dim iNameLen As Integer
        Dim iNameStart As Integer
        Dim sCaption As String
        Dim i As Integer
        Dim k As Integer
        Dim nbyTree() As Byte
        Dim nbyNames() As Byte
        nbyTree = Encoding.Default.GetBytes(sTree)
        ' nbyNames starts as spaces as long as the tree, so skipping one byte after each name
        ' leaves a space as the separator for Split.
        nbyNames = Encoding.Default.GetBytes(Space(Len(sTree)))
        For i = 0 To UBound(nbyTree)
            Select Case nbyTree(i)
                Case 40 '"("
                    iNameStart = i + 1
                Case 58 ': caption
                    ' iNameStart of 0 means no name is open; a real start is never 0 because it is
                    ' always one past a '(' or ','.
                    If iNameStart > 0 Then
                        iNameLen = i - iNameStart
                        System.Buffer.BlockCopy(nbyTree, iNameStart, nbyNames, k, iNameLen)
                        k = k + iNameLen + 1
                        iNameStart = 0
                    End If
                Case 44 ',
                    iComma = iComma + 1
                    If iNameStart > 0 Then
                        iNameLen = i - iNameStart
                        System.Buffer.BlockCopy(nbyTree, iNameStart, nbyNames, k, iNameLen)
                        k = k + iNameLen + 1
                        iNameStart = 0
                    End If
                    iNameStart = i + 1
                Case 41 ')
                    iComma = iComma + 1
                    If iNameStart > 0 Then
                        iNameLen = i - iNameStart
                        System.Buffer.BlockCopy(nbyTree, iNameStart, nbyNames, k, iNameLen)
                        k = k + iNameLen + 1
                        iNameStart = 0
                    End If
            End Select
        Next i
        If (iComma Mod 2 = 0) Then
            bOutIsRooted = True
            NumOTU = ((iComma + 2) \ 2)
        Else
            NumOTU = ((iComma + 3) \ 2)
        End If
        ' Drops the space after the last name: k − 1 bytes were used, so k − 2 is the last index
        ' kept.
        ReDim Preserve nbyNames(k - 2)
        sCaption = Encoding.Default.GetString(nbyNames)
        OTUName = Split(sCaption, " ", -1, CompareMethod.Binary)
    End Sub
    ''' <summary>
    ''' Wraps a tree in a NEXUS trees block. Leaf names from GetOTUFromTreeStr form a translate list
    ''' numbered from 0, and the tree string is passed by reference to OTUNameInTreeBothToShort. Its
    ''' text up to the first ';' then becomes tree No_001.
    ''' </summary>
    Public Function DND2Nexus(ByRef sDndTree As String) As String
        Dim bIsRooted As Boolean
        Dim NumOTU As Integer
        Dim strOTUName(-1) As String
        Dim i As Integer
        Dim sNexus As String
        GetOTUFromTreeStr(sDndTree, strOTUName, NumOTU, bIsRooted)
        sNexus = "#NEXUS" & Environment.NewLine & "begin trees;" & Environment.NewLine & "  translate" & Environment.NewLine
        For i = 0 To NumOTU - 2
            sNexus = sNexus & i & " " & strOTUName(i) & "," & Environment.NewLine
        Next i
        ' The For loop leaves i at NumOTU − 1, so this writes the last entry with ';' instead of
        ' ','; for A, B, C the lines read '0 A,', '1 B,', '2 C;'.
        sNexus = sNexus & i & " " & strOTUName(i) & ";" & Environment.NewLine '纯数字编码
        OTUNameInTreeBothToShort(1, sDndTree, strOTUName, NumOTU, True, "")
        sNexus = sNexus + "tree No_001 = " + Left(sDndTree, InStr(sDndTree, ";")) & Environment.NewLine + "end;"
        DND2Nexus = sNexus + Environment.NewLine
    End Function
    ''' <summary>
    ''' Adds to SumLen, without resetting it, the length of every edge below objNode; objNode's own
    ''' length is left out. Tip decides whether to recurse, and each internal child's subtree is
    ''' totalled into a local starting at 0, then added with the child's length: a child of length 2
    ''' over leaves of 1 and 1 adds 4.
    ''' </summary>
    Public Sub GetSumBranchLen(ByRef objNode As MyNode, ByRef SumLen As Double)
        Dim node As MyNode
        Dim SumBranchLen As Double
        For Each node In objNode.Children
            SumBranchLen = 0.0
            If node.Tip Then '末端节点
                SumLen += node.BranchLen
            Else
                GetSumBranchLen(node, SumBranchLen)
                SumLen += node.BranchLen + SumBranchLen
            End If
        Next node

    End Sub


    ''' <summary>
    ''' Divides every edge length below objNode by SumLen, leaving objNode's own length as is. With
    ''' SumLen from GetSumBranchLen the lengths below sum to 1, so 2, 1 and 1 over 4 become 0.5,
    ''' 0.25 and 0.25; a SumLen of 0 gives infinite or NaN lengths.
    ''' </summary>
    Public Sub ScaleBranchLen(ByRef objNode As MyNode, ByVal SumLen As Double)
        Dim node As MyNode
        For Each node In objNode.Children
            If node.Tip Then '末端节点
                node.BranchLen = node.BranchLen / SumLen
            Else
                ScaleBranchLen(node, SumLen)
                node.BranchLen = node.BranchLen / SumLen
            End If
        Next node

    End Sub

    '去掉枝长的注释
    Public Function RidTreeCommentAndSpace(ByRef InTree As String, ByVal FirstOccurrenceAt As Integer) As String
        Dim StartAt As Integer
        Dim EndAt As Integer
        Dim i As Integer
        StartAt = FirstOccurrenceAt
        Do
            EndAt = InStr(StartAt, InTree, "]", CompareMethod.Binary)
            i = EndAt - StartAt + 1
            Mid(InTree, StartAt, i) = Space(i)
            ' The search restarts at StartAt, now a space, so it finds the next '['; 0 means none
            ' are left.
            StartAt = InStr(StartAt, InTree, "[", CompareMethod.Binary)
        Loop Until StartAt = 0
        RidTreeCommentAndSpace = Replace(InTree, " ", "")
    End Function
    '有枝长信息，计算节点到末尾基因的最短距离
    Public Sub RootedTreeDist2Tip(ByRef oNode As MyNode)
        Dim Node As MyNode
        If oNode.Children.Count > 0 Then
            For Each Node In oNode.Children
                If Node.Children.Count > 0 Then
                    RootedTreeDist2Tip(Node)
                End If
            Next Node
            oNode.Dist2Tip = oNode.Children.Item(0).Dist2Tip + oNode.Children.Item(0).BranchLen
        End If
    End Sub
    '根据时间打断有根基因树，计算到任一node的距离Dist2Tip只适合有根基因树
    '对于一些特殊分布，Cutoff值会影响ingroup,outgroups的分支
    '如O此特点分离基因是不能用这种方法，或者要考虑不同分类水平打断
    Public Sub RootedTreeCollapse(ByRef NewRoot As MyNode, ByVal RootDist2Tip As Double, ByRef oNode As MyNode, ByVal Cutoff As Double)
        Dim Node As MyNode
        If oNode.Dist2Tip > Cutoff Then
            For Each Node In oNode.Children
                If Node.Dist2Tip < Cutoff Then
                    Node.BranchLen = RootDist2Tip - Node.Dist2Tip  '到新根的距离-到通路的内部距离
                    NewRoot.Children.Add(Node) '添加new tree children
                Else
                    RootedTreeCollapse(NewRoot, RootDist2Tip, Node, Cutoff)
                End If
            Next Node
        End If
    End Sub
    ''' <summary>
    ''' Parses without rerooting, then merges the root's two children: if the first is a tip it
    ''' moves under the second, otherwise the second moves under the first, and that child becomes
    ''' Root; '((A,B),C);' gives '(A,B,C);'. The new Root's own length is never written, so
    ''' '((A:1,B:1):2,C:3);' comes out with lengths 1, 1 and 3.
    ''' </summary>
    Public Function UnRoot(ByVal sRootedNHTree As String, ByVal bNoBranch As Boolean) As String
        Dim sError As String = ""
        Dim mOutTree As String
        Dim mAncestorNode As MyNode
        Dim mSumBranchLen As Double
        ' Root is passed as RootNode and 0 as bReRoot, so ReadNHTree stores the parsed tree in
        ' Root without rerooting; the root needs at least two children.
        If ReadNHTree(sRootedNHTree, Root, 0, sError) Then
            mOutTree = ""
            If Root.Children.Item(0).Tip Then '固定模式，留最合理的基因
                mAncestorNode = Root.Children.Item(0)
                Root.Children.Item(1).Children.Add(mAncestorNode)
                mAncestorNode.Parent = Root.Children.Item(1)
                Root = Root.Children.Item(1)
            Else '不同的根到同一颗树
                mAncestorNode = Root.Children.Item(1)
                Root.Children.Item(0).Children.Add(mAncestorNode)
                mAncestorNode.Parent = Root.Children.Item(0)
                Root = Root.Children.Item(0)
            End If
            If bNoBranch Then
                OutTreeNoBranchLen(Root, mOutTree)
            Else
                OutTreeBranchlen(Root, mOutTree, mSumBranchLen)
            End If
            mOutTree += ";"
            UnRoot = mOutTree
        Else
            Return ""
        End If
    End Function

End Module
