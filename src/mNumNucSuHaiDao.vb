''' <summary>
''' Completes ConnectMatCol in place with the shortest path between every pair of nodes. Element
''' (Row, Column) is stored at Column * SqMatSize + Row, so with SqMatSize 3 the element (2, 1) is
''' at index 5. Always returns True. Index arithmetic is Integer, so SqMatSize * SqMatSize must fit
''' in an Integer.
''' </summary>
Module mNumNucSuHaiDao
    Public Function MinD(ByVal bDirected As Boolean, ByVal SqMatSize As Long, ByVal ConnectMatCol() As Double _
        , ByVal bShowProgress As Boolean, Optional ByVal ProgressBar1 As ProgressBar = Nothing) As Boolean
        'this function performs a min(d) recursion algorithm and make the distance matrix complete
        'Reference:
        'Rzhetsky A and Nei M. Theoretical Foundation of the Minimum-Evolution Method of Phylogenetic Inference
        '1993. Molecular Biology and Evulution. 10:1073-1095

        'ConnectMatCol holds the connnected distance matrix by column.
        'bDirected indicates whether the matrix is directed. For example,when one searches on the internet using google, only one-way path
        'is the shortest path. That is ConnectMatCol(0,1)=ConnectMatCol(1,0)not nessarily.
        'When bDirected is False, it means the matrix is not directed, and DistMat(i,j) are considered identical to DistMat(j,i)

        Dim NewD(SqMatSize * SqMatSize - 1) As Double
        Dim Column As Integer
        Dim Row As Integer
        Dim ColumnIner As Integer
        Dim Index As Integer
        Dim IndexKI As Integer
        Dim IndexIJ As Integer
        Dim k As Integer
        Dim Dk As Double

        Dim IterationTimes As Integer

        ' Undirected mode relaxes only the strict lower triangle. The last column has nothing
        ' below the diagonal, so it is skipped.
        If bDirected Then
            IterationTimes = SqMatSize
        Else
            IterationTimes = SqMatSize - 1
        End If

        ' ProgressBar1 must be supplied when bShowProgress is True. Its value runs from 0 to
        ' SqMatSize - 1 and is reset to 0 at the end.
        If bShowProgress Then
            With ProgressBar1
                .Minimum = 0
                .Maximum = SqMatSize
            End With


            ' Each pass k reads the matrix as it stood before the pass and writes into NewD, so
            ' relaxations within one pass do not feed each other.
            For k = 0 To SqMatSize - 1
                For Column = 0 To IterationTimes - 1
                    IndexIJ = Column * SqMatSize
                    If bDirected = False Then
                        ColumnIner = Column + 1
                    End If
                    For Row = ColumnIner To SqMatSize - 1
                        Index = IndexIJ + Row
                        IndexKI = IndexIJ + k
                        ' This routes through k: distance(Column, k) plus distance(k, Row). It
                        ' reads from both triangles, so the input must be symmetric when bDirected
                        ' is False.
                        Dk = ConnectMatCol(IndexKI) + ConnectMatCol(k * SqMatSize + Row)
                        NewD(Index) = IIf(Dk < ConnectMatCol(Index), Dk, ConnectMatCol(Index))
                        If bDirected = False Then
                            NewD(Row * SqMatSize + Column) = NewD(Index)
                        End If
                    Next
                Next

                ' In undirected mode NewD's diagonal is never written and stays 0, so this copy
                ' zeroes the diagonal whatever it held before.
                For Column = 0 To SqMatSize - 1
                    IndexIJ = Column * SqMatSize
                    For Row = 0 To SqMatSize - 1
                        Index = IndexIJ + Row
                        ConnectMatCol(Index) = NewD(Index)
                    Next
                Next
                ProgressBar1.Value = k
            Next
            ProgressBar1.Value = 0
        Else

            For k = 0 To SqMatSize - 1
                For Column = 0 To IterationTimes - 1
                    IndexIJ = Column * SqMatSize
                    If bDirected = False Then
                        ColumnIner = Column + 1
                    End If
                    For Row = ColumnIner To SqMatSize - 1
                        Index = IndexIJ + Row
                        IndexKI = IndexIJ + k
                        Dk = ConnectMatCol(IndexKI) + ConnectMatCol(k * SqMatSize + Row)
                        NewD(Index) = IIf(Dk < ConnectMatCol(Index), Dk, ConnectMatCol(Index))
                        If bDirected = False Then
                            NewD(Row * SqMatSize + Column) = NewD(Index)
                        End If
                    Next
                Next

                For Column = 0 To SqMatSize - 1
                    IndexIJ = Column * SqMatSize
                    For Row = 0 To SqMatSize - 1
                        Index = IndexIJ + Row
                        ConnectMatCol(Index) = NewD(Index)
                    Next
                Next
            Next
        End If
            MinD = True
    End Function
End Module
