' Statistical routines for comparing groups. Bartlett's test of equal variances builds a text
' report that adds a table of variance ratios against the smallest variance, then appends the text
' produced by SNKTestVar. Two one-way ANOVA routines work on ragged groups and one works on an
' equal-size matrix. Three t routines test against an expected mean or between two groups with
' unequal variances. Results go back through ByRef parameters. Probabilities come from calls to
' ChiSqd, FArea and TArea.
Option Strict Off
Option Explicit On

Partial Module mMathStat


	''' <summary>
	''' Bartlett's statistic is H = C / F. C = SumDF·ln(pooled variance) − Σ dfᵢ·ln(varᵢ), and F = 1
	''' + (Σ 1/dfᵢ − 1/SumDF) / (3(k−1)). For example, variances 4 and 1 with 10 df each give pooled
	''' 2.5, C = 20·0.9163 − 10·1.3863 = 4.463, F = 1 + 0.15/3 = 1.05, and H ≈ 4.25 on 1 df. Every
	''' variance must be positive for Math.Log, and at least two groups are needed.
	''' </summary>
	Public Sub Bartlett(ByRef varArray() As Double, ByRef DFArray() As Integer, ByVal ArraySize As Integer, ByRef sOutStr As String, ByRef sVarArrayHeadingMax7 As String, _
		Optional ByRef OptArray As Object = Nothing, Optional ByRef OptArrayHeadingMax14 As String = " ")
		
		Dim StrLine As String
		Dim BestFitDF As Integer
		Dim i As Integer
		Dim FRatio As Double
		Dim MinLoc As Integer
		Dim Min As Double
		Dim SumNiSi2 As Double
		Dim Xp As Double
		Dim C As Double
		Dim Col As Integer
		Dim Wide As Integer
		Dim WideBest As Integer
		Dim SumGroupMean As Double
		Dim SumSqrt As Double
		Dim SumDF As Integer
		Dim Prob As Double
		Dim V As Double
		Dim GroupLogMean() As Double
		Dim GroupMean As Double
		Dim H As Double
		Dim F As Double
		
		ReDim GroupLogMean(ArraySize - 1)
		
		SumNiSi2 = 0
		SumSqrt = 0
		SumGroupMean = 0
		SumDF = 0
		
		For i = 0 To ArraySize - 1
			GroupLogMean(i) = Math.Log(varArray(i))
			Xp = DFArray(i)
			SumNiSi2 = SumNiSi2 + Xp * GroupLogMean(i)
			' This is the sum of reciprocal degrees of freedom that the correction term F uses, so
			' each DFArray entry must be nonzero.
			SumSqrt = SumSqrt + 1 / Xp
			SumGroupMean = SumGroupMean + varArray(i) * Xp
			SumDF = SumDF + DFArray(i)
		Next i
		' The pooled variance is the df-weighted mean of the group variances.
		GroupMean = SumGroupMean / SumDF
		V = Math.Log(GroupMean)
		
		C = V * SumDF - SumNiSi2
		F = 1 + 1 / (3 * (ArraySize - 1)) * (SumSqrt - 1 / SumDF)
		H = C / F
		' A negative H, which can come from rounding, is clamped to 0 before the chi-square call
		' with k−1 df.
		Prob = 1 - ChiSqd(ArraySize - 1, IIf(H < 0, 0, H))
		
		sOutStr = "===================================================================" & vbCrLf
		
		sOutStr = sOutStr & "Performing Bartlett"
		sOutStr = sOutStr & "Null hypothesis: the variances are all equal." & CRCR
		sOutStr = sOutStr & "Bartlett"
		sOutStr = sOutStr & "DF = " & ArraySize - 1 & vbCrLf
		sOutStr = sOutStr & "ProbF. = " & NF(Prob, 8, 4) & CRCR
		If Prob > 0.99 Then
			sOutStr = sOutStr & "The null hypothesis of equal variance is not rejected. There is hardly" & vbCrLf
			sOutStr = sOutStr & "any difference among " & sVarArrayHeadingMax7 & "s. Individual tests were not carried out." & vbCrLf
			Exit Sub
		ElseIf Prob > 0.95 Then 
			sOutStr = sOutStr & "The null hypothesis of equal variance is not rejected. There is hardly" & vbCrLf
			sOutStr = sOutStr & "any difference among " & sVarArrayHeadingMax7 & "s. You should ignore the individual tests below." & CRCR
		ElseIf Prob > 0.05 Then 
			sOutStr = sOutStr & "The null hypothesis of equal variance is not rejected. One may" & vbCrLf
			sOutStr = sOutStr & "ignore the rest of the tests below." & CRCR
		End If
		sOutStr = sOutStr & "===================================================================" & vbCrLf
		sOutStr = sOutStr & "The tests in Part I have not adjusted for experimentwise error rate," & vbCrLf
		sOutStr = sOutStr & "and are therefore not appropriate for multiple comparisons. However," & vbCrLf
		sOutStr = sOutStr & "such tests have been done frequently in literature." & CRCR
		sOutStr = sOutStr & "The tests in Part II are based on Student-Newman-Keuls test for" & vbCrLf
		sOutStr = sOutStr & "multiple comparisons,and have been adjusted for experimentwise" & vbCrLf
		sOutStr = sOutStr & "error rate." & CRCR
		
		' MinValueDbl returns the smallest variance and sets MinLoc. That group becomes the
		' best-fit reference, and its df is the denominator df of every F ratio.
		Min = MinValueDbl(varArray, ArraySize, MinLoc)
		BestFitDF = DFArray(MinLoc)
		
		sOutStr = sOutStr & "Part I:" & vbCrLf
		sOutStr = sOutStr & "===================================================================" & vbCrLf
		
		' F ratios are only formed when the smallest variance is positive. Otherwise the table
		' lists the variances alone, because dividing by Min would fail.
		If Min > 0 Then
			If OptArray Is Nothing Then
				sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7, True) & "   Variance          F       ProbF" & vbCrLf
				Wide = 43
				WideBest = 33
				' Mid overwrites characters without changing the string's length, so the buffer is
				' presized. An ordinary row takes 7+11+11+12 characters plus vbCrLf = 43. The
				' best-fit row takes 7+11 plus the 13-character marker plus vbCrLf = 33. Col
				' advances by the width of the row just written.
				StrLine = Space(Wide * (ArraySize - 1) + WideBest)
				Col = 1
				For i = 0 To ArraySize - 1
					If i = MinLoc Then
						Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbCrLf
						Col = Col + WideBest
					Else
						FRatio = varArray(i) / Min
						Prob = FArea(DFArray(i), BestFitDF, FRatio)
						Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(varArray(i), 11, 5) & NF(FRatio, 11, 3) & NF(Prob, 12, 5) & vbCrLf
						Col = Col + Wide
					End If
				Next i
			Else
				sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7, True) & FmtStr(OptArrayHeadingMax14, 14, False) & "   Variance          F       ProbF" & vbCrLf
				' The optional 14-character column widens each row by 14, giving 57 and 47.
				Wide = 57
				WideBest = 47
				StrLine = Space(Wide * (ArraySize - 1) + WideBest)
				Col = 1
				For i = 0 To ArraySize - 1
					If i = MinLoc Then
						Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbCrLf
						Col = Col + WideBest
					Else
						FRatio = varArray(i) / Min
						Prob = FArea(DFArray(i), BestFitDF, FRatio)
						Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & NF(FRatio, 11, 3) & NF(Prob, 12, 5) & vbCrLf
						Col = Col + Wide
					End If
				Next i
			End If
		Else
			If OptArray Is Nothing Then
				sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7, True) & "   Variance" & vbCrLf
				' Without the F and ProbF columns a row is 7+11+2 = 20 characters. The best-fit
				' row keeps its 33.
				Wide = 20
				WideBest = 33
				StrLine = Space(Wide * (ArraySize - 1) + WideBest)
				Col = 1
				For i = 0 To ArraySize - 1
					If i = MinLoc Then
						Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbCrLf
						Col = Col + WideBest
					Else
						Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(varArray(i), 11, 5) & vbCrLf
						Col = Col + Wide
					End If
				Next i
			Else
				sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7, True) & FmtStr(OptArrayHeadingMax14, 14, False) & "   Variance" & vbCrLf
				Wide = 34
				WideBest = 47
				StrLine = Space(Wide * (ArraySize - 1) + WideBest)
				Col = 1
				For i = 0 To ArraySize - 1
					If i = MinLoc Then
						Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbCrLf
						Col = Col + WideBest
					Else
						Mid(StrLine, Col) = FmtStr(i + 1, 7, True) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & vbCrLf
						Col = Col + Wide
					End If
				Next i
			End If
		End If
		sOutStr = sOutStr & StrLine & "===================================================================" & CRCR
		
		sOutStr = sOutStr & "Part II:" & vbCrLf
		StrLine = ""
		' StrLine is cleared and passed to SNKTestVar, and whatever it holds afterwards becomes
		' Part II.
		SNKTestVar(varArray, DFArray, ArraySize, StrLine)
		sOutStr = sOutStr & vbCrLf & StrLine
		
		
	End Sub
	
	
	''' <summary>
	''' MultCol is indexed MultCol(I)(J), group then item, and NPerGroup(I) gives each group's
	''' count. The method uses computational formulas: SST = Σx² − (Σx)²/N, SSB = Σ Tᵢ²/nᵢ −
	''' (Σx)²/N, and SSE = SST − SSB. For example, groups {1,2,3} and {4,5,6} give SST = 91 − 73.5 =
	''' 17.5, SSB = 87 − 73.5 = 13.5, SSE = 4, and F = 13.5/1 on 1 and 4 df.
	''' </summary>
	Public Sub OneWayANOVA(ByRef MultCol As Object, ByVal NumGroup As Short, ByRef NPerGroup As Object, ByRef SST As Double, ByRef SSB As Double, ByRef SSE As Double, ByRef MSB As Double, ByRef MSE As Double, ByRef DFB As Integer, ByRef DFE As Integer, ByRef F As Double, ByRef ProbF As Double)
		Dim I As Integer
		Dim J As Integer
		Dim GroupSum() As Double
		Dim GroupSquare() As Double
		Dim TE As Double
		Dim SumSum As Double
		Dim SumSquare As Double
		Dim SSXTreat() As Double
		Dim N As Integer
		Dim Ssb2 As Double
		
		SumSum = 0
		SumSquare = 0
		N = 0
		
		For I = 0 To NumGroup - 1
			' An empty group raises an error and returns before any output parameter is assigned.
			If NPerGroup(I) = 0 Then
				RaiseErr("OneWayANOVA", "Group " & I + 1 & " is empty.")
				Exit Sub
			End If
			ReDim GroupSum(NumGroup - 1)
			ReDim GroupSquare(NumGroup - 1)
			ReDim SSXTreat(NumGroup - 1)
			For J = 0 To NPerGroup(I) - 1
				GroupSum(I) = GroupSum(I) + MultCol(I)(J)
				SumSquare = SumSquare + MultCol(I)(J) ^ 2
			Next J
			N = N + NPerGroup(I)
			SumSum = SumSum + GroupSum(I)
			GroupSquare(I) = GroupSum(I) / NPerGroup(I)
			SSXTreat(I) = GroupSum(I) ^ 2 / NPerGroup(I)
			Ssb2 = Ssb2 + SSXTreat(I)
		Next I
		DFB = NumGroup - 1
		DFE = N - NumGroup
		TE = SumSum ^ 2 / N
		
		SST = SumSquare - TE
		SSB = Ssb2 - TE
		SSE = SST - SSB
		
		MSB = SSB / DFB
		MSE = SSE / DFE
		F = MSB / MSE
		ProbF = FArea(DFB, DFE, F)
		
	End Sub
	
	
	''' <summary>
	''' The sums of squares match OneWayANOVA. Each group's mean and sample standard deviation are
	''' also written into GroupMean and GroupSTD, which the caller must size to at least NumGroup.
	''' </summary>
	Public Sub OneWayANOVA2(ByRef MultCol As Object, ByVal NumGroup As Short, ByRef NPerGroup As Object, ByRef SST As Double, ByRef SSB As Double, ByRef SSE As Double, ByRef MSB As Double, ByRef MSE As Double, ByRef DFB As Short, ByRef DFE As Integer, ByRef F As Double, ByRef ProbF As Double, ByRef GroupMean As Double(), ByRef GroupSTD As Double())
		
		Dim I As Integer
		Dim J As Integer
		Dim GroupSum(NumGroup - 1) As Double
		Dim GroupSquare(NumGroup - 1) As Double
		Dim TE As Double
		Dim SumSum As Double
		Dim SSXTreat(NumGroup - 1) As Double
		Dim N As Integer
		Dim Ssb2 As Double
		Dim Sst2 As Double
		Dim tmp As Double
		
		
		SumSum = 0
		N = 0
		
		For I = 0 To NumGroup - 1
			If NPerGroup(I) = 0 Then
				RaiseErr("OneWayANOVA", "Group " & I + 1 & " is empty.")
				Exit Sub
			End If
			For J = 0 To NPerGroup(I) - 1
				GroupSum(I) = GroupSum(I) + MultCol(I)(J)
				tmp = MultCol(I)(J) * MultCol(I)(J)
				GroupSquare(I) = GroupSquare(I) + tmp
				Sst2 = Sst2 + tmp
			Next J
			N = N + NPerGroup(I)
			SumSum = SumSum + GroupSum(I)
			GroupMean(I) = GroupSum(I) / NPerGroup(I)
			' The standard deviation is sqrt((n·Σx² − (Σx)²) / (n(n−1))). For example, {1,2,3}
			' gives (42 − 36)/6 = 1, so the SD is 1. A group of one value gives 0/0.
			GroupSTD(I) = Math.Sqrt((NPerGroup(I) * GroupSquare(I) - GroupSum(I) ^ 2) / (NPerGroup(I) * (NPerGroup(I) - 1)))
			SSXTreat(I) = GroupSum(I) ^ 2 / NPerGroup(I)
			Ssb2 = Ssb2 + SSXTreat(I)
		Next I
		DFB = NumGroup - 1
		DFE = N - NumGroup
		TE = SumSum ^ 2 / N
		
		SST = Sst2 - TE
		SSB = Ssb2 - TE
		SSE = SST - SSB
		
		MSB = SSB / DFB
		MSE = SSE / DFE
		F = MSB / MSE
		ProbF = FArea(DFB, DFE, F)
		
	End Sub
	
	''' <summary>
	''' Columns of X are treatments and rows are the n observations in each. QSTot, QSTreat and QSE
	''' are accumulated onto their incoming values, so the caller must pass them as zero.
	''' </summary>
	Public Sub OneWayANOVAEqualN(ByRef X(,) As Double, ByRef VarTot As Double, ByRef VarTread As Double, ByRef VarE As Double, ByRef QSTot As Double, ByRef QSTreat As Double, ByRef QSE As Double, ByRef dfTot As Short, ByRef dfTread As Short, ByRef DFE As Short)
		'The dimension of X is (Y,X). It carries to second sub with Treatments
		Dim I As Short
		Dim J As Short
		Dim Sum(UBound(X, 2)) As Double
		Dim SqMean As Double
		Dim SubMean(UBound(X, 2)) As Double
		Dim Mean As Double
		Dim n As Short
		
		Dim KK As Short
		
		Dim R2 As Double
		
		
		'the number of subjects is
		n = UBound(X, 1) + 1
		' KK is the number of treatments, one per column of X.
		KK = UBound(X, 2) + 1
		
		For J = 0 To UBound(X, 2)
			For I = 0 To UBound(X, 1)
				Sum(J) = Sum(J) + X(I, J)
			Next I
			SubMean(J) = Sum(J) / n
		Next J
		For I = 0 To UBound(Sum)
			SqMean = SqMean + Sum(I)
		Next I
		' SqMean holds the sum of all values, so Mean is the grand mean over n·KK values.
		Mean = (SqMean / (n * KK))
		
		'the df for error
		DFE = KK * (n - 1)
		
		Dim SumSq(UBound(X, 2)) As Double
		For J = 0 To UBound(X, 2)
			For I = 0 To UBound(X, 1)
				' QSTot uses deviations from the grand mean. SumSq(J) uses deviations from column
				' J's own mean and becomes that column's share of QSE.
				QSTot = QSTot + ((X(I, J) - Mean) ^ 2)
				SumSq(J) = SumSq(J) + (X(I, J) - SubMean(J)) ^ 2
				
			Next I
			'sum squares of treatments
			QSTreat = QSTreat + (SubMean(J) - Mean) ^ 2
			QSE = QSE + SumSq(J)
		Next J
		
		'Variance of error
		VarE = QSE / DFE
		' The squared deviations of the column means are summed first and then scaled by n. For
		' example, columns {1,2} and {3,4} give 2·(1+1) = 4, with QSE = 1 and QSTot = 5.
		QSTreat = QSTreat * n
		
		dfTread = KK - 1
		VarTread = QSTreat / dfTread
		dfTot = n * (KK) - 1
		VarTot = QSTot / dfTot
		
		R2 = (QSTreat / QSTot) * 100
		
	End Sub
	
	
	''' <summary>
	''' The statistic is Welch's t. SE = sqrt(v1/n1 + v2/n2), T is the absolute mean difference over
	''' SE, and DF is the Welch–Satterthwaite value, which is not an integer. For example, v1 = 4,
	''' n1 = 5, v2 = 9, n2 = 10 give a numerator of 1.7² = 2.89, a denominator of 0.16 + 0.09, and
	''' DF = 11.56.
	''' </summary>
	Public Sub TTestDiffVar(ByVal Mean1 As Object, ByVal Var1 As Object, ByVal N1 As Object, ByVal Mean2 As Object, ByVal Var2 As Object, ByVal N2 As Object, ByRef T As Object, ByRef DF As Object, ByRef PooledSE As Object)
		Dim Numerator As Double
		Dim Denom As Double
		PooledSE = System.Math.Sqrt(Var1 / N1 + Var2 / N2)
		T = System.Math.Abs(Mean1 - Mean2) / PooledSE
		Numerator = (Var1 / N1 + Var2 / N2) ^ 2
		Denom = (Var1 / N1) ^ 2 / (N1 - 1) + (Var2 / N2) ^ 2 / (N2 - 1)
		DF = Numerator / Denom
	End Sub
	
	''' <summary>
	''' The mean and SD come from MeanAndSTD, and SE = SD/√N. T is absolute, so P is a single tail
	''' and is doubled when two-tailed. The limits are the sample mean ± T95(DF)·SE. There is no
	''' path that returns False.
	''' </summary>
	Public Function TTestExpMean(ByRef X() As Double, ByVal N As Integer, ByVal ExpM As Double, ByRef Mean As Double, ByRef SE As Double, ByRef T As Double, ByRef DF As Integer, ByRef P As Double, ByRef LowerL As Double, ByRef UpperL As Double, ByRef bTwoTailed As Boolean) As Boolean
		
		Dim Sd As Double
		Dim TThreshold As Double
		Dim AbsError As Double
		
		MeanAndSTD(X, N, Mean, Sd)
		SE = Sd / System.Math.Sqrt(N)
		DF = N - 1
		
		TThreshold = T95(DF)
		AbsError = SE * TThreshold
		
		T = System.Math.Abs(Mean - ExpM) / SE
		P = TArea(T, DF)
		If bTwoTailed Then
			P = 2 * P
		End If
		LowerL = Mean - AbsError
		UpperL = Mean + AbsError
		
		TTestExpMean = True
	End Function
	
	''' <summary>
	''' The method works from a summary mean and variance instead of raw data, so SE =
	''' sqrt(SampleVar/N). Otherwise it matches TTestExpMean, with the interval centred on
	''' SampleMean rather than ExpM.
	''' </summary>
	Public Function TTestExpMean2(ByVal SampleMean As Double, ByRef SampleVar As Double, ByVal N As Integer, ByVal ExpM As Double, ByRef SE As Double, ByRef T As Double, ByRef DF As Integer, ByRef P As Double, ByRef LowerL As Double, ByRef UpperL As Double, ByRef bTwoTailed As Boolean) As Boolean
		
		Dim TThreshold As Double
		Dim AbsError As Double
		
		SE = System.Math.Sqrt(SampleVar / N)
		DF = N - 1
		
		TThreshold = T95(DF)
		AbsError = SE * TThreshold
		
		T = System.Math.Abs(SampleMean - ExpM) / SE
		P = TArea(T, DF)
		If bTwoTailed Then
			P = 2 * P
		End If
		LowerL = SampleMean - AbsError
		UpperL = SampleMean + AbsError
		
		TTestExpMean2 = True
	End Function
End Module
