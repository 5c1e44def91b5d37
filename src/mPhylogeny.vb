''' <summary>
''' Rewrites phylogenetic tree text: it swaps taxon names for short numbered labels, collapses
''' weakly supported clades into multifurcations, and reduces pasted Newick or NEXUS text to one
''' bare Newick string. TreeNoFrill is the entry point for raw text. For NEXUS input it hands off to
''' PaupTree2NHTree, which maps translate-table tokens back to taxon names. Results come back
''' through ByRef arguments. TreeNoFrill reports malformed text through sErr and a False result.
''' </summary>
Module mPhylogeny
    ''' <summary>
    ''' Writes SpPrefix plus an index into the tree and into sOTUname, so the caller's array
    ''' elements change. With b0Based False, index 2 becomes "XZ3" in the array but "XZ3:" in the
    ''' tree, because the colon is added to the tree text only. Each Replace makes at most lNumTree
    ''' substitutions.
    ''' </summary>
    Public Sub OTUNameInTreeBothToShort(lNumTree As Integer, ByRef sInTree As String, sOTUname() As String, lNumOTU As Integer, b0Based As Boolean, Optional SpPrefix As String = "XZ")
        Dim i As Integer
        Dim lOri(lNumOTU - 1) As Integer, lLen(lNumOTU - 1) As Integer
        Dim sOTUNameDummy() As String
        ' The sort reorders this copy, so sOTUname keeps each name at its original index.
        sOTUNameDummy = sOTUname.Clone
        For i = 0 To lNumOTU - 1
            lOri(i) = i
            lLen(i) = Len(sOTUname(i))
        Next i
        ' Sorts lengths, copied names and original indices together, so lOri gives the order of
        ' replacement by length; that order decides which of two nested names matches first.
        QuickSort3ArrayD(lLen, sOTUNameDummy, lOri, 0, lNumOTU - 1)
        If b0Based = True Then
            For i = 0 To lNumOTU - 1
                sInTree = Replace(sInTree, sOTUname(lOri(i)), SpPrefix & lOri(i), 1, lNumTree)
                sOTUname(lOri(i)) = SpPrefix & lOri(i)
            Next i
        Else
            For i = 0 To lNumOTU - 1
                sInTree = Replace(sInTree, sOTUname(lOri(i)), SpPrefix & (lOri(i) + 1) & ":", 1, lNumTree)
                sOTUname(lOri(i)) = SpPrefix & (lOri(i) + 1)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Collapses a clade whose support reads ")0.d" when d is below Cutoff times ten. With Cutoff
    ''' 0.7, ")0.5:0.02" is removed, while ")0.8" and supports not starting with "0" stay. It always
    ''' returns True and never sets sErr.
    ''' </summary>
    Public Function ConsensusToMultifurcatePhyML(sInTree As String, Cutoff As Double, ByRef sOutTree As String, ByRef sErr As String) As Boolean
        Dim i As Integer, j As Integer, k As Integer, lOpenPar As Integer, bA() As Byte
        Dim lInTreeLen As Integer

        lInTreeLen = sInTree.Length - 1
        Cutoff = Cutoff * 10
        bA = System.Text.Encoding.ASCII.GetBytes(sInTree)

        For i = 0 To lInTreeLen
            If bA(i) = Asc(")") Then
                If bA(i + 1) = 48 Then '48="0"
                    ' Only the first digit after the decimal point is read, so 0.59 and 0.5
                    ' compare alike.
                    If bA(i + 3) - 48 < Cutoff Then
                        lOpenPar = 1
                        ' Walks left, counting ")" up and "(" down; the "(" that brings the count
                        ' to zero opens the clade closed at i.
                        For j = i - 1 To 0 Step -1
                            Select Case bA(j)
                                Case 40 ' "("
                                    lOpenPar = lOpenPar - 1
                                    If lOpenPar = 0 Then
                                        bA(j) = 32 'change "(" to " "
                                        bA(i) = 32 'change ")" to " "
                                        ' Blanks the collapsed node's support and branch length up
                                        ' to the next "," or ")", so its children join the parent
                                        ' node.
                                        For k = i + 1 To lInTreeLen
                                            Select Case bA(k)
                                                Case 44, 41 ' "," or ")"
                                                    Exit For
                                                Case Else
                                                    bA(k) = 32 'change XXX)0,: to XXX,: after X null branch length
                                            End Select
                                        Next k
                                        Exit For
                                    End If
                                Case 41 ' ")"
                                    lOpenPar = lOpenPar + 1
                                Case Else
                            End Select
                        Next j
                    End If
                End If
            End If
        Next i
        sOutTree = System.Text.Encoding.ASCII.GetString(bA)
        ' Blanked bytes are spaces, so this deletes them, along with any spaces already in the
        ' tree.
        sOutTree = Replace(sOutTree, " ", "")
        Return True
    End Function

    ''' <summary>
    ''' bytTreeType becomes 2 for bracketed support values and 0 otherwise. bNoBranch turns True
    ''' when there is no colon or when brackets are already in use. The NEXUS path leaves both as
    ''' they came in. Returns False only when the ";" or the "(" is missing.
    ''' </summary>
    Public Function TreeNoFrill(ByRef bytTreeType As Byte, sTreeDecorated As String, ByRef sTreeNoFrill As String, ByRef bNoBranch As Boolean, ByRef sErr As String) As Boolean
        Dim j As Integer, i As Integer, k As Integer, sLeftSix As String
        sLeftSix = Left(sTreeDecorated, 6)
        If UCase(sLeftSix) = "#NEXUS" Then
            PaupTree2NHTree(sTreeDecorated)
            sTreeNoFrill = sTreeDecorated
        Else
            j = InStr(sTreeDecorated, ";")
            If j = 0 Then
                sErr = "A valid tree should end with a "";"". Make sure that you have a valid tree in the clipboard (e.g., paste it in a word-processing document)."
                Return False
            Else
                ' Only the first tree survives. Text with no "(" before the ";" holds no tree.
                sTreeDecorated = Left(sTreeDecorated, j)
                j = InStr(sTreeDecorated, "(")
                If j = 0 Then
                    sErr = "A valid tree should start with a ""("". Make sure that you have a valid tree in the clipboard (e.g., paste it in a word-processing document)."
                    Return False
                End If
                sTreeDecorated = Mid(sTreeDecorated, j)
                sTreeDecorated = Replace(sTreeDecorated, vbTab, "")
                sTreeDecorated = Replace(sTreeDecorated, " ", "")
                sTreeDecorated = Replace(sTreeDecorated, vbCr, "")
                sTreeDecorated = Replace(sTreeDecorated, vbLf, "")
                j = InStr(sTreeDecorated, "(")
                i = InStr(sTreeDecorated, ":", CompareMethod.Binary)
                If i = 0 Then
                    bNoBranch = True
                End If
                ' A "[" after the first "(" and after any first colon means supports are already
                ' bracketed, so the tree is kept as it is.
                k = InStr(j, sTreeDecorated, "[")
                If k > j And k > i Then
                    bytTreeType = 2
                    bNoBranch = True
                Else
                    j = InStr(sTreeDecorated, ")") + 1
                    i = InStr(j, sTreeDecorated, ":")
                    If i - j > 0 Then 'Change ):[support]:branch to ):[branch] for NJ trees
                        Dim sSupport As String, bProportion As Boolean
                        sSupport = Mid$(sTreeDecorated, j, i - j)
                        ' The first label alone picks the numeric or text path and the 0–1 or
                        ' 0–100 scale.
                        If IsNumeric(sSupport) Then
                            bProportion = (Val(sSupport) < 1) '0-1 branch support else 0-100
                            Do
                                If i - j > 0 Then
                                    sSupport = Mid$(sTreeDecorated, j, i - j)
                                    If bProportion Then
                                        ' ")0.85:0.012" becomes "):[85]0.012"; every copy of the
                                        ' same ")label:" string is rewritten at once.
                                        sTreeDecorated = Replace(sTreeDecorated, ")" & sSupport & ":", "):[" & CInt(Val(sSupport) * 100) & "]")
                                    Else
                                        sTreeDecorated = Replace(sTreeDecorated, ")" & sSupport & ":", "):[" & sSupport & "]")
                                    End If
                                    j = InStr(i + 5, sTreeDecorated, ")") + 1
                                Else
                                    j = InStr(i, sTreeDecorated, ")") + 1
                                End If
                                i = InStr(j, sTreeDecorated, ":")
                            Loop While i >= j And j > 1
                            bNoBranch = False
                            bytTreeType = 2 'support value
                        Else
                            ' Non-numeric labels are kept as bracketed text, and the type is 0.
                            Do
                                If i - j > 0 Then
                                    sSupport = Mid$(sTreeDecorated, j, i - j)
                                    sTreeDecorated = Replace(sTreeDecorated, ")" & sSupport & ":", "):[" & sSupport & "]")
                                End If
                                j = InStr(i + 5, sTreeDecorated, ")") + 1
                                i = InStr(j, sTreeDecorated, ":")
                            Loop While i >= j And j > 1
                            bNoBranch = False
                            bytTreeType = 0
                        End If
                    Else
                        bytTreeType = 0
                    End If
                End If
                sTreeNoFrill = sTreeDecorated
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Takes the first "TREE ... = ...;" statement, blanks bracketed comments and replaces
    ''' translate tokens with taxon names, all in place. Without a TRANSLATE block, the tree keeps
    ''' its tokens.
    ''' </summary>
    Private Sub PaupTree2NHTree(ByRef sPAUPTree As String)
        Dim i As Integer, j As Integer, k As Integer, sTransl As String, sTransLine As String
        Dim Trans() As String, STAX As Integer, STaxon() As String, sSTaxon() As String, sLineEnd As String, sPAUPTreeU As String
        Dim lIdx As Integer
        sTransl = ""
        sLineEnd = GetLineEnd(sPAUPTree)
        sPAUPTree = Replace(sPAUPTree, vbTab, " ")
        sPAUPTreeU = UCase(sPAUPTree)
        i = InStr(sPAUPTreeU, "TRANSLATE")
        If i > 0 Then
            i = InStr(i, sPAUPTreeU, sLineEnd) + Len(sLineEnd)
            j = InStr(i, sPAUPTreeU, ";")
        End If
        k = InStr(sPAUPTreeU, "TREE ")
        k = InStr(k, sPAUPTreeU, "=") + 1
        sPAUPTreeU = ""
        If i > 0 Then
            sTransl = Mid(sPAUPTree, i, j - i)
        End If
        sPAUPTree = Mid(sPAUPTree, k)
        k = InStr(sPAUPTree, ";")
        sPAUPTree = Left(sPAUPTree, k)
        i = InStr(sPAUPTree, "[")
        Do While i > 0 'Get rid of the statements in [] which are considered comments in PAUP
            j = InStr(i, sPAUPTree, "]")
            ' Spaces of equal length keep positions valid for the next search.
            Mid(sPAUPTree, i, j - i + 1) = Space(j - i + 1)
            i = InStr(j, sPAUPTree, "[")
        Loop
        sPAUPTree = MidTrim(sPAUPTree, " ")
        sTransl = Replace(sTransl, ",", "")
        Trans = Split(sTransl, sLineEnd)
        lIdx = UBound(Trans)
        ' The last line with a positive leading number gives the count, plus one when the first
        ' line is numbered 0. Lines "1 A" to "5 E" give 5.
        Do While lIdx >= 0
            If Val(Trans(lIdx)) > 0 Then
                STAX = Val(Trans(lIdx)) + IIf(Val(Trans(0)) = 0, 1, 0)
                Exit Do
            End If
            lIdx = lIdx - 1
        Loop
        ReDim STaxon(STAX - 1)
        ReDim sSTaxon(STAX - 1)

        ' Line lIdx fills entry lIdx, so the table lines must be in numeric order with no gaps.
        For lIdx = STAX - 1 To 0 Step -1
            sTransLine = Trim(Trans(lIdx))
            If sTransLine <> "" Then
                i = InStr(sTransLine, " ")
                sSTaxon(lIdx) = Left(sTransLine, i - 1)
                STaxon(lIdx) = Trim(Mid(sTransLine, i + 1))
            End If
        Next lIdx

        ' Only the first hit is replaced. Going from the last entry down renames 11 before 1,
        ' whose "1:" would otherwise match inside "11:".
        If InStr(sPAUPTree, ":") > 0 Then
            For lIdx = STAX - 1 To 0 Step -1
                sPAUPTree = Replace(sPAUPTree, sSTaxon(lIdx) & ":", STaxon(lIdx) & ":", 1, 1)
            Next lIdx
        Else
            For lIdx = STAX - 1 To 0 Step -1
                sPAUPTree = Replace(sPAUPTree, sSTaxon(lIdx), STaxon(lIdx), 1, 1)
            Next lIdx
        End If
    End Sub

End Module
