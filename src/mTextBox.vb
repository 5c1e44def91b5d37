' Copies a text box's lines into an array, recording how many lines there are and each line's
' length.
Option Explicit On
Option Strict Off
Module mTextBox

	Sub Text2Array(txtIn As Object, ByRef sArray() As String, ByRef lNumLine As Integer, ByRef LineLen() As Integer)
		Dim L As Integer
		sArray = txtIn.Lines
		lNumLine = UBound(sArray) + 1
		ReDim LineLen(lNumLine - 1)
		For L = 0 To lNumLine - 1
			LineLen(L) = sArray(L).Length
		Next L
	End Sub

End Module
