''' <summary>
''' Represents one node of a rooted tree, linked to its parent and an ordered list of children, with
''' branch lengths and tip/internal status. Each method recurses depth-first from the node it is
''' called on. The searches return the first match found in child order. GetNumPair adds to a
''' caller-owned counter. GetOTUNameBelowNode fills each visited node's OTUName list with the tip
''' captions beneath it. ScaleBranch divides branch lengths bottom-up and rebuilds Dist2Tip from the
''' first child.
''' </summary>
Public Class MyNode
    Public Lat, Lng, BranchLen As Double
    Public Tip As Boolean
    Public Parent As MyNode
    Public Dist2Tip As Double
    Public Index As Integer
    Public BootstrapVal As Double
    Public NodeHgt As Integer
    Public Children As New List(Of MyNode)
    Public Caption As String
    Public T As New List(Of Double)
    Public OTUName As New List(Of String)
    Public L = New Object
    Public bNodeDone As Boolean
    Public iInd As Integer

    Public Function FindNode(ByVal sCaption As String) As MyNode
        Dim MyChild As MyNode
        ' Pre-order, so a node matching itself wins over any descendant with the same caption.
        If sCaption = Caption Then Return Me

        For Each MyChild In Children
            Dim MyNode As MyNode = MyChild.FindNode(sCaption)
            If MyNode IsNot Nothing Then Return MyNode
        Next
        Return Nothing
    End Function

    Public Function FindNodeIndex(ByVal lIndex As Integer) As MyNode
        Dim MyChild As MyNode
        ' Tips return Nothing before the index test, so only internal nodes can match.
        If Tip = True Then Return Nothing

        If lIndex = Index Then Return Me

        For Each MyChild In Children
            Dim MyNode As MyNode = MyChild.FindNodeIndex(lIndex)
            If MyNode IsNot Nothing Then Return MyNode
        Next
        Return Nothing
    End Function

    Public Function FindNodeParent(ByVal sCaption As String) As MyNode
        Dim MyChild As MyNode

        If Tip = True Then
            ' Only tips are compared, and what is returned is the matching tip's Parent.
            If sCaption = Caption Then Return Parent
        Else
            For Each MyChild In Children
                Dim MyNode As MyNode = MyChild.FindNodeParent(sCaption)
                If MyNode IsNot Nothing Then Return MyNode
            Next
        End If
        Return Nothing
    End Function

    Public Sub GetNumPair(ByRef NumPair As Long)
        If Tip = True Then Exit Sub

        ' Children(0) and Children(1) are read directly, so an internal node with fewer than two
        ' children throws. For example, with ((A,B),C), the root recurses into (A,B), whose two
        ' tips add 1.
        If Children(0).Tip = True Then
            If Children(1).Tip = True Then
                NumPair += 1
                If Children.Count = 3 Then Children(2).GetNumPair(NumPair)
            Else
                If Children.Count = 3 Then NumPair += 1
                Children(1).GetNumPair(NumPair)
            End If
        ElseIf Children(1).Tip = True Then
            If Children.Count = 3 Then
                If Children(2).Tip = True Then
                    NumPair += 1
                    Children(0).GetNumPair(NumPair)
                End If
            Else
                Children(0).GetNumPair(NumPair)
            End If
        Else
            Children(0).GetNumPair(NumPair)
            Children(1).GetNumPair(NumPair)
        End If
    End Sub

    Public Sub GetOTUNameBelowNode()
        Dim MyChild As MyNode
        If Tip = True Then
            ' OTUName is never cleared, so a second call on the same subtree appends every caption
            ' again.
            OTUName.Add(Caption)
            Exit Sub
        End If

        For Each MyChild In Children
            MyChild.GetOTUNameBelowNode()
            For i = 0 To MyChild.OTUName.Count - 1
                OTUName.Add(MyChild.OTUName(i))
            Next
        Next
    End Sub

    Public Sub ScaleBranch(ByVal SoftR As Double)
        Dim MyChild As MyNode

        If Tip = True Then
            Exit Sub
        Else
            For Each MyChild In Children
                MyChild.ScaleBranch(SoftR)
            Next
            ' Children are scaled first, so this reads already-scaled values; only the first child
            ' is consulted, and the other children do not affect Dist2Tip.
            Dist2Tip = Children(0).Dist2Tip + Children(0).BranchLen
        End If
        ' Tips are divided too, and so is the starting node. For example, SoftR 2 turns a length
        ' of 4 into 2.
        BranchLen /= SoftR
    End Sub
End Class
