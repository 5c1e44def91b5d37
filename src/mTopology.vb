' Counts the possible tree topologies, branches and nodes for a number of OTUs, rooted or
' unrooted. GetNumTree merges the two tree-count functions behind a flag and rounds the quotient
' to Long.
Option Strict Off
Option Explicit On
Module mTopology
	' Book: Molecular Evolution & Phylogenetics
    
	' Computing number of different rooted trees
	Function NumRootedTree(NumOTU As Long)
		Dim dDbl As Double
		Dim dNume As Double
		If (NumOTU < 3) Then
			NumRootedTree = 1
		Else
			dNume = Factorial(2 * NumOTU - 3)
			' For 4 OTUs this divides Factorial(5) by 4 times Factorial(2).
			dDbl = 2 ^ (NumOTU - 2) * Factorial(NumOTU - 2)
			NumRootedTree = dNume / dDbl
		End If
	End Function

	' Computing number of different unRooted trees
	Function NumUnRootedTree(NumOTU As Long)
		Dim dDbl As Double
		Dim dNume As Double
		If (NumOTU < 4) Then
			NumUnRootedTree = 1
		Else
			dNume = Factorial(2 * NumOTU - 5)
			dDbl = 2 ^ (NumOTU - 3) * Factorial(NumOTU - 3)
			NumUnRootedTree = dNume / dDbl
		End If
	End Function

	Function GetNumTree(NumOTU As Long, bRooted As Boolean) As Long
		Dim dDbl As Double
		Dim dNume As Double

		' Three OTUs return fixed counts; all other values go through the formula below.
		Select Case NumOTU
			Case 3
				If (bRooted) Then
					GetNumTree = 3
				Else
					GetNumTree = 1
				End If
			Case Else
				If (bRooted) Then
					dNume = Factorial(2 * NumOTU - 3)
					dDbl = 2 ^ (NumOTU - 2) * Factorial(NumOTU - 2)
				Else
					dNume = Factorial(2 * NumOTU - 5)
					dDbl = 2 ^ (NumOTU - 3) * Factorial(NumOTU - 3)
				End If
				GetNumTree = CLng(dNume / dDbl)
		End Select
	End Function
	' Get number of branches
	Public Function NumBRANCH(NumOTU As Long, Rooted As Boolean) As Long
		If Rooted Then
			' Four OTUs give 6 branches when rooted and 5 when unrooted.
			NumBRANCH = 2 * NumOTU - 2
		Else
			NumBRANCH = 2 * NumOTU - 3
		End If
	End Function

	' Get number of nodes
	Public Function NumNode(NumOTU As Long, Rooted As Boolean) As Long
		If Rooted Then
			' Counts tips and internal nodes together: four OTUs give 7 rooted and 6 unrooted.
			NumNode = 2 * NumOTU - 1
		Else
			NumNode = 2 * NumOTU - 2
		End If
	End Function

End Module
