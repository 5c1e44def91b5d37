Module mStatDistr

    ''' <summary>
    ''' Works in two passes, the mean first and then the deviation powers, which keeps cancellation
    ''' low. The variance uses N - 1. For 1, 2, 3, 4: mean 2.5, SDEV about 1.291, Skew 0, Kurt -1.2.
    ''' N must be at least 2, and N up to 3 sets Skew and Kurt to 0. Always returns True.
    ''' </summary>
    Function Moment(ByRef DataArray As Object, N As Integer, ByRef AVE As Double, ByRef SDEV As Double, ByRef Skew As Double, ByRef Kurt As Double) As Boolean
    'DataArray contains information from 0 to N-1.
    'Skew & Kurt are invalid if N = 2, SDEV = 0,
    'if both Skew & kurt = 0, check SDEV = 0
    '
    ' D. Birkes, "Numerically Stable Algorithm for Skewness and Kurtosis,"
    'Communications in Statistics, 1975, 4(11), pp. 1101-1105.
    'N = Number of values
    'AVE = Average or Mean
    'SDEV = Standard deviation
    'Skew = Skewness
    'Kurt = Kurtosis, deviation from normal distribution.
    '
    Dim Dev, D2, Var, s1, t1 As Double
    Dim j As Integer

        Dev = 0
        For j = 0 To N - 1: Dev = Dev + DataArray(j): Next j
        AVE = Dev / N

        Var = 0
        Skew = 0
        Kurt = 0
        For j = 0 To N - 1
            Dev = DataArray(j) - AVE
            D2 = Dev * Dev
            Var = Var + D2
            D2 = D2 * Dev
            Skew = Skew + D2
            D2 = D2 * Dev
            Kurt = Kurt + D2
        Next j
        Var = Var / (N - 1)
        SDEV = Math.Sqrt(Var)
        '
        'Calculate Skewness and Kurtosis
        If N > 3 Then
            If Var <> 0 Then
                ' Adjusted skewness N / ((N - 1)(N - 2)) * sum d^3 / s^3.
                Skew = N / ((N - 1) * (N - 2)) * Skew / SDEV ^ 3
                ' CDbl makes the triple product Double rather than Integer.
                s1 = CDbl(N - 1) * (N - 2) * (N - 3)
                t1 = (N * (N + 1)) / s1 * Kurt / (Var ^ 2)
                s1 = (3 * (N - 1) ^ 2) / ((N - 2) * (N - 3))
                ' Excess kurtosis with small-sample correction; for the example above, 12.3 - 13.5
                ' = -1.2.
                Kurt = t1 - s1
            Else
                Skew = 0
                Kurt = 0
            End If
        Else
            Skew = 0
            Kurt = 0
        End If
        Moment = True
    End Function

    ''' <summary>
    ''' Same as Moment over row Ind of DataMat, but returns False with Skew and Kurt at 0 when N
    ''' &lt;= 3 or the variance is 0.
    ''' </summary>
    Function MomentMat(ByRef DataMat As Object, Ind As Integer, N As Integer, ByRef AVE As Double, ByRef SDEV As Double, ByRef Skew As Double, ByRef Kurt As Double) As Boolean
    'DataArray contains information from 0 to N-1.
    'Skew & Kurt are invalid if N = 2, SDEV = 0,
    'if both Skew & kurt = 0, check SDEV = 0
    '
    ' D. Birkes, "Numerically Stable Algorithm for Skewness and Kurtosis,"
    'Communications in Statistics, 1975, 4(11), pp. 1101-1105.
    'N = Number of values
    'AVE = Average or Mean
    'SDEV = Standard deviation
    'Skew = Skewness
    'Kurt = Kurtosis, deviation from normal distribution.
    '
    Dim Dev, D2, Var, s1, t1 As Double
    Dim j As Integer

        Dev = 0
        For j = 0 To N - 1: Dev = Dev + DataMat(Ind, j): Next j
        AVE = Dev / N

        Var = 0
        Skew = 0
        Kurt = 0
        For j = 0 To N - 1
            Dev = DataMat(Ind, j) - AVE
            D2 = Dev * Dev
            Var = Var + D2
            D2 = D2 * Dev
            Skew = Skew + D2
            D2 = D2 * Dev
            Kurt = Kurt + D2
        Next j
        Var = Var / (N - 1)
        SDEV = Math.Sqrt(Var)
        '
        'Calculate Skewness and Kurtosis
        If N > 3 Then
            If Var <> 0 Then
                Skew = N / ((N - 1) * (N - 2)) * Skew / SDEV ^ 3
                s1 = CDbl(N - 1) * (N - 2) * (N - 3)
                t1 = (N * (N + 1)) / s1 * Kurt / (Var ^ 2)
                s1 = (3 * (N - 1) ^ 2) / ((N - 2) * (N - 3))
                Kurt = t1 - s1
            Else
                Skew = 0
                Kurt = 0
                Return False
            End If
        Else
            Skew = 0
            Kurt = 0
            Return False
        End If
        MomentMat = True
    End Function


    Function Skewness(ByRef DataArray As Object, N As Integer) As Double
    'provided DataArray must extend from 0 to N-1.
    'Skewness is invalid if N = 2 and only valid if
    'the second moment is not equal 0.
    'if skewness = 0, check the second moment.
    'D. Birkes, "Numerically Stable Algorithm for Skewness and Kurtosis,"
    'Communications in Statistics, 1975, 4(11), pp. 1101-1105.
    'K. S. Miller, Some Eclectic Mathematics, 1967.
    'N = Number of values
    'AVE = Average or Mean
    'SDEV = Standard deviation
    'Skew = Skewness
        Dim Dev, D2, Var As Double
        Dim j As Integer
        Dim AVE, SDEV, Skew As Double

        Dev = 0
        For j = 0 To N - 1: Dev = Dev + DataArray(j): Next j
        AVE = Dev / N

        Var = 0
        Skew = 0
        For j = 0 To N - 1
            Dev = DataArray(j) - AVE
            D2 = Dev * Dev
            Var = Var + D2
            D2 = D2 * Dev
            Skew = Skew + D2
        Next j
        Var = Var / (N - 1)
        SDEV = Math.Sqrt(Var)
        '
        'Calculate Skewness
        If Var <> 0 Then
            Skew = N / ((N - 1) * (N - 2)) * Skew / SDEV ^ 3
        Else
            Skew = 0
        End If
        Skewness = Skew
    End Function

    ''' <summary>
    ''' Moments of the strictly lower triangle of a MatSize square matrix; MatSize 4 gives 6 values.
    ''' Returns False only for a zero variance.
    ''' </summary>
    Function MomentLM(ByRef LowerMat(,) As Double, MatSize As Integer, ByRef AVE As Double, ByRef SDEV As Double, ByRef Skew As Double, ByRef Kurt As Double) As Boolean
    'Lower Triangle Matrix
    'Diagnol removed.
    'DataArray contains information from 0 to N-1.
    'Skew & Kurt are invalid if N = 2, SDEV = 0,
    'if both Skew & kurt = 0, check SDEV = 0
    '
    ' D. Birkes, "Numerically Stable Algorithm for Skewness and Kurtosis,"
    'Communications in Statistics, 1975, 4(11), pp. 1101-1105.
    'N = Number of values
    'AVE = Average or Mean
    'SDEV = Standard deviation
    'Skew = Skewness
    'Kurt = Kurtosis, deviation from normal distribution.
    '
    Dim N As Integer
    Dim Dev As Single
    Dim D2, Var, s1, t1 As Double
    Dim j, i As Integer

        ' The product of two consecutive integers is even, so the division is exact.
        N = MatSize * (MatSize - 1) / 2
        Dev = 0
        For i = 1 To MatSize - 1
            For j = 0 To i - 1
                Dev = Dev + LowerMat(i, j)
            Next j
        Next i
        AVE = Dev / N

        Var = 0
        Skew = 0
        Kurt = 0
        For i = 1 To MatSize - 1
            For j = 0 To i - 1
                Dev = LowerMat(i, j) - AVE
                D2 = Dev * Dev
                Var = Var + D2
                D2 = D2 * Dev
                Skew = Skew + D2
                D2 = D2 * Dev
                Kurt = Kurt + D2
            Next j
        Next i
        Var = Var / (N - 1)
        SDEV = Math.Sqrt(Var)
        '
        'Calculate Skewness and Kurtosis
        If N > 3 Then
            If Var <> 0 Then
                Skew = N / ((N - 1) * (N - 2)) * Skew / SDEV ^ 3
                s1 = CDbl(N - 1) * (N - 2) * (N - 3)
                t1 = (N * (N + 1)) / s1 * Kurt / (Var ^ 2)
                s1 = (3 * (N - 1) ^ 2) / ((N - 2) * (N - 3))
                Kurt = t1 - s1
            Else
                MomentLM = False
                Exit Function
            End If
        Else
            ' Three values or fewer give no skewness and kurtosis.
            Skew = 0
            Kurt = 0
        End If
        '
        MomentLM = True
    End Function

    ''' <summary>
    ''' Binomial probability of exactly NumSuc successes, built from q^n by the ratio recurrence
    ''' rather than factorials. For n = 4, p = 0.5 and NumSuc = 2 the steps are 0.0625, 0.25 and
    ''' 0.375 = 6/16. When NumSuc &gt; 0, P must be below 1.
    ''' </summary>
    Function BinPD(NumTrial As Integer, NumSuc As Integer, P As Double) As Double
    '
    '  Calculate the probability of the occurrence of an event, given
    ' the probability p of its occurrence in a single trial by using
    ' the binomial distribution.
    '
    Dim Q, DifP As Double
    Dim I As Integer
    Dim FX As Double

        Q = 1 - P
        DifP = Q ^ NumTrial
        If NumSuc = 0 Then
            FX = DifP
        Else
            For I = 1 To NumSuc
                DifP = (NumTrial + 1 - I) * P * DifP / (I * Q)
            Next I
            FX = DifP
        End If
        BinPD = FX
        Return BinPD
    End Function
    '
    '
    Function BinPDC(NumTrial As Integer, NumSuc As Integer, P As Double) As Double
    '
    '  Calculate the probability of the occurrence of an event, given
    ' the probability P of its occurrence in a single trial by using
    ' the binomial distribution.
    '
    Dim Q, DifP, FX As Double
    Dim I As Integer

        ' Adds every term of the same recurrence to give P(X <= NumSuc); the example above sums to
        ' 0.6875.
        Q = 1 - P
        DifP = Q ^ NumTrial
        If NumSuc = 0 Then
            FX = DifP
        Else
            FX = DifP
            For I = 1 To NumSuc
                DifP = (NumTrial + 1 - I) * P * DifP / (I * Q)
                FX = FX + DifP
            Next I
        End If
        BinPDC = FX

    End Function

    ''' <summary>
    ''' Returns P(X = R) for a sample of SampleN drawn without replacement from TotalN items holding
    ''' S successes, and also sets the mean and variance. SampleN must not exceed TotalN - S, or the
    ''' factorial argument TmpDn turns negative.
    ''' </summary>
    Public Function Hypergeometric(TotalN As Integer, S As Integer,
    SampleN As Integer, R As Integer, ByRef Mean As Double,
    ByRef Variance As Double) As Double
        '//sample n
        '//total N
        '//s number of successes in the population
        '//x number of successes in the sample
        Dim X As Integer
        Dim TmpDn As Integer
        Dim Px As Double

        TmpDn = TotalN - S - SampleN
        ' P(0) = (N - S)! (N - n)! / ((N - S - n)! N!). TotalN = 10, S = 3 and SampleN = 2 give 42
        ' / 90, about 0.4667.
        Px = mMathStat.Factorial(TotalN - S) * mMathStat.Factorial(TotalN - SampleN) /
        (mMathStat.Factorial(TmpDn) * mMathStat.Factorial(TotalN))
        If R > 0 Then
            For X = 1 To R
                ' P(x) = P(x - 1) * (S - x + 1)(n - x + 1) / (x (N - S - n + x)). For the example
                ' at x = 1 this gives 0.4667 again, which equals 21 / 45.
                Px = (S - X + 1) * (SampleN - X + 1) * Px /
                (X * (TmpDn + X))
            Next X
        End If
        Mean = SampleN * S / TotalN
        Variance = SampleN * S * (TotalN - S) * (TotalN - SampleN) /
        (TotalN ^ 2 * (TotalN - 1))
        Return Px
    End Function


    ''' <summary>
    ''' Px = P(X = NumEvent), FX = P(X &lt;= NumEvent) and PGreatThanOrEqualX = P(X &gt;= NumEvent).
    ''' Lambda = 2 and NumEvent = 1 give 0.2707, 0.4060 and 0.8647.
    ''' </summary>
    Sub PsnPD(Lambda As Double, NumEvent As Integer, ByRef Px As Double, ByRef FX As Double, ByRef PGreatThanOrEqualX As Double)
    Dim I As Integer
    '//Version 2.0 June 27, 1995
    '//Revision Date 2.1 March 27, 1996
    '//PsnPD = The Poisson distribution probability density
    '//Lambda = Mean or average number of times an event occurs in a unit interval
    '//px = The probability of exactly NumEvent occurrences / interval
    '//FX = The cumulative distribution probability
    '//NumEvent = The number of events to compute the probability for
    '//PGreatThanOrEqualX = Probability that x is greater than or equal to
    'NumEvent.
    Dim Tmp1 As Double

        Tmp1 = Math.Exp(-Lambda)
        PGreatThanOrEqualX = 1
        Px = Tmp1
        FX = Px
        If NumEvent = 0 Then Return
        For I = 1 To NumEvent
            ' Subtracts P(X = I - 1) before Px advances, so the upper tail keeps the current term.
            PGreatThanOrEqualX = PGreatThanOrEqualX - Px
            Px = Lambda * Px / I
            FX = FX + Px
        Next I

    End Sub

    ''' <summary>
    ''' Upper-tail area of the standard normal beyond |Z|, doubled when two-tailed; Z = 1.96 gives
    ''' about 0.025 one-tailed and 0.05 two-tailed. The sign of Z is ignored.
    ''' </summary>
    Public Function NormDist(Z As Double, bOneTail As Boolean) As Double
        '//Z = input normal deviate
        '//OneTail
        '   true = computed probability is one-tailed
        '   false = computed probability is two-tailed
        Dim P, Expo As Double
        Dim Zabs As Double

        Zabs = Math.Abs(Z)
        ' For |Z| above 12, P keeps its default 0.
        If Zabs <= 12 Then
            Expo = 0.5 * Zabs * Zabs
            ' Two rational approximations meet at |Z| = 1.28; the tail branch multiplies a
            ' continued fraction by the normal density.
            If Zabs <= 1.28 Then
                P = 0.5 - Zabs * (0.398942280444 - 0.399903438504 * Expo /
                (Expo + 5.75885480458 - 29.8213557808 /
                (Expo + 2.62433121679 + 48.6959930692 /
                (Expo + 5.92885724438))))
            Else
                Expo = 0.398942280385 * Math.Exp(-Expo)
                P = Expo / (Zabs - 3.8052E-08 + 1.00000615302 /
                (Zabs + 3.98064794E-04 + 1.98615381364 /
                (Zabs - 0.151679116635 + 5.29330324926 /
                (Zabs + 4.8385912808 - 15.1508972451 /
                (Zabs + 0.742380924027 + 30.789933034 /
                (Zabs + 3.99019417011))))))

            End If
        End If
        NormDist = IIf(bOneTail, P, P * 2)
        Return NormDist
    End Function

    ''' <summary>
    ''' NormDist returns the tail beyond |Z|, so a negative Z needs 1 minus that for its upper tail;
    ''' Z = -1 gives about 0.8413. The 1 passed converts to True.
    ''' </summary>
    Public Function ALNORM(Z As Double, bUpper As Boolean) As Double
        '//ALNORM = Probability that a normal deviate is greater than z
        '//b_Upper = .T. for the probability that the standard normal deviate in
        '//greater than z. If false, computes the probability z deviate is less
        'than the normal
        '
        If Z > 0 Then
            ALNORM = IIf(bUpper, NormDist(Z, 1), 1 - NormDist(Z, 1))

        Else
            ALNORM = IIf(bUpper, 1 - NormDist(Z, 1), NormDist(Z, 1))
        End If
        Return ALNORM
    End Function
    '
    Sub ExpDD(ByRef Beta As Double, ByRef Time1 As Double,
    ByRef DensFX As Double, ByRef DistFX As Double)
        '//Version 2.01  June 18, 1996
        '//  Lambda = Rate at which events happen per unit time
        '//  Beta = Lambda
        '//  Mean = Beta
        '//  DistFX = Probability that time to the first event happens before Time1.
        '//  DensFX = distribution probability
        '//  Ranges:  Beta > 0
        '//      Time1 >= 0   double
        '

        Dim Tmp1 As Double
        Dim Tmp2 As Double

        ' The rate is 1 / Beta, so Beta acts as the mean time. Beta = 2 and Time1 = 1 give a rate
        ' of 0.5, DensFX about 0.3033 and DistFX about 0.3935.
        Tmp1 = 1 / Beta
        If Tmp1 < 0 Or Time1 < 0 Then
            Dim ErrStr As String
            ErrStr = "The inputed values for Beta,or Time to first event are invalid." & vbCrLf & " Beta = " & Str(Beta) & "; Time to first event = " & Str(Time1)
            ' On invalid input, DensFX and DistFX keep the values passed in.
            Call mErrHandler.RaiseErr("ExpPD", ErrStr)
            Exit Sub
        End If
        Tmp2 = Math.Exp(-Tmp1 * Time1)
        DensFX = Tmp1 * Tmp2
        DistFX = 1 - Tmp2

    End Sub
    '
    Function LnGamma(Alpha As Double) As Double
        '//LnGamma = Returns the natural logarithm of the complete gamma
        'function.
        Dim Z As Double
        Dim Tmp1 As Double
        Dim Tmp2 As Double
        Dim Tmp3 As Double
        Dim Rtnval As Double
        Dim C0 As Double
        Dim C2 As Double
        Dim C4 As Double
        Dim C6 As Double
        Dim C8 As Double

        ' Accepts 0 < Alpha <= 1E8. Outside that range it reports through mErrHandler and returns
        ' 0, the same value as ln Gamma(1).
        If Alpha <= 0 Or Alpha > 100000000 Then
            Dim ErrStr As String
            ErrStr = "Alpha <= 0 or > 1E8." & vbCrLf & " Alpha = " & Str(Alpha)
            Call mErrHandler.RaiseErr("LnGamma", ErrStr)
            Return 0
        End If
        C0 = 0.08333333333333333
        C2 = -0.002777777777777778
        C4 = 0.0007936507936507937
        C6 = -0.0005952380952380953
        C8 = 0.0008417508417508417
        Z = Alpha

        '//Shift the argument by 5 and use Stirlings approximation
        Tmp1 = Z * (Z + 1) * (Z + 2) * (Z + 3) * (Z + 4)
        ' Uses ln Gamma(z) = ln Gamma(z + 5) - ln(z (z + 1)(z + 2)(z + 3)(z + 4)), then applies
        ' Stirling's series at z + 5. For Alpha = 1 both parts equal ln 120, so the result is 0.
        Tmp1 = Math.Log(Tmp1)
        Tmp2 = Alpha + 5
        Tmp3 = 1 / (Tmp2 * Tmp2)
        ' C0 to C8 are 1/12, -1/360, 1/1260, -1/1680 and 1/1188, taken in powers of 1 / (z + 5)^2.
        Tmp3 = Tmp3 * (C2 + Tmp3 * (C4 + Tmp3 * (C6 + C8 * Tmp3)))
        Rtnval = (C0 + Tmp3) / Tmp2 - Tmp2 + 0.5 * Math.Log(6.2831853072)
        Rtnval = (Tmp2 - 0.5) * Math.Log(Tmp2) + Rtnval - Tmp1
        LnGamma = Rtnval
    End Function
    '
    '
    Function IncGammaRatio(P As Double, Y As Double)
        '//Version 2.01 June 27, 1995
        '//Revision Date 2.1 March 26, 1996
        '//Modified function of LNGAMMA (Gamma pp. 158) in Ch 6 of Numerical Recipes in
        'Pascal
        '//Computes the incomplete gamma ratio that is defined as
        '//             _y
        '//GammaRatio(P,y) = 1/GAMMA(P)x Int  exp(-t)t^p-1 dt for values P>0 and y > 0.
        '//P is a parameter of the integrand function
        '//y is the upper limit of the integration
        Dim A As Double
        Dim DiffN As Double
        Dim SumThroughN As Double
        Dim Epsilon As Double

        Dim Coef As Double
        Dim InitialN As Double
        Dim ErrStr As String

        ' Sums the series P(a, y) = exp(-y) y^a / Gamma(a + 1) * sum over n of y^n / ((a + 1)...(a
        ' + n)) until a term drops below 1E-7 of the running total. For a = 1 and y = 1 the sum is
        ' e - 1, giving about 0.632. A non-positive P or Y, or an underflowed coefficient, is
        ' reported and returns 0.
        If P <= 0 Or Y <= 0 Then GoTo IncGammaRatio_Err
        A = P + 1
        Coef = Math.Exp((P * Math.Log(Y) - LnGamma(A) - Y))
        If Coef = 0 Then GoTo IncGammaRatio_Err
        '//As the value of y is very large relative to p then set the value of
        'SumThroughN to 1
        SumThroughN = 1
        Epsilon = 1.0E-07
        DiffN = 1
        InitialN = P

        ' The number of terms grows with Y.
        Do Until DiffN < SumThroughN * Epsilon
            InitialN = InitialN + 1
            DiffN = DiffN * Y / InitialN
            SumThroughN = SumThroughN + DiffN
        Loop

        SumThroughN = SumThroughN * Coef
        IncGammaRatio = SumThroughN
        Exit Function

IncGammaRatio_Err:
        ErrStr = "P or Y values invalid." & vbCrLf & " P = " & Str(P) & "; Y = " & Str(Y) & "Function: IncGammaRatio"
        Call mErrHandler.RaiseErr("IncGammaRatio", ErrStr)
        Return 0
    End Function
    '
    '
    Function IncGammaGeneral(Alpha As Double, Beta As Double, Y As Double) As Double
    Dim Z As Double

        ' Dividing by Beta converts a gamma with scale Beta to the unit-scale ratio, so Beta must
        ' be nonzero.
        Z = IncGammaRatio(Alpha, (Y / Beta))
        IncGammaGeneral = Z
    End Function
    '
    Function IncBetaRatio(ByRef P As Double, ByRef Q As Double, ByRef XBeta As Double) As Double
    Const Epsilon = 0.0000001
    Dim TmpPQSum As Double
    Dim DiffN As Double, MSign As Double
    Dim Tmp1 As Double, Tmp2 As Double
    Dim DiffX As Double, DiffY As Double, MPlusP As Double, MPlusQ As Double
    Dim TmpXP As Double, TmpXQ As Double, TmpInt As Double

        ' Computes the regularised incomplete beta I_x(p, q) as a series. When p < (p + q) x, the
        ' series runs on the complementary form in 1 - x with p and q traded, and the result is
        ' taken from 1 at the end. XBeta must lie strictly between 0 and 1 for the logarithms
        ' below. P, Q and XBeta are read but never assigned.
        TmpPQSum = P + Q
        DiffX = XBeta
        DiffY = 1 - XBeta

        Dim NewTrunc As Double
        Tmp1 = LnGamma(P)
        Tmp1 = Tmp1 + LnGamma(Q)
        ' Tmp1 = ln B(p, q) = ln Gamma(p) + ln Gamma(q) - ln Gamma(p + q).
        Tmp1 = Tmp1 - LnGamma(TmpPQSum)
        If P < TmpPQSum * XBeta Then
            TmpXQ = DiffY
            DiffY = XBeta
            MPlusQ = Q
            MPlusP = P
            MSign = 0
        Else
            TmpXQ = XBeta
            MPlusQ = P
            MPlusP = Q
            MSign = 1
        End If
        NewTrunc = 1
        DiffN = 1
        DiffX = 1
        ' While TmpInt counts down, each term uses the factor MPlusP - n and the ratio TmpXQ /
        ' DiffY. At 0 the ratio becomes TmpXQ alone. Below 0 the factor becomes p + q, which grows
        ' by 1 per term.
        TmpInt = Int(MPlusP + DiffY * TmpPQSum)
        TmpXP = TmpXQ / DiffY
        Tmp2 = MPlusP - DiffN
        If TmpInt = 0 Then TmpXP = TmpXQ

        Do
            NewTrunc = NewTrunc * Tmp2 * TmpXP / (MPlusQ + DiffN)
            DiffX = DiffX + NewTrunc
            Tmp2 = Math.Abs(NewTrunc)
            ' Stops when the latest term is at most 1E-7, both absolutely and relative to the
            ' running sum.
            If Tmp2 <= Epsilon And Tmp2 <= Epsilon * DiffX Then Exit Do
            DiffN = DiffN + 1
            TmpInt = TmpInt - 1
            If TmpInt >= 0 Then
                Tmp2 = MPlusP - DiffN
                If TmpInt = 0 Then TmpXP = TmpXQ
            Else
                Tmp2 = TmpPQSum
                TmpPQSum = TmpPQSum + 1
            End If
        Loop

        Tmp2 = MPlusQ * Math.Log(TmpXQ) + (MPlusP - 1) * Math.Log(DiffY)
        DiffX = DiffX * Math.Exp(Tmp2 - Tmp1) / MPlusQ
        ' Undoes the trade of p and q made above.
        If MSign = 0 Then DiffX = 1 - DiffX
        IncBetaRatio = DiffX
    End Function
    '
    '
    Function ChiSqd(DF As Integer, XChi As Double) As Double
    '//Version 1.0  June 19, 1995
    '//Version 1.1  Feb 9,  1996
    '//Revision Date 2.1 March 31, 1996
    '//ChiSqd = the cumulative chi-squared value
    '//XChi = Chi-square value                      double
    '//Uses Function LnGamma(X)
    '//Returns Function IncGammaRatio(P,y)
    Dim Z As Double
    Dim Tmp1 As Double
    Dim Tmp2 As Double
    Dim A As Double
    Dim Coef As Double
    Dim ErrStr As String

        ' Returns the lower cumulative probability P(chi-square <= XChi). Callers take 1 - ChiSqd
        ' as the p-value. DF below 1 or a negative XChi is reported, and 0 is returned. DF = 2 and
        ' XChi = 2 give 1 - 1/e, about 0.632.
        If DF < 1 Or Int(DF) < DF Then
            ErrStr = "Input values invalid." & vbCrLf & "DF = " & Str(DF) & "; Chi-Square = " & Str(XChi)
            Call mErrHandler.RaiseErr("ChiSqd", ErrStr)
            Exit Function
        End If
        If XChi < 0 Then
            ErrStr = "Input values invalid." & vbCrLf & "DF = " & Str(DF) & "; Chi-Square = " & Str(XChi)
            Call mErrHandler.RaiseErr("ChiSqd", ErrStr)
            Exit Function
        End If

        '//Computes the chi-squared integral for values of DF >= 1 and XChi >=0
        Z = 0
        If XChi = 0 Then
            ChiSqd = Z
            Exit Function
        End If

        Tmp1 = 0.5 * DF
        Tmp2 = 0.5 * XChi

        ' Exp(-700) is near 1E-304, close to the smallest Double, so beyond this point 1 is
        ' returned without the series.
        If Tmp2 > 700 Then Z = 1 : ChiSqd = Z : Exit Function

        A = Tmp1 + 1
        Coef = Math.Exp(Tmp1 * Math.Log(Tmp2) - LnGamma(A) - Tmp2)

        ' A coefficient that underflowed to 0 also yields 1.
        If Coef = 0 Then
            Z = 1
        Else
            Z = CDbl(IncGammaRatio(Tmp1, Tmp2))
        End If
        ChiSqd = Z
        Return ChiSqd
    End Function
    '
    'negative binomial distribution
    Function NegBink(MeanX As Double, VarianceX As Double, SumN As Integer, _
    ByRef ObsF As Object, NumCase As Integer, ByRef IndexNum() As Integer) As Double
    ' Solves the maximum-likelihood equation for the negative binomial exponent k. SumN * ln(1 +
    ' MeanX / k) must equal the sum over i of Ni(i) / (k + i), where Ni(i) counts observations
    ' above i. VarianceX must exceed MeanX, and IndexNum(i) must equal i, as both callers build
    ' it. Returns 0 after 1000 narrowing steps.
    Const Epsilon = 0.000001
    Dim K As Double
    Dim i As Integer
    Dim LnL As Double          'Maximized likelihood value.
    Dim SumL As Double         'Summation of likelihood value at each site.
    Dim Diff As Double
    Dim K_H As Double          'High K value
    ' The lower bound starts at Epsilon rather than 0, so MeanX / K never divides by zero.
    Dim K_L As Double = Epsilon 'Low K value
    Dim Ni() As Double         '0 to NumCase; 0 not used
    Dim index As Integer
    ReDim Ni(NumCase - 1)

        ' The moment estimate k = mean^2 / (variance - mean) seeds the search. Mean 2 and variance
        ' 4 give k = 2. A variance equal to the mean divides by zero here.
        K = MeanX ^ 2 / (VarianceX - MeanX)     'initial k value

        ' LnL and SumL both start at 0, so the body runs at least once. K climbs by 2 until the
        ' log side exceeds the sum side, and that K becomes the upper bracket. On exit K is
        ' already 2 past the last value tested.
        Do While LnL <= SumL
            LnL = SumN * Math.Log(1 + MeanX / K)
            Ni(NumCase - 1) = 0
            ' Built from the top down as Ni(i) = Ni(i + 1) + ObsF(i + 1), so Ni(i) is the number
            ' of observations with a value greater than i. It does not depend on K, so the
            ' narrowing loop below reuses it unchanged.
            For i = IndexNum(NumCase - 2) To 0 Step -1
                Ni(i) = Ni(i + 1) + ObsF(i + 1)
            Next i
            SumL = 0
            For i = 0 To NumCase - 1
                SumL = SumL + Ni(i) / (K + i)
            Next i
            K = K + 2
        Loop

        K_H = K
        Diff = Math.Abs(LnL - SumL)

        ' Narrows [K_L, K_H] by moving K 0.618 of the gap. While the log side is still smaller, K
        ' becomes the new lower bound and moves up; otherwise it becomes the upper bound and moves
        ' down. The loop stops once the two sides differ by 0.00001 or less.
        Do While Diff > 0.00001
            If LnL < SumL Then
                K_L = K
                K = K_L + (K_H - K_L) * 0.618
                LnL = SumN * Math.Log(1 + MeanX / K)
                SumL = 0
                For i = 0 To NumCase - 1
                    SumL = SumL + Ni(i) / (K + i)
                Next i
            Else
                K_H = K
                K = K_H - (K_H - K_L) * 0.618
                LnL = SumN * Math.Log(1 + MeanX / K)
                SumL = 0
                For i = 0 To NumCase - 1
                    SumL = SumL + Ni(i) / (K + i)
                Next i
            End If
            Diff = Math.Abs(LnL - SumL)
            index = index + 1
            ' After 1000 steps the caller receives k = 0, which NegBin and the phi functions then
            ' use as the exponent.
            If index > 1000 Then
                MsgBox("You might have done all possible pair-wise comparisons,and the resulting substitution patterns are therefore nonindependent,i.e.,it makes little sense to fit a statistical distribution.", , "Error: Iteration in NegBink")
                NegBink = 0
                Exit Function
            End If
        Loop

        NegBink = K
    End Function
    '
    '
    'negative binomial distribution
    Sub NegBin(ByRef ObsF() As Integer, ByRef NumCase As Integer, ByRef k As Double, ByRef MeanX As Double, ByRef ExpF() As Double, ByRef OutN As Integer, Optional ByRef ReturnValue As Integer = 0)
    '//ObsF(i) = Number of observations in the ith group. (floating) - OUT
    '//NumCase
    '//k = exponent parameter                                                 double - OUT
    '//Mean = Average number of events occurring in an unit time interval     double
    '//Variance = The population variance.                                    double
    '//ExpF(i) = the expected number of occurrences of IDBar(i).            - OUT
    '//OutN = the total number of groups to be produced NumGroup is modified.    - OUT
    '//ReturnValue = 0 for success.  1 if a complication arises.             - OUT
    Dim sumi, pi(), L0, Variance As Double
    ' Fits a negative binomial to ObsF, where ObsF(i) counts observations equal to i for i from 0
    ' to NumCase - 1, and fills ExpF with expected counts. ObsF is pooled in place. ExpF must be
    ' sized past NumCase because the expected cells can outrun the observed ones. ReturnValue 1
    ' means the variance is below the mean and nothing else is set.
    Dim index1, index2 As Integer
    Dim index3 As Short
    Dim IndexNum() As Integer
        ' Sixty spare slots beyond NumCase are reserved, because classes are added until the
        ' expected count drops below 0.01.
        ReDim pi(NumCase + 60)
        ReDim IndexNum(NumCase - 1)

        For index1 = 0 To NumCase - 1
            IndexNum(index1) = index1
        Next

        ' MeanX and L0 are read back after this call; L0 serves below as the total count that
        ' turns each probability into an expected frequency.
        Variance = mStatDescriptive.VarWt(IndexNum, NumCase, ObsF, MeanX, L0)

        If Variance < MeanX Then
            ReturnValue = 1
            Exit Sub
        End If
        '//Estimate parameters of negative binomial distribution.
        k = NegBink(MeanX, Variance, CInt(L0), ObsF, NumCase, IndexNum)

        index1 = 0
        pi(index1) = NegBinPi(MeanX, k, index1)
        ExpF(index1) = L0 * pi(index1)

        ' Adds classes until the expected count falls below 0.01. With L0 = 200 that means any
        ' class with a probability under 0.00005.
        Do
            index1 = index1 + 1
            pi(index1) = NegBinPi(MeanX, k, index1)
            ExpF(index1) = L0 * pi(index1)
        Loop Until L0 * pi(index1) < 0.01

        index3 = index1
        ' Scans down from the last class to the first with an expected count above 1, stopping at
        ' index 3 at the lowest. The pooled tail cell therefore starts no lower than 3 whenever
        ' that many classes exist.
        For index2 = index3 To 0 Step -1
            If ExpF(index2) > 1 Or index2 < 4 Then
                Exit For
            End If
        Next

        index1 = index2
        ' The pooled cell's probability becomes the sum from that cell through the last generated
        ' class, which makes it the ">=" row printed by the tests.
        For index2 = index1 To index3
            sumi = sumi + pi(index2)
        Next

        pi(index1) = sumi

        sumi = 0
        For index2 = 0 To index1
            sumi = sumi + pi(index2)
        Next

        ExpF(index1) = pi(index1) * L0
        ' Observed counts above the pooled cell are folded into it, so observed and expected cells
        ' pair one to one.
        For index2 = index1 + 1 To NumCase - 1
            ObsF(index1) = ObsF(index1) + ObsF(index2)
        Next

        ' OutN counts the cells from 0 through index1 after pooling.
        OutN = index1 + 1
        ReturnValue = 0
    End Sub
    '
    Function NegBinPi(MeanX As Double, k As Double, ByRef I As Short) As Double
        Dim Coef As Double

        Dim tmp1, tmp2 As Double

        tmp1 = Math.Exp(LnGamma(k + I))
        tmp2 = mMathStat.Factorial(I) * Math.Exp(LnGamma(k))

        Coef = tmp1 / tmp2

        tmp1 = (MeanX / (MeanX + k)) ^ I
        tmp2 = (k / (k + MeanX)) ^ k

        NegBinPi = Coef * tmp1 * tmp2

    End Function


    '
    Sub Poisson(ByRef ObsF As Object, NumCase As Integer, ByRef Lambda As Double, ByRef ExpF() As Object, ByRef OutN As Integer, Optional ByRef Variance01 As Double = 0)
    '//ObsF(i) = Number of observations in the ith group. (floating) - OUT
    '//NumCase
    '//Lambda = Average number of events occurring in an unit time interval   double
    '//Variance01 = The population variance.                                  double
    '//ExpF(i) = the expected number of occurrences of IDBar(i).            - OUT
    '//OutN = the total number of groups to be produced NumGroup is modified.    - OUT
    Dim index1, index2 As Short
    ' Fits a Poisson to ObsF, the counts of observations equal to i, and fills ExpF. The upper
    ' tail is pooled in place as in NegBin, with the pooled cell starting no lower than index 2.
    Dim Index1_Start, Index2_End As Integer
    Dim Lj() As Object
    Dim Pj() As Object
    Dim sumj As Double
    Dim Phi As Double
        ReDim Lj(NumCase - 1)
        ReDim Pj(NumCase + 20)

        For index1 = 0 To NumCase - 1
            Lj(index1) = index1
        Next index1

        ' A Variance01 of 1 on entry requests the variance, Lambda and the total Phi. Any other
        ' value leaves Phi at 0, so every expected count comes out 0. On return Variance01 holds
        ' the variance.
        If Variance01 = 1 Then
            Variance01 = mStatDescriptive.VarWt(Lj, NumCase, ObsF, Lambda, Phi)
        End If

        index1 = 0
        Pj(index1) = Math.Exp(-Lambda) * Lambda ^ index1 / mMathStat.Factorial(index1)
        ExpF(index1) = Phi * Pj(index1)

        ' Adds classes until the expected count falls below 0.0001. Pj only has room up to index
        ' NumCase + 20.
        Do
            index1 = index1 + 1
            Pj(index1) = Math.Exp(-Lambda) * Lambda ^ index1 / mMathStat.Factorial(index1)
            ExpF(index1) = Phi * Pj(index1)
        Loop While Phi * Pj(index1) >= 0.0001

        Index2_End = index1
        ' Stops at the first class from the top with an expected count above 1, or at index 2 at
        ' the lowest.
        For index2 = Index2_End To 0 Step -1
            If ExpF(index2) > 1 Or index2 < 3 Then
                Exit For
            End If
        Next index2

        Index1_Start = index2

        For index1 = Index1_Start To Index2_End
            sumj = sumj + Pj(index1)
        Next index1

        Pj(Index1_Start) = sumj

        sumj = 0
        For index1 = 0 To Index1_Start
            sumj = sumj + Pj(index1)
        Next index1

        ExpF(Index1_Start) = Pj(Index1_Start) * Phi

        For index1 = Index1_Start + 1 To NumCase - 1
            ObsF(Index1_Start) = ObsF(Index1_Start) + ObsF(index1)
        Next index1

        OutN = Index1_Start + 1

    End Sub

    ''' <summary>
    ''' Fits a binomial to the frequency table and pools the tail as Poisson does. Here a Variance01
    ''' of 1 means only the mean is computed. Any other value has VarWt compute the variance, mean
    ''' and total, the opposite convention to Poisson.
    ''' </summary>
    Sub Binomial(ByRef ObsFreqArrey As Object, NumCase As Integer, ByRef dMean As Double, ByRef BinomP As Double, ByRef ExpF() As Double, ByRef OutN As Integer, Optional ByRef Variance01 As Double = 0)
    Dim Pj() As Double
    Dim Phi As Double
        'calculates binomial distribution with provided Mean, Variance and total Phi

        Dim index1, index2, Ind_Start, Ind_End As Integer
        Dim Lj() As Object
        Dim sumj As Double

        ReDim Lj(NumCase - 1)
        ReDim Pj(NumCase + 20)

        For index1 = 0 To NumCase - 1
            Lj(index1) = index1
        Next index1

        If Variance01 = 1 Then
            dMean = mStatDescriptive.AMeanWt(Lj, NumCase, ObsFreqArrey, Phi)
        Else
            Variance01 = mStatDescriptive.VarWt(Lj, NumCase, ObsFreqArrey, dMean, Phi)
        End If

        ' Phi serves both as the trial count n in p = mean / n and as the multiplier for expected
        ' counts. A mean of 1.5 with Phi = 30 gives p = 0.05. A mean equal to Phi makes Q zero,
        ' and the recurrence then divides by zero.
        BinomP = dMean / Phi
        Dim Q As Double

        Q = 1 - BinomP

        index1 = 0
        ' P(0) = q^n, about 0.2146 for n = 30 and p = 0.05.
        Pj(index1) = Q ^ Phi
        ExpF(index1) = Phi * Pj(index1)


        Do
            index1 = index1 + 1
            ' P(j) = P(j - 1) * (n - j + 1) / j * p / q; continuing the example, P(1) is about
            ' 0.3389.
            Pj(index1) = (Phi + 1 - index1) * BinomP * Pj(index1 - 1) / (index1 * Q)
            ExpF(index1) = Phi * Pj(index1)
        Loop Until Phi * Pj(index1) < 0.0001

        index2 = index1
        For index1 = index2 To 0 Step -1
            If ExpF(index1) > 1 Or index1 < 3 Then
                Exit For
            End If
        Next index1

        Ind_Start = index1
        Ind_End = index2
        For index1 = Ind_Start To Ind_End
            sumj = sumj + Pj(index1)
        Next index1
        Pj(Ind_Start) = sumj

        index1 = Ind_Start
        sumj = 0
        For index2 = 0 To index1
            sumj = sumj + Pj(index2)
        Next index2
        ExpF(index1) = Pj(index1) * Phi
        For index2 = index1 + 1 To NumCase - 1
            ObsFreqArrey(index1) = ObsFreqArrey(index1) + ObsFreqArrey(index2)
        Next index2

        OutN = index1 + 1

    End Sub

    Function Trinomial(N As Integer, P1 As Double, P2 As Double,
    P3 As Double) As Boolean

        Trinomial = True
    End Function

    ''' <summary>
    ''' Expected information content in bits over every way N items split among four states with
    ''' probabilities P1 to p4. Each split M1 + M2 + M + M4 = N adds its multinomial probability
    ''' times 2 - H, where H = log2 N - sum of Mi log2 Mi / N is that split's entropy. N must be at
    ''' least 2. For N = 2 and all probabilities 0.25, four splits score 2 at 0.0625 and six score 1
    ''' at 0.125, for a total of 1.25.
    ''' </summary>
    Function TetraNomialIC(N As Integer, P1 As Double, p2 As Double,
    p3 As Double, p4 As Double) As Double
        'sites
        Dim Factor(N) As Double
        Dim Factlg As Double

        'number of identical sites from 0 to N
        Dim j As Integer
        Dim CoefIC, SumIC01 As Double
        'number of identical sites from 0 to N at site (N - MM - NN).
        Dim M1, M2, M, M4 As Integer
        Dim Coef As Double
        Dim Sum27, Sum29 As Double
        Dim Sum33, Sum33lg As Double
        Dim P(N) As Double
        ' Factor(j) holds j! and P(j) holds log2 j. P(0) and P(1) stay 0, so empty and single
        ' states add nothing.
        Factor(0) = 1
        Factor(1) = 1
        Factor(2) = 2
        P(2) = 1
        Factlg = Math.Log(2)
        For j = 3 To N
            Factor(j) = mMathStat.Factorial(j)
            P(j) = Math.Log(j) / Factlg
        Next j
        CoefIC = mMathStat.Factorial(N)
        SumIC01 = Math.Log(N) / Factlg

        Sum29 = 0
        For M1 = 0 To N
            For M2 = 0 To N - M1
                For M = 0 To N - M1 - M2
                    M4 = N - M1 - M2 - M
                    ' The loops visit every composition of N into four parts, so run time grows
                    ' with the cube of N.
                    Coef = CoefIC / (Factor(M1) * Factor(M2) * Factor(M) * Factor(M4))
                    Sum27 = Coef * P1 ^ M1 * p2 ^ M2 * p3 ^ M * p4 ^ M4
                    Sum33lg = IIf(M1 > 0, M1 * P(M1), 0) + IIf(M2 > 0, M2 * P(M2), 0) + IIf(M > 0, M * P(M), 0) + IIf(M4 > 0, M4 * P(M4), 0)
                    Sum33 = 2 + Sum33lg / N - SumIC01
                    Sum29 = Sum29 + Sum27 * Sum33
                Next M
            Next M2
        Next M1

        TetraNomialIC = Sum29

    End Function


    Function RandNum(ByRef UpperBound As Integer, ByRef LowerBound As Integer) As Integer
    '//Version 1.02  Feb 14, 1996
    '//UpperBound = the E of the random interval
    '//LowerBound = the beginning of the random interval
    Dim Tmp1, Rnd1 As Integer

        ' Rnd lies in [0, 1), so the result runs from LowerBound to UpperBound inclusive; 1 and 6
        ' give 1 to 6.
        Tmp1 = UpperBound - LowerBound + 1
        Rnd1 = Int(Tmp1 * Rnd() + LowerBound)
        RandNum = Rnd1
    End Function

    Function RndBin(NumTrial As Integer, P As Double) As Integer
    '//Version 2.0  June 18, 1995
    '//Revision Date 2.1 March 16, 1996
    '//NumTrial = Total number of trials or additions
    '//P = Probabiily of success in a trial
    '
    Dim I, Ncount As Integer
    Ncount = 0
        Randomize()
        ' Counts draws at or below P, which gives a binomial count over NumTrial trials. Randomize
        ' reseeds from the system timer on every call.
        For I = 1 To NumTrial
            If Rnd(1) <= P Then Ncount = Ncount + 1
        Next I
        RndBin = Ncount
    End Function

    Function RndPsn(Lambda As Double) As Short
    '//Version 2.0  June 18, 1995
    '//Lambda = Mean or average number of times an event occurs in a unit interval
    '//RndPsn = Num distributed in the Poisson distribution with mean Lambda
    Dim Ncount As Short
    Dim Dens, Probrv As Double

        ' Multiplies uniforms until the product falls below exp(-Lambda); the number of factors
        ' after the first is Poisson with mean Lambda. The count is a Short, so it must stay under
        ' 32768.
        Ncount = 0
        Randomize()
        Probrv = Rnd(1)
        Dens = Math.Exp(-Lambda)
        Do While Probrv >= Dens
            Probrv = Probrv * Rnd(1)
            Ncount = Ncount + 1
        Loop
        RndPsn = Ncount
    End Function

    Sub RndNrm(ByRef RndNrm1 As Object, ByRef RndNrm2 As Object)
    '//This function returns values from a normal distribution with a mean of 0
    '//and a standard deviation of 1.  To obtain other normal distributions
    '//with a mean of mu and a standard deviation of sigma, simply multiply the
    '//result from RndNrm by sigma and add mu.
    '//RndNrm1 = The first independent value obtained from the normal
    '//           distribution.                         (double)
    '//RndNrm2 = The second independent value obtained from the normal
    '//           distribution.                         (double)
    'procedure returns 2 values from a normal distribution
        Dim V1 As Double
        Dim V2, Adiff As Double
        Dim Temp As Double
        Randomize()
        ' Polar method: a point uniform inside the unit circle is scaled by sqrt(-2 ln s / s),
        ' giving two independent standard normals per call.
        Do
            V1 = 2 * Rnd(1) - 1
            V2 = 2 * Rnd(1) - 1
            Adiff = V1 * V1 + V2 * V2
        Loop Until Adiff < 1

        Temp = Math.Sqrt(-2 * Math.Log(Adiff) / Adiff)
        RndNrm1 = V1 * Temp
        RndNrm2 = V2 * Temp
    End Sub
    '
    Function RndExp(ByRef Beta As Double) As Double
    '//RndExp = The exponentially distributed random number.  (double)
    'Lambda = Rate at which events happen per unit time
    'Beta = Mean time between events
    'Variance = Beta ^ 2
    'Skewness = 2
    'Kurtosis = 6
    'Density function: f(t) = Lambda * Exp(-Lambda * t)
    'DistFunc = Probability that time to the first event happens before T.
    '         = Lambda * Integral from 0 to 1 { Exp(-Lambda * T) } dT
    '         = -Exp(-Lambda * t) from 0 to 1 = 1 - Exp(-Lambda * T)
        Randomize()
        ' -ln U times Beta is exponential with mean Beta; U = 0.5 and Beta = 2 give about 1.386.
        RndExp = -Math.Log(Rnd(1)) * Beta
    End Function
    '
    '
    Public Sub DunnettQProb(Q As Double, DF As Integer, k As Integer, _
    ByRef QMat(,,) As Double, ByRef DFArray() As Integer, ByRef pArray() As Double, _
    ByRef KArray() As Integer, NumDF As Integer, NumP As Integer, NumK As Integer, ByRef P As Double)
    '//The function is to calculate the probability that the range of a set of k
    'observations from different treatments but with a common variation estimate
    'having v degrees of freedom.
    '//The probability values come from a table of critical values.
    '  Two arrays are used for q and DF corresponding to p
    '  values for dunnett's test.
    '
    Static bMessage As Boolean

    ' Static keeps bMessage for the program's lifetime, so the k > 20 notice appears once.
    Dim a As Object

    Dim i, j, DFSmall, KSmall, KBig, DFBig As Integer
    Dim Find1, Find3 As Boolean

        '//For k > 20, choose the row (essentially q = infinite)
        'from the DFMat table that corresponds to a probability of .009
        '
        ReDim a(NumP - 1)
        If k > 20 Then
            If Not bMessage Then
                MsgBox("Probability in the out put is approximate for k > 20.", MsgBoxStyle.Information)
                KSmall = 20
                KBig = k
                bMessage = True
            End If
        Else

            ' KArray is ascending, so the scan leaves KSmall and KBig on the entries either side
            ' of an unlisted k.
            For i = 0 To NumK - 1
                If k = KArray(i) Then
                    Find3 = True
                    Exit For
                End If
                If k > KArray(i) Then
                    KSmall = KArray(i)
                Else
                    KBig = KArray(i)
                    Exit For
                End If
            Next i
        End If
        '
        If DF > 10000 Then
            ' DF above 10000 is clamped to the last table row.
            DF = 10000
        Else
            '//Try to find DF in the table
            For i = 0 To NumDF - 1
                If DF = DFArray(i) Then
                    Find1 = True
                    Exit For
                End If
                If DF > DFArray(i) Then
                    DFSmall = DFArray(i)
                Else
                    DFBig = DFArray(i)
                    Exit For
                End If
            Next i
        End If

        'If the upper 1% value for k is greater than q, then teh probability is
        'less than 1/2 of .01.
        If Find1 Then
            If Find3 Then
                For j = 0 To NumP - 1
                    a(j) = QMat(Array.IndexOf(DFArray, DF), j, Array.IndexOf(KArray, k))
                Next j

                If Q > a(0) Then
                    P = 0.009
                    Exit Sub
                End If
                If Q < a(NumP - 1) Then
                    P = 0.21
                    Exit Sub
                End If

                P = mXuInterpol.IntPol71(a, pArray, NumP, Q)
            End If
        End If


    End Sub
    '
    Sub ReadqMat(ByRef dynQMat(,,) As Double, ByRef DFArray() As Integer, ByRef pArray() As Double, _
    ByRef KArray() As Integer, ByRef NumDF As Integer, ByRef NumP As Integer, ByRef NumK As Integer, OneTail As Boolean)
        Dim K, I, N, J As Integer
        Dim Tmp1 As Object

        ' The table has a fixed shape: 18 DF rows, 4 probability levels as in pArray, and 14 k
        ' values as in KArray. Each literal therefore holds 18 * 4 * 14 = 1008 numbers.
        NumDF = 18
        NumK = 14
        NumP = 4

        ReDim dynQMat(NumDF - 1, NumP - 1, NumK - 1)
        KArray = {2, 3, 4, 5, 6, 7, 8, 9, 10, 12, 14, 16, 18, 20}
        DFArray = {2, 3, 4, 5, 6, 7, 8, 9, 10, 12, 16, 20, 24, 30, 40, 60, 120, 10000}

        pArray = New Double(3) {0.01, 0.05, 0.1, 0.2}

        '//K = treatments DF = error degrees of freedom
        If OneTail Then    'one-tail
            Tmp1 = New Double() {8.88, 10, 10.9, 11.5, 12, 12.5, 12.9, 13.2, 13.5, 14, 14.4, 14.7, 15.1, 15.3,
                3.8, 4.34, 4.71, 5, 5.24, 5.43, 5.6, 5.75, 5.88, 6.11, 6.29, 6.45, 6.59, 6.72,
                2.54, 2.92, 3.2, 3.4, 3.57, 3.71, 3.83, 3.94, 4.03, 4.19, 4.32, 4.44, 4.54, 4.62,
                1.57, 1.85, 2.05, 2.21, 2.33, 2.43, 2.52, 2.59, 2.66, 2.77, 2.87, 2.95, 3.02, 3.08,
                5.48, 6.04, 6.44, 6.74, 6.99, 7.2, 7.38, 7.53, 7.67, 7.91, 8.11, 8.28, 8.43, 8.56,
                2.94, 3.28, 3.52, 3.7, 3.85, 3.97, 4.08, 4.17, 4.25, 4.39, 4.51, 4.61, 4.7, 4.78,
                2.13, 2.41, 2.61, 2.76, 2.87, 2.97, 3.06, 3.13, 3.2, 3.31, 3.41, 3.49, 3.56, 3.62,
                1.41, 1.65, 1.81, 1.94, 2.03, 2.12, 2.19, 2.25, 2.3, 2.39, 2.47, 2.53, 2.59, 2.64,
                4.41, 4.8, 5.07, 5.28, 5.45, 5.59, 5.72, 5.82, 5.92, 6.08, 6.22, 6.34, 6.44, 6.53,
                2.61, 2.88, 3.08, 3.22, 3.34, 3.44, 3.52, 3.59, 3.66, 3.77, 3.86, 3.94, 4.01, 4.07,
                1.96, 2.2, 2.37, 2.5, 2.6, 2.68, 2.75, 2.82, 2.87, 2.97, 3.05, 3.11, 3.17, 3.22,
                1.34, 1.56, 1.71, 1.82, 1.91, 1.98, 2.04, 2.1, 2.15, 2.23, 2.3, 2.35, 2.4, 2.45,
                3.9, 4.21, 4.43, 4.6, 4.73, 4.85, 4.94, 5.03, 5.11, 5.24, 5.34, 5.44, 5.52, 5.59,
                2.44, 2.68, 2.85, 2.98, 3.08, 3.16, 3.24, 3.3, 3.36, 3.45, 3.53, 3.6, 3.66, 3.71,
                1.87, 2.09, 2.24, 2.36, 2.45, 2.53, 2.59, 2.65, 2.7, 2.78, 2.86, 2.92, 2.97, 3.02,
                1.3, 1.51, 1.65, 1.76, 1.84, 1.91, 1.97, 2.02, 2.06, 2.14, 2.2, 2.26, 2.3, 2.34,
                3.61, 3.88, 4.06, 4.21, 4.32, 4.42, 4.51, 4.58, 4.64, 4.76, 4.85, 4.93, 5, 5.06,
                2.34, 2.56, 2.71, 2.83, 2.92, 3, 3.06, 3.12, 3.17, 3.26, 3.33, 3.4, 3.45, 3.5,
                1.82, 2.02, 2.17, 2.27, 2.36, 2.43, 2.49, 2.54, 2.59, 2.67, 2.74, 2.79, 2.84, 2.89,
                1.28, 1.48, 1.61, 1.71, 1.79, 1.86, 1.92, 1.97, 2.01, 2.08, 2.14, 2.19, 2.24, 2.28,
                3.42, 3.66, 3.83, 3.96, 4.06, 4.15, 4.22, 4.29, 4.35, 4.45, 4.53, 4.6, 4.67, 4.72,
                2.27, 2.48, 2.62, 2.73, 2.81, 2.89, 2.95, 3, 3.05, 3.13, 3.2, 3.26, 3.31, 3.36,
                1.78, 1.98, 2.11, 2.22, 2.3, 2.37, 2.42, 2.47, 2.52, 2.59, 2.66, 2.71, 2.76, 2.8,
                1.26, 1.46, 1.59, 1.69, 1.76, 1.83, 1.88, 1.93, 1.97, 2.04, 2.1, 2.15, 2.19, 2.23,
                3.29, 3.51, 3.66, 3.78, 3.88, 3.96, 4.03, 4.09, 4.14, 4.23, 4.31, 4.38, 4.43, 4.49,
                2.22, 2.42, 2.55, 2.66, 2.74, 2.81, 2.87, 2.92, 2.96, 3.04, 3.11, 3.16, 3.21, 3.25,
                1.75, 1.94, 2.08, 2.17, 2.25, 2.32, 2.38, 2.42, 2.47, 2.54, 2.6, 2.65, 2.7, 2.74,
                1.25, 1.44, 1.57, 1.67, 1.74, 1.81, 1.86, 1.9, 1.95, 2.01, 2.07, 2.12, 2.16, 2.2,
                3.19, 3.4, 3.54, 3.66, 3.75, 3.82, 3.89, 3.94, 3.99, 4.08, 4.15, 4.21, 4.26, 4.31,
                2.18, 2.37, 2.5, 2.6, 2.68, 2.75, 2.81, 2.86, 2.9, 2.97, 3.04, 3.09, 3.14, 3.18,
                1.73, 1.92, 2.05, 2.14, 2.22, 2.28, 2.34, 2.39, 2.43, 2.5, 2.56, 2.61, 2.65, 2.69,
                1.24, 1.43, 1.56, 1.65, 1.73, 1.79, 1.84, 1.89, 1.93, 1.99, 2.05, 2.1, 2.14, 2.17,
                3.11, 3.31, 3.45, 3.56, 3.64, 3.72, 3.78, 3.83, 3.88, 3.96, 4.03, 4.08, 4.14, 4.18,
                2.15, 2.34, 2.47, 2.56, 2.64, 2.7, 2.76, 2.81, 2.85, 2.92, 2.98, 3.03, 3.08, 3.12,
                1.71, 1.9, 2.02, 2.12, 2.19, 2.26, 2.31, 2.35, 2.4, 2.46, 2.52, 2.57, 2.61, 2.65,
                1.23, 1.42, 1.55, 1.64, 1.71, 1.77, 1.83, 1.87, 1.91, 1.98, 2.03, 2.08, 2.12, 2.15,
                3.01, 3.19, 3.32, 3.42, 3.5, 3.56, 3.62, 3.67, 3.71, 3.79, 3.85, 3.91, 3.95, 3.99,
                2.11, 2.29, 2.41, 2.5, 2.58, 2.64, 2.69, 2.74, 2.78, 2.84, 2.9, 2.95, 2.99, 3.03,
                1.69, 1.87, 1.99, 2.08, 2.16, 2.22, 2.27, 2.31, 2.35, 2.42, 2.47, 2.52, 2.56, 2.6,
                1.22, 1.41, 1.53, 1.62, 1.69, 1.75, 1.8, 1.85, 1.89, 1.95, 2.01, 2.05, 2.09, 2.13,
                2.88, 3.05, 3.17, 3.26, 3.33, 3.39, 3.44, 3.48, 3.52, 3.59, 3.65, 3.7, 3.74, 3.78,
                2.06, 2.23, 2.34, 2.43, 2.5, 2.56, 2.61, 2.65, 2.69, 2.75, 2.81, 2.85, 2.89, 2.93,
                1.66, 1.83, 1.95, 2.04, 2.11, 2.17, 2.22, 2.26, 2.3, 2.36, 2.41, 2.46, 2.5, 2.53,
                1.21, 1.39, 1.51, 1.6, 1.67, 1.73, 1.78, 1.82, 1.86, 1.92, 1.97, 2.02, 2.06, 2.09,
                2.81, 2.97, 3.08, 3.17, 3.23, 3.29, 3.34, 3.38, 3.42, 3.48, 3.53, 3.58, 3.62, 3.65,
                2.03, 2.19, 2.3, 2.39, 2.46, 2.51, 2.56, 2.6, 2.64, 2.7, 2.75, 2.8, 2.83, 2.87,
                1.64, 1.81, 1.93, 2.01, 2.08, 2.14, 2.19, 2.23, 2.26, 2.33, 2.38, 2.42, 2.46, 2.49,
                1.2, 1.38, 1.5, 1.59, 1.65, 1.71, 1.76, 1.8, 1.84, 1.9, 1.95, 2, 2.04, 2.07,
                2.77, 2.92, 3.03, 3.11, 3.17, 3.22, 3.27, 3.31, 3.35, 3.41, 3.46, 3.5, 3.54, 3.57,
                2.01, 2.17, 2.28, 2.36, 2.43, 2.48, 2.53, 2.57, 2.6, 2.66, 2.72, 2.76, 2.8, 2.83,
                1.63, 1.8, 1.91, 2, 2.06, 2.12, 2.17, 2.21, 2.24, 2.3, 2.35, 2.4, 2.43, 2.47,
                1.19, 1.37, 1.49, 1.58, 1.65, 1.7, 1.75, 1.79, 1.83, 1.89, 1.94, 1.99, 2.02, 2.06,
                2.72, 2.87, 2.97, 3.05, 3.11, 3.16, 3.21, 3.25, 3.28, 3.34, 3.39, 3.43, 3.46, 3.5,
                1.99, 2.15, 2.25, 2.34, 2.4, 2.45, 2.5, 2.54, 2.57, 2.63, 2.68, 2.72, 2.76, 2.79,
                1.62, 1.79, 1.9, 1.98, 2.05, 2.1, 2.15, 2.19, 2.22, 2.28, 2.33, 2.37, 2.41, 2.44,
                1.19, 1.36, 1.48, 1.57, 1.64, 1.69, 1.74, 1.78, 1.82, 1.88, 1.93, 1.97, 2.01, 2.04,
                2.68, 2.82, 2.92, 2.99, 3.05, 3.1, 3.14, 3.18, 3.21, 3.27, 3.32, 3.36, 3.39, 3.42,
                1.97, 2.13, 2.23, 2.31, 2.37, 2.42, 2.47, 2.51, 2.54, 2.6, 2.65, 2.69, 2.72, 2.75,
                1.61, 1.77, 1.88, 1.96, 2.03, 2.08, 2.13, 2.17, 2.2, 2.26, 2.31, 2.35, 2.39, 2.42,
                1.18, 1.36, 1.47, 1.56, 1.63, 1.68, 1.73, 1.77, 1.81, 1.87, 1.92, 1.96, 2, 2.03,
                2.64, 2.78, 2.87, 2.94, 3, 3.04, 3.08, 3.12, 3.15, 3.2, 3.25, 3.29, 3.32, 3.35,
                1.95, 2.1, 2.21, 2.28, 2.34, 2.4, 2.44, 2.48, 2.51, 2.57, 2.61, 2.65, 2.69, 2.72,
                1.6, 1.76, 1.87, 1.95, 2.01, 2.06, 2.11, 2.15, 2.18, 2.24, 2.29, 2.33, 2.36, 2.39,
                1.18, 1.35, 1.47, 1.55, 1.62, 1.67, 1.72, 1.76, 1.8, 1.86, 1.91, 1.95, 1.98, 2.02,
                2.6, 2.73, 2.82, 2.89, 2.94, 2.99, 3.02, 3.06, 3.09, 3.14, 3.18, 3.22, 3.25, 3.28,
                1.93, 2.08, 2.18, 2.26, 2.32, 2.37, 2.41, 2.45, 2.48, 2.53, 2.58, 2.62, 2.65, 2.68,
                1.59, 1.75, 1.85, 1.93, 1.99, 2.05, 2.09, 2.13, 2.16, 2.22, 2.27, 2.31, 2.34, 2.37,
                1.17, 1.35, 1.46, 1.54, 1.61, 1.66, 1.71, 1.75, 1.79, 1.84, 1.89, 1.93, 1.97, 2,
                2.56, 2.68, 2.77, 2.84, 2.89, 2.93, 2.97, 3, 3.03, 3.08, 3.12, 3.15, 3.18, 3.21,
                1.92, 2.06, 2.16, 2.23, 2.29, 2.34, 2.38, 2.42, 2.45, 2.5, 2.55, 2.58, 2.62, 2.64,
                1.58, 1.73, 1.84, 1.92, 1.98, 2.03, 2.07, 2.11, 2.14, 2.2, 2.24, 2.28, 2.32, 2.35,
                1.17, 1.34, 1.45, 1.54, 1.6, 1.65, 1.7, 1.74, 1.77, 1.83, 1.88, 1.92, 1.96, 1.99}
        Else    'two-tail
            Tmp1 = New Double() {12.4, 13.8, 14.8, 15.6, 16.2, 16.7, 17.1, 17.5, 17.8, 18.4, 18.9, 19.2, 19.6, 19.9,
                5.42, 6.06, 6.51, 6.85, 7.12, 7.35, 7.54, 7.71, 7.85, 8.1, 8.31, 8.49, 8.64, 8.77,
                3.72, 4.18, 4.5, 4.74, 4.93, 5.09, 5.23, 5.34, 5.45, 5.62, 5.77, 5.89, 6, 6.09,
                2.47, 2.8, 3.03, 3.2, 3.33, 3.44, 3.54, 3.62, 3.7, 3.82, 3.92, 4.01, 4.08, 4.15,
                6.97, 7.64, 8.1, 8.46, 8.75, 8.98, 9.19, 9.37, 9.52, 9.79, 10.02, 10.21, 10.37, 10.52,
                3.87, 4.26, 4.54, 4.75, 4.92, 5.06, 5.18, 5.28, 5.37, 5.53, 5.66, 5.77, 5.87, 5.95,
                2.91, 3.23, 3.45, 3.62, 3.75, 3.87, 3.96, 4.04, 4.12, 4.24, 4.34, 4.43, 4.51, 4.58,
                2.1, 2.36, 2.54, 2.68, 2.78, 2.87, 2.95, 3.01, 3.07, 3.17, 3.25, 3.32, 3.38, 3.43,
                5.36, 5.81, 6.12, 6.36, 6.55, 6.72, 6.85, 6.98, 7.08, 7.27, 7.42, 7.55, 7.66, 7.77,
                3.31, 3.62, 3.83, 3.99, 4.13, 4.23, 4.33, 4.41, 4.48, 4.6, 4.71, 4.79, 4.87, 4.94,
                2.6, 2.86, 3.05, 3.18, 3.3, 3.39, 3.47, 3.54, 3.6, 3.7, 3.79, 3.86, 3.92, 3.98,
                1.95, 2.18, 2.34, 2.45, 2.55, 2.63, 2.69, 2.75, 2.8, 2.89, 2.96, 3.02, 3.08, 3.12,
                4.63, 4.97, 5.22, 5.41, 5.56, 5.68, 5.79, 5.89, 5.97, 6.12, 6.24, 6.34, 6.43, 6.51,
                3.03, 3.29, 3.48, 3.62, 3.73, 3.82, 3.9, 3.97, 4.03, 4.14, 4.23, 4.3, 4.37, 4.42,
                2.43, 2.67, 2.83, 2.96, 3.05, 3.14, 3.21, 3.27, 3.32, 3.41, 3.49, 3.56, 3.61, 3.66,
                1.86, 2.08, 2.22, 2.33, 2.42, 2.49, 2.56, 2.61, 2.66, 2.74, 2.8, 2.86, 2.91, 2.95,
                4.21, 4.51, 4.71, 4.87, 5, 5.1, 5.2, 5.28, 5.35, 5.47, 5.57, 5.66, 5.74, 5.8,
                2.86, 3.1, 3.26, 3.39, 3.49, 3.57, 3.64, 3.71, 3.76, 3.86, 3.94, 4, 4.06, 4.11,
                2.33, 2.55, 2.7, 2.81, 2.91, 2.98, 3.05, 3.1, 3.15, 3.24, 3.31, 3.37, 3.42, 3.47,
                1.81, 2.01, 2.15, 2.26, 2.34, 2.41, 2.47, 2.52, 2.56, 2.64, 2.7, 2.76, 2.8, 2.85,
                3.95, 4.21, 4.39, 4.53, 4.64, 4.74, 4.82, 4.89, 4.95, 5.06, 5.15, 5.23, 5.29, 5.35,
                2.75, 2.97, 3.12, 3.24, 3.33, 3.41, 3.47, 3.53, 3.58, 3.67, 3.74, 3.81, 3.86, 3.91,
                2.26, 2.47, 2.61, 2.72, 2.81, 2.88, 2.94, 2.99, 3.04, 3.12, 3.19, 3.24, 3.29, 3.34,
                1.77, 1.97, 2.1, 2.2, 2.28, 2.35, 2.41, 2.46, 2.5, 2.57, 2.63, 2.68, 2.73, 2.77,
                3.77, 4, 4.17, 4.29, 4.4, 4.48, 4.56, 4.62, 4.68, 4.78, 4.86, 4.93, 4.99, 5.05,
                2.67, 2.88, 3.02, 3.13, 3.22, 3.29, 3.35, 3.41, 3.46, 3.54, 3.61, 3.67, 3.72, 3.76,
                2.22, 2.41, 2.55, 2.65, 2.73, 2.8, 2.86, 2.91, 2.96, 3.03, 3.1, 3.15, 3.2, 3.24,
                1.75, 1.94, 2.07, 2.16, 2.24, 2.31, 2.36, 2.41, 2.45, 2.52, 2.58, 2.63, 2.68, 2.71,
                3.63, 3.85, 4.01, 4.12, 4.22, 4.3, 4.37, 4.43, 4.48, 4.57, 4.65, 4.71, 4.77, 4.82,
                2.61, 2.81, 2.95, 3.05, 3.14, 3.2, 3.26, 3.32, 3.36, 3.44, 3.51, 3.56, 3.61, 3.65,
                2.18, 2.37, 2.5, 2.6, 2.68, 2.74, 2.8, 2.85, 2.89, 2.97, 3.03, 3.08, 3.13, 3.17,
                1.73, 1.91, 2.04, 2.14, 2.21, 2.27, 2.33, 2.37, 2.41, 2.48, 2.54, 2.59, 2.63, 2.67,
                3.53, 3.74, 3.88, 3.99, 4.08, 4.16, 4.22, 4.28, 4.33, 4.42, 4.49, 4.55, 4.6, 4.65,
                2.57, 2.76, 2.89, 2.99, 3.07, 3.14, 3.19, 3.24, 3.29, 3.36, 3.43, 3.48, 3.53, 3.57,
                2.15, 2.34, 2.46, 2.56, 2.64, 2.7, 2.75, 2.8, 2.84, 2.92, 2.98, 3.03, 3.07, 3.11,
                1.71, 1.89, 2.02, 2.11, 2.19, 2.25, 2.3, 2.35, 2.39, 2.45, 2.51, 2.56, 2.6, 2.64,
                3.39, 3.58, 3.71, 3.81, 3.89, 3.96, 4.02, 4.07, 4.12, 4.19, 4.26, 4.32, 4.36, 4.41,
                2.5, 2.68, 2.81, 2.9, 2.98, 3.04, 3.09, 3.14, 3.18, 3.25, 3.31, 3.36, 3.41, 3.45,
                2.11, 2.29, 2.41, 2.5, 2.57, 2.63, 2.69, 2.73, 2.77, 2.84, 2.9, 2.95, 2.99, 3.03,
                1.69, 1.87, 1.99, 2.08, 2.15, 2.21, 2.26, 2.3, 2.34, 2.41, 2.46, 2.51, 2.55, 2.59,
                3.22, 3.39, 3.51, 3.6, 3.67, 3.73, 3.78, 3.83, 3.87, 3.94, 4, 4.05, 4.09, 4.13,
                2.42, 2.59, 2.71, 2.8, 2.87, 2.92, 2.97, 3.02, 3.06, 3.12, 3.18, 3.22, 3.26, 3.3,
                2.06, 2.23, 2.34, 2.43, 2.5, 2.56, 2.61, 2.65, 2.69, 2.75, 2.8, 2.85, 2.89, 2.93,
                1.66, 1.83, 1.95, 2.04, 2.11, 2.16, 2.21, 2.25, 2.29, 2.36, 2.41, 2.45, 2.49, 2.53,
                3.13, 3.29, 3.4, 3.48, 3.55, 3.6, 3.65, 3.69, 3.73, 3.8, 3.85, 3.9, 3.94, 3.97,
                2.38, 2.54, 2.65, 2.73, 2.8, 2.86, 2.9, 2.95, 2.98, 3.05, 3.1, 3.14, 3.18, 3.22,
                2.03, 2.19, 2.3, 2.39, 2.46, 2.51, 2.56, 2.6, 2.64, 2.7, 2.75, 2.79, 2.83, 2.87,
                1.64, 1.81, 1.93, 2.01, 2.08, 2.14, 2.18, 2.22, 2.26, 2.32, 2.37, 2.42, 2.46, 2.49,
                3.07, 3.22, 3.32, 3.4, 3.47, 3.52, 3.57, 3.61, 3.64, 3.7, 3.76, 3.8, 3.84, 3.87,
                2.35, 2.51, 2.61, 2.7, 2.76, 2.81, 2.86, 2.9, 2.94, 3, 3.05, 3.09, 3.13, 3.16,
                2.01, 2.17, 2.28, 2.36, 2.43, 2.48, 2.53, 2.57, 2.6, 2.66, 2.71, 2.76, 2.79, 2.83,
                1.63, 1.8, 1.91, 1.99, 2.06, 2.12, 2.16, 2.2, 2.24, 2.3, 2.35, 2.39, 2.43, 2.47,
                3.01, 3.15, 3.25, 3.33, 3.39, 3.44, 3.49, 3.52, 3.56, 3.62, 3.66, 3.71, 3.74, 3.77,
                2.32, 2.47, 2.58, 2.66, 2.72, 2.77, 2.82, 2.86, 2.89, 2.95, 3, 3.04, 3.08, 3.11,
                1.99, 2.15, 2.25, 2.33, 2.4, 2.45, 2.5, 2.54, 2.57, 2.63, 2.68, 2.72, 2.76, 2.79,
                1.62, 1.78, 1.9, 1.98, 2.04, 2.1, 2.15, 2.19, 2.22, 2.28, 2.33, 2.37, 2.41, 2.44,
                2.95, 3.09, 3.19, 3.26, 3.32, 3.37, 3.41, 3.44, 3.48, 3.53, 3.58, 3.62, 3.65, 3.68,
                2.29, 2.44, 2.54, 2.62, 2.68, 2.73, 2.77, 2.81, 2.85, 2.9, 2.95, 2.99, 3.02, 3.05,
                1.97, 2.13, 2.23, 2.31, 2.37, 2.42, 2.47, 2.51, 2.54, 2.6, 2.65, 2.69, 2.72, 2.75,
                1.61, 1.77, 1.88, 1.96, 2.03, 2.08, 2.13, 2.17, 2.2, 2.26, 2.31, 2.35, 2.39, 2.42,
                2.9, 3.03, 3.12, 3.19, 3.25, 3.29, 3.33, 3.37, 3.4, 3.45, 3.49, 3.53, 3.56, 3.59,
                2.27, 2.41, 2.51, 2.58, 2.64, 2.69, 2.73, 2.77, 2.8, 2.86, 2.9, 2.94, 2.97, 3,
                1.95, 2.1, 2.21, 2.28, 2.34, 2.4, 2.44, 2.48, 2.51, 2.57, 2.61, 2.65, 2.69, 2.72,
                1.6, 1.76, 1.87, 1.95, 2.01, 2.06, 2.11, 2.15, 2.18, 2.24, 2.29, 2.33, 2.36, 2.39,
                2.85, 2.97, 3.06, 3.12, 3.18, 3.22, 3.26, 3.29, 3.32, 3.37, 3.41, 3.45, 3.48, 3.5,
                2.24, 2.38, 2.47, 2.55, 2.6, 2.65, 2.69, 2.73, 2.76, 2.81, 2.86, 2.89, 2.93, 2.95,
                1.93, 2.08, 2.18, 2.26, 2.32, 2.37, 2.41, 2.45, 2.48, 2.53, 2.58, 2.62, 2.65, 2.68,
                1.59, 1.75, 1.85, 1.93, 1.99, 2.05, 2.09, 2.13, 2.16, 2.22, 2.27, 2.3, 2.34, 2.37,
                2.79, 2.92, 3, 3.06, 3.11, 3.15, 3.19, 3.22, 3.25, 3.29, 3.33, 3.37, 3.4, 3.42,
                2.21, 2.35, 2.44, 2.51, 2.57, 2.61, 2.65, 2.69, 2.72, 2.77, 2.81, 2.85, 2.88, 2.91,
                1.92, 2.06, 2.16, 2.23, 2.29, 2.34, 2.38, 2.42, 2.45, 2.5, 2.55, 2.58, 2.62, 2.64,
                1.58, 1.73, 1.84, 1.92, 1.98, 2.03, 2.07, 2.11, 2.14, 2.2, 2.24, 2.28, 2.32, 2.35}
        End If

        ' Tmp1 is read DF first, then probability, then k, so element (I, J, K) is Tmp1((I * 4 +
        ' J) * 14 + K). Each printed line of 14 values is one probability level for one DF, and
        ' dynQMat(1, 0, 0) is Tmp1(56). Adding a DF or k value means inserting numbers at those
        ' positions.
        N = 0
        For I = 0 To NumDF - 1
            For J = 0 To NumP - 1
                For K = 0 To NumK - 1
                    dynQMat(I, J, K) = Tmp1(N)
                    N = N + 1
                Next K
            Next J
        Next I
    End Sub
    '
    Function GetAlpha(ByRef DistStepArray() As Double, lSeqLen As Integer) As Double
    Dim lLnLSum As Double
    Dim I As Integer
    Dim tempA As Double
    Dim AlfaLow_01 As Double
    Dim AlfaLow_05 As Double
    Dim AlfaLow_09 As Double
    Dim Mean As Double
    Dim Variance As Double
    Dim tmp2 As Double
    Dim Const01 As Double
    Dim Const05 As Double
    Dim Const09 As Double
    Dim LnCoef01 As Double
    Dim LnCoef05 As Double
    Dim LnCoef09 As Double
    Dim LnAlfa01 As Double
    Dim LnAlfa05 As Double
    Dim LnAlfa09 As Double
    Dim LnGammaAlpha_01 As Double

        ' Maximum-likelihood estimate of the negative binomial shape a for the non-negative counts
        ' DistStepArray(0 .. lSeqLen - 1). Each count x adds ln Gamma(x + a) - ln Gamma(x + 1) -
        ' ln Gamma(a) + a ln(a / (a + m)) + x ln(m / (a + m)), with m the sample mean. When the
        ' variance does not exceed the mean, mean^2 / variance is returned without a search.
        Mean = mStatDescriptive.AMean(DistStepArray, lSeqLen)
        Variance = mStatDescriptive.Var(DistStepArray, lSeqLen)
        If Variance > Mean Then
            tmp2 = Mean * Mean / (Variance - Mean)
        Else
            'lnL = seqlen*(-lngamma(alpha)-(alpha*Log(alpha+lambda)-Log(alpha))-Sum(0 to R-1)(LnGamma(Xi+Alpha)-LnGamma(Xi+1)+Xi*Log(lambda/(alpha+lambda))
            GetAlpha = Mean ^ 2 / Variance
            GoTo GetAlpha_exit
        End If

        ' 2 <= alpha <= 1E8, actually use <= 20
        tmp2 = 2 * tmp2

        ' Calculate confidence interval to Mean and Var.
        Const09 = 1.0E-03
        ' The bracket runs from 0.001 to twice the moment estimate mean^2 / (variance - mean).
        ' Mean 2 and variance 4 give [0.001, 4] with the interior point 3.99. The interior point
        ' must stay positive for LnGamma, so the moment estimate must exceed 0.005.
        Const01 = tmp2 - 0.01
        Const05 = tmp2

        LnCoef09 = lSeqLen * (-LnGamma(Const09) - (Const09 * Math.Log(1 + Mean / Const09)))
        LnCoef01 = lSeqLen * (-LnGamma(Const01) - (Const01 * Math.Log(1 + Mean / Const01)))
        LnCoef05 = lSeqLen * (-LnGamma(Const05) - (Const05 * Math.Log(1 + Mean / Const05)))
        LnAlfa09 = Math.Log(Mean / (Mean + Const09))
        LnAlfa01 = Math.Log(Mean / (Mean + Const01))
        LnAlfa05 = Math.Log(Mean / (Mean + Const05))
        ' The three points are kept in the order Const09 < Const01 < Const05. Their
        ' log-likelihoods sit in AlfaLow_01, AlfaLow_05 and AlfaLow_09 respectively, so the
        ' suffixes do not pair up by name. Const01 always holds the best point found.
        AlfaLow_01 = 0
        AlfaLow_05 = 0
        AlfaLow_09 = 0
        For I = 0 To lSeqLen - 1
            LnGammaAlpha_01 = LnGamma(DistStepArray(I) + 1)
            AlfaLow_01 = AlfaLow_01 + LnGamma(DistStepArray(I) + Const09) - LnGammaAlpha_01 + DistStepArray(I) * LnAlfa09
            AlfaLow_05 = AlfaLow_05 + LnGamma(DistStepArray(I) + Const01) - LnGammaAlpha_01 + DistStepArray(I) * LnAlfa01
            AlfaLow_09 = AlfaLow_09 + LnGamma(DistStepArray(I) + Const05) - LnGammaAlpha_01 + DistStepArray(I) * LnAlfa05
        Next I
        AlfaLow_01 = AlfaLow_01 + LnCoef09
        AlfaLow_05 = AlfaLow_05 + LnCoef01
        AlfaLow_09 = AlfaLow_09 + LnCoef05

        Do
            '****************************************************
            tempA = (Const09 + Const01) / 2#
            ' Tries the midpoint of the left interval. If it beats the centre's likelihood, it
            ' becomes the new centre and the old centre becomes the right end. Otherwise it
            ' becomes the new left end.
            lLnLSum = 0
            LnCoef01 = lSeqLen * (-LnGamma(tempA) - (tempA * Math.Log(1 + Mean / tempA)))
            LnAlfa01 = Math.Log(Mean / (Mean + tempA))
            For I = 0 To lSeqLen - 1
                lLnLSum = lLnLSum + LnGamma(DistStepArray(I) + tempA) - LnGamma(DistStepArray(I) + 1) + DistStepArray(I) * LnAlfa01
            Next I
            lLnLSum = lLnLSum + LnCoef01

            If lLnLSum < AlfaLow_05 Then
                Const09 = tempA
                AlfaLow_01 = lLnLSum
            Else
                Const05 = Const01
                AlfaLow_09 = AlfaLow_05
                Const01 = tempA
                AlfaLow_05 = lLnLSum
            End If

            '****************************************************
            tempA = (Const01 + Const05) / 2#
            ' Applies the same test to the midpoint of the right interval, shrinking the bracket
            ' from the other side. Each pass evaluates the full likelihood twice, so the cost is
            ' proportional to lSeqLen per pass.
            lLnLSum = 0
            LnCoef01 = lSeqLen * (-LnGamma(tempA) - (tempA * Math.Log(1 + Mean / tempA)))
            LnAlfa01 = Math.Log(Mean / (Mean + tempA))
            For I = 0 To lSeqLen - 1
                lLnLSum = lLnLSum + LnGamma(DistStepArray(I) + tempA) - LnGamma(DistStepArray(I) + 1) + DistStepArray(I) * LnAlfa01
            Next I
            lLnLSum = lLnLSum + LnCoef01

            If lLnLSum < AlfaLow_05 Then
                Const05 = tempA
                AlfaLow_09 = lLnLSum
            Else
                Const09 = Const01
                AlfaLow_01 = AlfaLow_05
                Const01 = tempA
                AlfaLow_05 = lLnLSum
            End If
        Loop While Const05 - Const09 > 0.00001

        ' The loop ends when the bracket is narrower than 0.00001.
        GetAlpha = Const01
GetAlpha_exit:
    End Function


    Function GetAlphaGroupedData(ByRef DistStepArray() As Double, NumGroup As Integer, _
    ByRef N() As Integer, NumSite As Integer) As Double
    '//DistStepArray = Step difference.                                        double
    '//NumGroup
    '//N() = Number of sites in each group.                                    OUT
    '//NumSite = Total number of lattices to be examined.
    Dim lLnLSum As Double
    Dim I As Integer
    Dim tempA As Double
    Dim AlfaLow_01 As Double
    Dim AlfaLow_05 As Double
    Dim AlfaLow_09 As Double
    Dim Mean As Double
    Dim Variance As Double
    Dim tmp2 As Double
    Dim Const01 As Double
    Dim Const05 As Double
    Dim Const09 As Double
    Dim LnCoef01 As Double
    Dim LnCoef05 As Double
    Dim LnCoef09 As Double
    Dim LnAlfa01 As Double
    Dim LnAlfa05 As Double
    Dim LnAlfa09 As Double
    Dim LnGammaAlpha_01 As Double

        ' Runs the same search as GetAlpha, but DistStepArray(I) is a distinct value and N(I) the
        ' number of sites having it, so each term is weighted by N(I). NumSite multiplies the part
        ' that does not depend on the value.
        Mean = mStatDescriptive.AMeanWt(DistStepArray, NumGroup, N, 0)
        Variance = mStatDescriptive.VarWt(DistStepArray, NumGroup, N, 0, 0)
        If Variance > Mean Then
            tmp2 = Mean * Mean / (Variance - Mean)
        Else
            'lnL = seqlen*(-lngamma(alpha)-(alpha*Log(alpha+lambda)-Log(alpha))-Sum(0 to R-1)(LnGamma(Xi+Alpha)-LnGamma(Xi+1)+Xi*Log(lambda/(alpha+lambda))
            GetAlphaGroupedData = Mean ^ 2 / Variance
            GoTo GetAlphaGroupedData_exit
        End If
        'Anyway, 2 <= alpha <= 1E8, actually use <= 20
        tmp2 = 2 * tmp2

        Const09 = 1.0E-03
        Const01 = tmp2 - 0.01
        Const05 = tmp2
        'For Dayhoff empirical substitution matrix, Alpha = 11.48, Beta = 0.98,
        'for Jones Taylor Thornton empirical substitution matrix,
        'Alpha = 13.74, Beta = 1.3
        LnCoef09 = NumSite * (-LnGamma(Const09) - (Const09 * Math.Log(1 + Mean / Const09)))
        LnCoef01 = NumSite * (-LnGamma(Const01) - (Const01 * Math.Log(1 + Mean / Const01)))
        LnCoef05 = NumSite * (-LnGamma(Const05) - (Const05 * Math.Log(1 + Mean / Const05)))
        LnAlfa09 = Math.Log(Mean / (Mean + Const09))
        LnAlfa01 = Math.Log(Mean / (Mean + Const01))
        LnAlfa05 = Math.Log(Mean / (Mean + Const05))
        AlfaLow_01 = 0
        AlfaLow_05 = 0
        AlfaLow_09 = 0
        For I = 0 To NumGroup - 1
            LnGammaAlpha_01 = LnGamma(DistStepArray(I) + 1)
            AlfaLow_01 = AlfaLow_01 + N(I) * (LnGamma(DistStepArray(I) + Const09) - LnGammaAlpha_01 + DistStepArray(I) * LnAlfa09)
            AlfaLow_05 = AlfaLow_05 + N(I) * (LnGamma(DistStepArray(I) + Const01) - LnGammaAlpha_01 + DistStepArray(I) * LnAlfa01)
            AlfaLow_09 = AlfaLow_09 + N(I) * (LnGamma(DistStepArray(I) + Const05) - LnGammaAlpha_01 + DistStepArray(I) * LnAlfa05)
        Next I
        AlfaLow_01 = AlfaLow_01 + LnCoef09
        AlfaLow_05 = AlfaLow_05 + LnCoef01
        AlfaLow_09 = AlfaLow_09 + LnCoef05
        '
        Do
            '****************************************************
            tempA = (Const09 + Const01) / 2#
            lLnLSum = 0
            LnCoef01 = NumSite * (-LnGamma(tempA) - (tempA * Math.Log(1 + Mean / tempA)))
            LnAlfa01 = Math.Log(Mean / (Mean + tempA))
            For I = 0 To NumGroup - 1
                lLnLSum = lLnLSum + N(I) * (LnGamma(DistStepArray(I) + tempA) - LnGamma(DistStepArray(I) + 1) + DistStepArray(I) * LnAlfa01)
            Next I
            lLnLSum = lLnLSum + LnCoef01

            ' Same bracket update as in GetAlpha.
            If lLnLSum < AlfaLow_05 Then
                Const09 = tempA
                AlfaLow_01 = lLnLSum
            Else
                Const05 = Const01
                AlfaLow_09 = AlfaLow_05
                Const01 = tempA
                AlfaLow_05 = lLnLSum
            End If
            '*******************************************************
            tempA = (Const01 + Const05) / 2#
            lLnLSum = 0
            LnCoef01 = NumSite * (-LnGamma(tempA) - (tempA * Math.Log(1 + Mean / tempA)))
            LnAlfa01 = Math.Log(Mean / (Mean + tempA))
            For I = 0 To NumGroup - 1
                lLnLSum = lLnLSum + N(I) * (LnGamma(DistStepArray(I) + tempA) - LnGamma(DistStepArray(I) + 1) + DistStepArray(I) * LnAlfa01)
            Next I
            lLnLSum = lLnLSum + LnCoef01

            If lLnLSum < AlfaLow_05 Then
                Const05 = tempA
                AlfaLow_09 = lLnLSum
            Else
                Const09 = Const01
                AlfaLow_01 = AlfaLow_05
                Const01 = tempA
                AlfaLow_05 = lLnLSum
            End If
        Loop While Const05 - Const09 > 0.00001


        GetAlphaGroupedData = Const01
GetAlphaGroupedData_exit:
    End Function
    '
    Sub GetDistStep(ByRef IDArray As Object, IDCount As Integer, lSeqLen As Integer, ByRef DynamicDistStep As Object)
    '//Purpose:  Obtain the substitution steps between sites for kumar model.

        Dim I As Integer
        ' Tallies positions: each IDArray value p, counted from 1, adds 1 to element p - 1. Values
        ' must lie in 1..lSeqLen, and repeats accumulate. The ReDim discards earlier contents.
        ReDim DynamicDistStep(lSeqLen - 1)

        For I = 0 To IDCount - 1
            DynamicDistStep(IDArray(I) - 1) = DynamicDistStep(IDArray(I) - 1) + 1
        Next I

    End Sub
    '
    Function GetInvariant(ByRef ObsFreq As Object, ByRef NumCase As Integer, ByRef Pinvariant As Double, Precision As Double, Poisson0NegBin1DAMBEDecide2 As Short, ByRef MsgStr As String) As Boolean
        Dim minL01, maxL01, midpoint01, lx01 As Double
        Dim AX, BX As Double

        'BX is set at one half of minL01; AX and minL01 are
        'used for initial points.
        minL01 = ObsFreq(0)
        AX = 0
        BX = minL01 / 2
        If MinimizePhi(AX, BX, minL01, Precision, lx01, ObsFreq, NumCase, maxL01, midpoint01, Poisson0NegBin1DAMBEDecide2, MsgStr) Then
        Else
            Return False
        End If
        ' The invariant share is x / (x + remaining total); x = 10 with 90 sites left gives 0.1.
        ' ObsFreq comes back altered: class 0 holds the original minus the last point tried, and
        ' the tail is pooled.
        Pinvariant = lx01 / (lx01 + maxL01)

        Return True
    End Function
    '
    Private Function MinimizePhi(AX As Double, BX As Object, CX As Double, TOL As Double, ByRef XMIN As Double, ByRef ObsFreq As Object, NumGroup As Integer, ByRef total As Double, ByRef MinPhi As Double, Poisson0NegBin1DAMBEDecide2 As Short, ByRef MsgStr As String) As Boolean
        '//A = value for lower endpoint                  double - IN
        '//B = value for upper endpoint                  double - IN
        '//C = value for lower endpoint                  double - IN
        '//Tol = minimization accuracy                  double - IN
        '//xmin = the value that minimizes F(x)           double - OUT
        '//F = the value F(xmin)                        double - OUT

        '//Purpose:  Using Brent's method, find the minimum of a function of
        '//          a variable known to be between ax and cx.
        '//Record of modification:
        '// 01/30/91

        Dim P01, II01, ETemp01 As Integer
        Dim E01, A01, B01, X01, V01, W01, total01, EOld As Double
        Dim FX01, FW01, Del, FU01, FV01, XM, Tol1, Tol2, P, Q, R As Double
        Dim Sgn As Boolean
        Const NumIter = 100
        Const CGold01 = 0.381966
        Const Zeps = 0.0000000001
        'a = ax (left limit) X01 = guess, b = cx (right limit)

        II01 = ObsFreq(0)
        ' Brent minimisation of phi over the number of sites treated as invariant. A01 and B01
        ' bracket the search as the smaller and larger of AX and CX. X01 is the best point so far,
        ' W01 the second best and V01 the previous W01. Mode 0 uses Poisson, 1 negative binomial,
        ' and 2 chooses by variance versus mean. Any other mode leaves phi at 0 and writes no
        ' header.
        A01 = AX
        If CX < AX Then A01 = CX
        B01 = AX
        If CX > AX Then B01 = CX
        X01 = CDbl(BX)
        W01 = X01
        V01 = X01
        E01 = 0
        '//Decrease total by smallest x value
        ObsFreq(0) = II01 - X01
        Select Case Poisson0NegBin1DAMBEDecide2
            Case 0
                FX01 = GetPhiPoisson(ObsFreq, NumGroup, total)
            Case 1
                FX01 = GetPhiNegBin(ObsFreq, NumGroup, total, Sgn)
            Case 2
                FX01 = GetPhi(ObsFreq, NumGroup, total, Sgn)
        End Select
        MsgStr = "Estimating the proportion of invariant sites by iteration." & vbCrLf

        Select Case Poisson0NegBin1DAMBEDecide2
            Case 0
                MsgStr = MsgStr & "(Poisson+I)" & vbCrLf
                MsgStr = MsgStr & " Iter       Phi      Pinv" & vbCrLf
                MsgStr = MsgStr & "-------------------------------------" & vbCrLf
                ' P01 is still 0 here, so the first log row is iteration 0.
                MsgStr = MsgStr & mStrUtil.NF(P01, 5, 0) & mStrUtil.NF(FX01, 10, 5) & mStrUtil.NF(X01 / (X01 + total), 10, 5) & vbCrLf
            Case 1
                MsgStr = MsgStr & "(NegBin+I)" & vbCrLf
                MsgStr = MsgStr & "If negative binomial is inapplicable,then Poisson is used." & vbCrLf
                MsgStr = MsgStr & " Iter       Phi      Pinv   Poisson" & vbCrLf
                MsgStr = MsgStr & "-------------------------------------" & vbCrLf
                MsgStr = MsgStr & mStrUtil.NF(P01, 5, 0) & mStrUtil.NF(FX01, 10, 5) & mStrUtil.NF(X01 / (X01 + total), 10, 5) & RSet(Sgn.ToString(), 10) & vbCrLf
            Case 2
                MsgStr = MsgStr & "If the variance of substitutions over sites is greater than" & vbCrLf
                MsgStr = MsgStr & "the mean number of substitutions over sites,the negative" & vbCrLf
                MsgStr = MsgStr & "binomial distribution is used instead of the Poisson." & mStrUtil.CRCR
                MsgStr = MsgStr & " Iter       Phi      Pinv   Poisson" & vbCrLf
                MsgStr = MsgStr & "-------------------------------------" & vbCrLf
                MsgStr = MsgStr & mStrUtil.NF(P01, 5, 0) & mStrUtil.NF(FX01, 10, 5) & mStrUtil.NF(X01 / (X01 + total), 10, 5) & RSet(Sgn.ToString(), 10) & vbCrLf

        End Select

        FV01 = FX01
        FW01 = FX01

        For P01 = 1 To NumIter
            XM = 0.5 * (A01 + B01)
            ' Zeps keeps the tolerance positive when X01 is 0.
            Tol1 = TOL * Math.Abs(X01) + Zeps
            Tol2 = 2 * Tol1
            '//Test for done here.
            If Math.Abs(X01 - XM) <= (Tol2 - 0.5 * (B01 - A01)) Then Exit For
            'is the step acceptable to parabolic fit.
            ETemp01 = -1
            If Math.Abs(E01) > Tol1 Then
                'Construct a trial parabolic fit.
                R = (X01 - W01) * (FX01 - FV01)
                ' The parabola passes through X01, W01 and V01, and its vertex lies at X01 + P /
                ' Q.
                Q = (X01 - V01) * (FX01 - FW01)
                P = (X01 - V01) * Q - (X01 - W01) * R
                Q = 2 * (Q - R)
                If Q > 0 Then P = -P
                Q = Math.Abs(Q)
                ' EOld keeps the step before last. The parabolic step is accepted only when it
                ' lands inside (A01, B01) and is shorter than half of EOld.
                EOld = E01
                E01 = Del

                'Determine the acceptability of the parabolic fit.
                If (Math.Abs(P) < Math.Abs(0.5 * Q * EOld)) And (P > Q * (A01 - X01)) And (P < Q * (B01 - X01)) Then
                    '//The above condition determines the acceptability of the parabolic fit
                    'take the parabolic fit.
                    Del = P / Q
                    total01 = X01 + Del
                    If total01 - A01 < Tol2 Or B01 - total01 < Tol2 Then
                        'The function must not be evaluated too close to a or b
                        Del = Math.Abs(Tol1) * Math.Sign((XM - X01))
                    End If
                    ETemp01 = 0
                End If
            End If
            'A golden section step is required.
            If ETemp01 <> 0 Then
                ' The golden-section step is 0.381966 of the larger segment, which is (3 - sqrt 5)
                ' / 2 of it.
                If X01 >= XM Then
                    'Move over the segment (A01, X01).
                    E01 = A01 - X01
                Else
                    'Move over the segment (X01, B01).
                    E01 = B01 - X01
                End If
                'Take the golden section step.
                Del = CGold01 * E01
            End If
            'pick the next point for which evaluation needed.
            'Always move at least TOL1.
            If Math.Abs(Del) >= Tol1 Then
                ' Steps shorter than Tol1 are lengthened to Tol1, so no two evaluations are closer
                ' than the tolerance.
                total01 = X01 + Del
            Else
                total01 = X01 + Math.Abs(Tol1) * Math.Sign(Del)
            End If

            ' Each evaluation sets class 0 to the original count minus the trial point, so the phi
            ' function sees the reduced table.
            ObsFreq(0) = II01 - total01
            Select Case Poisson0NegBin1DAMBEDecide2
                Case 0
                    FU01 = GetPhiPoisson(ObsFreq, NumGroup, total)
                Case 1
                    FU01 = GetPhiNegBin(ObsFreq, NumGroup, total, Sgn)
                Case 2
                    FU01 = GetPhi(ObsFreq, NumGroup, total, Sgn)
            End Select

            Select Case Poisson0NegBin1DAMBEDecide2
                Case 0
                    ' Log rows show the best point so far, not the point just tried.
                    MsgStr = MsgStr & mStrUtil.NF(P01, 5, 0) & mStrUtil.NF(FX01, 10, 5) & mStrUtil.NF(X01 / (X01 + total), 10, 5) & vbCrLf

                Case 1
                    MsgStr = MsgStr & mStrUtil.NF(P01, 5, 0) & mStrUtil.NF(FX01, 10, 5) & mStrUtil.NF(X01 / (X01 + total), 10, 5) & RSet(Sgn.ToString(), 10) & vbCrLf

                Case 2
                    MsgStr = MsgStr & mStrUtil.NF(P01, 5, 0) & mStrUtil.NF(FX01, 10, 5) & mStrUtil.NF(X01 / (X01 + total), 10, 5) & RSet(Sgn.ToString(), 10) & vbCrLf

            End Select

            ' A trial no worse than the best becomes the new best, and the old best closes the
            ' bracket from its side. Otherwise the trial itself closes the bracket and may replace
            ' W01 or V01.
            If FU01 <= FX01 Then
                If total01 >= X01 Then A01 = X01 Else B01 = X01
                V01 = W01
                FV01 = FW01
                W01 = X01
                FW01 = FX01
                X01 = total01
                FX01 = FU01

            Else
                If total01 < X01 Then A01 = total01 Else B01 = total01
                If FU01 <= FW01 Or W01 = X01 Then
                    V01 = W01
                    FV01 = FW01
                    W01 = total01
                    FW01 = FU01
                ElseIf FU01 <= FV01 Or V01 = X01 Or V01 = W01 Then
                    V01 = total01
                    FV01 = FU01
                End If
            End If
        Next P01

        MsgStr = MsgStr & "-------------------------------------" & vbCrLf
        ' A For loop that runs to completion leaves P01 at NumIter + 1, which separates an
        ' exhausted search from an early exit. On exhaustion XMIN and MinPhi are not set.
        If P01 > NumIter Then
            MsgStr = MsgStr & "Brent exceed maximum iterations."
            Return False
        Else
            XMIN = X01
            MinPhi = FX01
            MsgStr = MsgStr & "P(invariant) = " & mStrUtil.NF(X01 / (X01 + total), 7, 5) & vbCrLf
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns phi = sqrt(chi-square / total) for the fit of ObsFreq by a negative binomial. It
    ''' uses a Poisson instead when the variance is below the mean or k reaches 170. total receives
    ''' the table total, and cells above the pooled cell are added into it in place.
    ''' </summary>
    Private Function GetPhi(ByRef ObsFreq As Object, ByRef NumGroup As Integer, ByRef total As Double, ByRef bUsedPoisson As Boolean) As Double
    '//Purpose:  Obtain the phi value needed to estimate pinvariant.
    '//Record of modification:
    '//   01/30/91
    '//changed Poians from array to a single variable                02/10/95
    '//Arguments:
    '//ObsFreq = The observed frequency of the occurrence of exactly i
    '//         sites are invariant.                                  double() - IN
    '//NumGroup = Number of i's.                                     int - IN
    '//Total = Total number of sites
    '//BUsedPoisson = A logical value that is set to .T. if the Poisson distribution
    '//               is used for the calculation.                 logical - OUT
    '//Variables used:
    '//PoianiProb(i) = The probability that exactly i sites are invariant.      double
    '//I, II, SumI = Integer variables.                             Integer
    '//Function called:  Factorial, NegBink, NegBinPi, VarWt, Sum
    '
    Dim Xm() As Double, SumI, PoianiProb() As Double
        Dim i, ii As Integer
        Dim ValI() As Integer
        Dim L0, Phi As Double
        Dim k, X2 As Double
        ReDim PoianiProb(NumGroup + 60)
        ReDim ValI(NumGroup - 1)
        ReDim Xm(NumGroup - 1)

        'calculate the variance of the distribution of invariant frequency over the windows
        For i = 0 To NumGroup - 1
            ValI(i) = i
        Next i
        ' Phi holds the variance here, and L0 and X2 are used below as the mean and the total
        ' count.
        Phi = mStatDescriptive.VarWt(ValI, NumGroup, ObsFreq, L0, X2)

        If Phi < L0 Then 'This is when Poians < 0, so that poiani -> INF
            bUsedPoisson = True
            'use the Poisson
            For i = 0 To NumGroup - 2
                PoianiProb(i) = Math.Exp(-L0) * L0 ^ i / mMathStat.Factorial(i)
                Xm(i) = X2 * PoianiProb(i)
            Next i
        Else
            k = NegBink(L0, Phi, CInt(X2), ObsFreq, NumGroup, ValI)
            If k < 170 Then   'If k is too small, then the i iteration will never die
                For i = 0 To NumGroup - 2
                    PoianiProb(i) = NegBinPi(L0, k, i)
                    Xm(i) = X2 * PoianiProb(i)
                Next i
            Else
                bUsedPoisson = True
                '   Use poisson
                For i = 0 To NumGroup - 2
                    PoianiProb(i) = Math.Exp(-L0) * L0 ^ i / mMathStat.Factorial(i)
                    Xm(i) = X2 * PoianiProb(i)
                Next i
            End If
        End If

        'Calculating what's left while I might not take the poissian you use the last cell.
        '/* Initialize the last number */
        PoianiProb(i) = 1 - mMathStat.Sum(PoianiProb, i)
        ' After the For loops, i equals NumGroup - 1, so the line before gives the last class
        ' whatever probability the others leave.
        Xm(i) = X2 * PoianiProb(i)
        i = NumGroup - 1
        Do
            ' The pooled cell starts at the first class from the top with an expected count above
            ' 1, or at index 3 at the lowest.
            If (Xm(i) > 1 Or i < 4) Then Exit Do
            i = i - 1
        Loop

        ii = i
        SumI = PoianiProb(ii)
        For i = ii + 1 To NumGroup - 1
            SumI = SumI + PoianiProb(i)
        Next i
        PoianiProb(ii) = SumI

        'Update poiani and Xm
        Xm(ii) = PoianiProb(ii) * X2
        For i = ii + 1 To NumGroup - 1
            ObsFreq(ii) = ObsFreq(ii) + ObsFreq(i)
        Next i

        SumI = 0
        For i = 0 To ii
            ' Each cell adds (O - E)^2 / E; E = 30 and O = 36 add 1.2.
            SumI = SumI + (ObsFreq(i) - Xm(i)) ^ 2 / Xm(i)
        Next i

        ' A chi-square of 12 over 300 observations gives phi = sqrt(0.04) = 0.2.
        Phi = Math.Sqrt(SumI / X2)
        total = X2
        GetPhi = Phi

    End Function
    '***************************************************************
    '//Function GetPhiPoisson
    '***************************************************************
    Private Function GetPhiPoisson(ByRef ObsFreq As Object, ByRef NumGroup As Integer, ByRef total As Double) As Double
    '//Purpose:  Obtain the phi value needed to estimate pinvariant by using the
    '//          Poisson distribution.
    '//Record of modification:
    '//   01/30/91
    '//   02/06/95  Calls Sum function to get sum of an array
    '//Arguments:
    '//ObsFreq = The observed frequency of the occurance of exactly i
    '//         sites are invariant.                                  double() - IN
    '//NumGroup = Number of i's.                                     Integer - IN
    '//Total = The total number of invariant sites.                  double - OUT
    '//GetPhiPoisson = phi, the percent mismatch.                   double
    '//Variables used:
    '//Lambda = The mean of the Poisson distribution.               double
    '//PoianiProb(i) = The probability that exactly i sites are invariant.     double
    '//I, II, SumI = Integer variables.                             Integer
    '//Part11 = Temporary calculation variable.                    double
    '//Function called:  Factorial, Sum

    Dim Xm() As Double, SumI, PoianiProb() As Double
        Dim i, ii As Integer
        Dim ValI() As Integer
        Dim Phi01, Lambda, part11, part12 As Double
        Dim ntotal As Double

        ReDim Xm(NumGroup - 1)
        ReDim PoianiProb(NumGroup + 60)
        ReDim ValI(NumGroup - 1)

        'calculate the variance of the distribution of invariant frequency over the windows
        For i = 0 To NumGroup - 1
            ValI(i) = i
        Next i
        Lambda = 0
        ntotal = 0
        For i = 0 To NumGroup - 1
            Lambda = Lambda + ValI(i) * ObsFreq(i)
            ntotal = ntotal + ObsFreq(i)
        Next i
        ' ntotal is the total count and must be positive, and Lambda is the mean class index
        ' weighted by ObsFreq. Below 50 the exact Poisson term is used. From 50 up, a normal
        ' density with mean and variance Lambda stands in for it.
        Lambda = Lambda / ntotal
        'change to F = Exp(-Lambda ^ 2 / (2 * Phi0))/Sqrt(6.283185 * Phi0) when Lambda is larger than 50,
        If Lambda < 50 Then
            For i = 0 To NumGroup - 2
                PoianiProb(i) = Math.Exp(-Lambda) * Lambda ^ i / mMathStat.Factorial(i)
                Xm(i) = ntotal * PoianiProb(i)
            Next i
        Else
            part11 = 1 / Math.Sqrt(6.283185303 * Lambda)
            part12 = 2 * Lambda
            For i = 0 To NumGroup - 2
                PoianiProb(i) = part11 * Math.Exp(-((i - Lambda) ^ 2) / part12)
                Xm(i) = ntotal * PoianiProb(i)
            Next i
        End If

        'Calculating what's left while I might not take the poissian you use the last cell.
        '/* Initialize the last number */
        PoianiProb(i) = 1 - mMathStat.Sum(PoianiProb, i)
        Xm(i) = ntotal * PoianiProb(i)
        i = NumGroup - 1
        Do
            ' Uses the same tail pooling as GetPhi, stopping no lower than index 3.
            If (Xm(i) > 1 Or i < 4) Then Exit Do
            i = i - 1
        Loop

        ii = i
        SumI = PoianiProb(ii)
        For i = ii + 1 To NumGroup - 1
            SumI = SumI + PoianiProb(i)
        Next i
        PoianiProb(ii) = SumI

        'Update poiani and Xm
        Xm(ii) = PoianiProb(ii) * ntotal
        For i = ii + 1 To NumGroup - 1
            ObsFreq(ii) = ObsFreq(ii) + ObsFreq(i)
        Next i

        SumI = 0
        For i = 0 To ii
            SumI = SumI + (ObsFreq(i) - Xm(i)) ^ 2 / Xm(i)
        Next i

        Phi01 = Math.Sqrt(SumI / ntotal)
        total = ntotal
        GetPhiPoisson = Phi01

    End Function
    '
    Private Function GetPhiNegBin(ByRef ObsFreq As Object, ByRef NumGroup As Integer, ByRef total As Double, ByRef bUsedPoisson As Boolean) As Double
    '//Purpose:  Obtain the phi value needed to estimate pinvariant.
    '//Record of modification:
    '//   01/30/91
    '//changed Poians from array to a single variable                02/10/95
    '//Arguments:
    '//ObsFreq = The observed frequency of the occurrence of exactly i
    '//         sites are invariant.                                  double() - IN
    '//NumGroup = Number of i's.                                     int - IN
    '//Total = Total number of sites
    '//BUsedPoisson = A logical value that is set to .T. if the Poisson distribution
    '//               is used for the calculation.                 logical - OUT
    '//Variables used:
    '//PoianiProb(i) = The probability that exactly i sites are invariant.      double
    '//I, II = Integer variables.                                   Integer
    '//Function called:  Factorial, NegBink, NegBinPi, VarWt, Sum
    '
    Dim Xm() As Double, PoianiProb() As Double
        Dim i, ii As Integer
        Dim ValI() As Integer
        Dim L0, Phi As Double
        Dim mj As Double
        Dim k, X2 As Double

        ReDim Xm(NumGroup - 1)
        ReDim PoianiProb(NumGroup + 60)
        ReDim ValI(NumGroup - 1)

        'calculate the variance of the distribution of invariant frequency over the windows
        For i = 0 To NumGroup - 1
            ValI(i) = i
        Next i
        Phi = mStatDescriptive.VarWt(ValI, NumGroup, ObsFreq, L0, X2)
        '
        'NegBink
        If Phi > L0 Then
            k = NegBink(L0, Phi, CInt(X2), ObsFreq, NumGroup, ValI)
        Else
            ' GetPhiPoisson runs here only for its effect on total and on the pooled ObsFreq. Its
            ' phi is discarded, and 0 is returned with bUsedPoisson set.
            GetPhiPoisson(ObsFreq, NumGroup, total)
            bUsedPoisson = True
            Return 0 'This is when Poians < 0, so that poiani -> INF
        End If
        ' A k of 170 or more switches to Poisson terms without setting bUsedPoisson.
        If k < 170 Then
            'If k is too small, then the i iteration will never die
            For i = 0 To NumGroup - 2
                PoianiProb(i) = NegBinPi(L0, k, i)
                Xm(i) = X2 * PoianiProb(i)
            Next i
        Else ' use poisson
            For i = 0 To NumGroup - 2
                PoianiProb(i) = Math.Exp(-L0) * L0 ^ i / mMathStat.Factorial(i)
                Xm(i) = X2 * PoianiProb(i)
            Next i
        End If

        'Calculating what's left while I might not take the poissian
        'you use the last cell.
        '/* Initialize the last number */
        PoianiProb(i) = 1 - mMathStat.Sum(PoianiProb, i)
        Xm(i) = X2 * PoianiProb(i)
        i = NumGroup - 1
        Do
            If (Xm(i) > 1 Or i < 4) Then Exit Do
            i = i - 1
        Loop

        ii = i

        mj = PoianiProb(ii)
        For i = ii + 1 To NumGroup - 1
            mj = mj + PoianiProb(i)
        Next i
        PoianiProb(ii) = mj

        'Update PoianiProb and Xm
        Xm(ii) = PoianiProb(ii) * X2
        For i = ii + 1 To NumGroup - 1
            ObsFreq(ii) = ObsFreq(ii) + ObsFreq(i)
        Next i

        mj = 0
        For i = 0 To ii
            mj = mj + (ObsFreq(i) - Xm(i)) ^ 2 / Xm(i)
        Next i

        Phi = Math.Sqrt(mj / X2)
        total = X2
        GetPhiNegBin = Phi

    End Function
    '
    Function FArea(DF1 As Integer, DF2 As Integer, F As Double) As Double
    '//Version 1.1 Jan 29, 1996
    '//DF1 = numerator degrees of freedom      Integer
    '//DF2 = denominator degrees of freedom  Integer
    '//F = F-distribution value             double
        Dim A1, B1 As Double
        Dim X1 As Double

        ' Returns the upper-tail area I_x(DF2 / 2, DF1 / 2), with x = DF2 / (DF2 + DF1 F). F near
        ' 0 returns 1 and x near 0 returns 0, keeping IncBetaRatio off its endpoints.
        If F < 0.0000001 Then
            FArea = 1
            Return FArea
        End If
        A1 = DF2 / 2
        B1 = DF1 / 2
        X1 = DF2 / (DF2 + DF1 * F)
        If X1 < 0.0000001 Then
            FArea = 0
            Exit Function
        End If
        FArea = IncBetaRatio(A1, B1, X1)
    End Function
    '
    Function TArea(T As Double, DF As Integer) As Double
    '//Version 2.0 Feb 13, 1996
    '//DF = Degrees of freedom                 Integer
    '//T = T-distribution value             double
        Dim A1, B1 As Double
        Dim X1 As Double
        Dim Y1 As Double
        Dim absT As Double

        ' Returns the one-tail area beyond |T|, half of I_x(DF / 2, 1/2) with x = DF / (DF + T^2).
        ' T near 0 gives 0.5.
        absT = Math.Abs(T)
        If absT < 0.0000001 Then
            TArea = 0.5
            Exit Function
        End If
        A1 = DF / 2
        B1 = 0.5
        X1 = DF / (DF + absT * absT)
        If X1 < 0.0000001 Then
            TArea = 0
            Exit Function
        End If
        Y1 = IncBetaRatio(A1, B1, X1)
        TArea = Y1 / 2
    End Function

    'Binomial test of the frequencies of distances
    Sub TestBinDist(ByRef ID As Object, Count As Integer, TotalSites As Integer, _
    WinSize As Short, ByRef sOut As String)
    '//Purpose:  Test the fit of the binomial distribution to the differences.
    '//Arguments:
    '//ID(i) = The array containing the difference between two site ith to
    '//        the i-1th.  Element numbers in the parameter list should
    '//        range from 1 to NumGroup.                             double() - READ
    '//Count = The number of entry in IDArray.                      long
    '//TotalSites = Total number of sites to be eXamined.          long
    '//WinSize = The number of sites to be grouped.                Integer - read
    '//sOut = The formatted test result.                           string - OUT

        Dim m As Integer
        Dim dfi, i As Integer
        Dim Mean As Double
        Dim BinomP As Double
        Dim Variance As Double
        Dim pval As Double
        Dim FullID() As Integer
        Dim Freq() As Integer      'counts of each dif value
        Dim ExpF() As Double
        Dim J1 As Integer          'The highest difference
        Dim MaxID As Integer
        Dim SumTmp01, SumExp As Double
        Dim ntotal As Integer
        Dim SumTmp02 As Double

        ReDim Freq(30)
        ReDim ExpF(40)

        '// Sort differences
        mMathStat.QuickSort(ID, 0, Count - 1)
        ' ID is sorted in place, so its last entry is the largest difference.
        MaxID = ID(Count - 1)
        ' With WinSize 1, differences are tallied directly. Otherwise they are spread over all
        ' TotalSites positions and summed per window.
        If WinSize = 1 Then
            mMathStat.Sort2Freq(ID, Count, WinSize, Freq, J1)
            Freq(0) = TotalSites - mMathStat.SumInt(Freq, (J1))
        Else
            'add all differences to matrix and set large differences to zero
            ReDim FullID(TotalSites)
            mMathStat.GetFullID(ID, Count, FullID)
            If TotalSites > MaxID Then
                For i = MaxID + 1 To TotalSites
                    FullID(i) = 0
                Next i
            End If
            'get the new groups and store them in Freq sort differences
            mMathStat.GetGroupSum(FullID, (TotalSites), WinSize, Freq, J1)
        End If
        ' Fifty spare cells are reserved, because the fit can add expected classes past J1.
        ReDim ExpF(J1 + 50)

        Binomial(Freq, J1, Mean, BinomP, ExpF, m, Variance)
        ' Freq is resized to the printed cell count, and Integer cells added by ReDim Preserve
        ' start at 0.
        If m > J1 Then
            ReDim Preserve Freq(m - 1)
        Else
            ReDim Preserve Freq(J1 - 1)
        End If

        sOut = vbCrLf & New String("="c, 45) & vbCrLf
        sOut = sOut & "          observed   expected        Chi-" & vbCrLf
        sOut = sOut & "   x     frequency  frequency      square" & vbCrLf
        sOut = sOut & New String("-"c, 45) & vbCrLf

        SumTmp01 = 0
        ntotal = 0
        SumExp = 0
        For i = 0 To m - 1
            SumTmp02 = (Freq(i) - ExpF(i)) ^ 2 / ExpF(i)
            If i = m - 1 Then
                sOut = sOut & ">=" & mStrUtil.NF(i, 2, 0) & mStrUtil.NF(Freq(i), 14, 0) & mStrUtil.NF(ExpF(i), 11, 2) & mStrUtil.NF(SumTmp02, 12, 2) & vbCrLf
            Else
                sOut = sOut & mStrUtil.NF(i, 4, 0) & mStrUtil.NF(Freq(i), 14, 0) & mStrUtil.NF(ExpF(i), 11, 2) & mStrUtil.NF(SumTmp02, 12, 2) & vbCrLf
            End If
            SumTmp01 = SumTmp01 + SumTmp02
            ntotal = ntotal + Freq(i)
            SumExp = SumExp + ExpF(i)
        Next i

        sOut = sOut & New String("-"c, 45) & vbCrLf
        sOut = sOut & "Sum " & mStrUtil.NF(ntotal, 14, 0) & mStrUtil.NF(SumExp, 11, 2) & mStrUtil.NF(SumTmp01, 12, 2)

        ' Degrees of freedom are cells minus 1 minus the one fitted parameter p, so at least three
        ' cells are needed.
        dfi = m - 2
        pval = 1 - ChiSqd(dfi, SumTmp01)
        sOut = sOut & vbCrLf & "Testing goodness of fit: P = " & mStrUtil.NF(pval, 6, 4) & " with " & dfi & " degree(s) of freedom." & mStrUtil.CRCR
        sOut = sOut & "BinomMean = " & mStrUtil.NF(Mean, 5, 2) & ". Variance = " & _
        mStrUtil.NF(Variance, 5, 2) & ". P = " & Format(BinomP, " 0.00000") & ". Window size = " & WinSize & vbCrLf
    End Sub
    '
    Sub TestPsnDist(ByRef ID As Object, Count As Integer, TotalSites As Integer, WinSize As Short, ByRef sOut As String)
    '//Purpose:  Test the fit of the Poisson distribution to the differences.
    '//Record of modification:
    '// 01/30/91
    '// 02/06/95 Sum, LnGamma, NegBinPi, VarWt functions are used.  Variables changed
    '//          to lowercase.  ObsFreq and IDArray are now floating instead
    '//          of long.  Removed unecessary subroutine calls.       [SRK]
        Dim m As Integer
        Dim dfi, i, l As Integer
        Dim Lambda As Double
        Dim sst, tst, tmp As Double, pval As Double
        Dim FullID() As Integer
        Dim Freq() As Integer     'counts of each dif value
        Dim ExpF() As Object      'expected counts of each dif value
        Dim Variance As Double
        Dim J1 As Integer         'The highest difference
        Dim MaxID As Integer

        ReDim Freq(30)
        ReDim ExpF(40)

        ' Sort differences
        mMathStat.QuickSort(ID, 0, Count - 1)
        MaxID = ID(Count - 1)
        If WinSize = 1 Then
            mMathStat.Sort2Freq(ID, Count, WinSize, Freq, J1)
            Freq(0) = TotalSites - mMathStat.SumInt(Freq, (J1))
        Else
            ReDim FullID(TotalSites)
            mMathStat.GetFullID(ID, Count, FullID)
            If TotalSites > MaxID Then
                For i = MaxID + 1 To TotalSites
                    FullID(i) = 0
                Next i
            End If

            mMathStat.GetGroupSum(FullID, (TotalSites), WinSize, Freq, J1)
        End If
        ReDim ExpF(J1 + 50)

        ' A value of 1 asks Poisson to compute Lambda, the variance and the total.
        Variance = 1
        Poisson(Freq, J1, Lambda, ExpF, m, Variance)
        If m > J1 Then
            ReDim Preserve Freq(m - 1)
        Else
            ReDim Preserve Freq(J1 - 1)
        End If

        sOut = vbCrLf & New String("="c, 45) & vbCrLf
        sOut = sOut & "          observed   expected        Chi-" & vbCrLf
        sOut = sOut & "   x     frequency  frequency      square" & vbCrLf
        sOut = sOut & New String("-"c, 45) & vbCrLf
        '
        sst = 0
        l = 0
        tst = 0
        For i = 0 To m - 1
            tmp = (Freq(i) - ExpF(i)) ^ 2 / ExpF(i)
            If i = m - 1 Then
                sOut = sOut & ">=" & mStrUtil.NF(i, 2, 0) & mStrUtil.NF(Freq(i), 14, 0) & mStrUtil.NF(ExpF(i), 11, 2) & mStrUtil.NF(tmp, 12, 2) & vbCrLf
            Else
                sOut = sOut & mStrUtil.NF(i, 4, 0) & mStrUtil.NF(Freq(i), 14, 0) & mStrUtil.NF(ExpF(i), 11, 2) & mStrUtil.NF(tmp, 12, 2) & vbCrLf
            End If
            sst = sst + tmp
            l = l + Freq(i)
            tst = tst + ExpF(i)
        Next i
        'Chi-square test from the Poisson distribution
        sOut = sOut & New String("-"c, 45) & vbCrLf
        sOut = sOut & "Sum " & mStrUtil.NF(l, 14, 0) & mStrUtil.NF(tst, 11, 2) & mStrUtil.NF(sst, 12, 2) & mStrUtil.CRCR

        ' One parameter, Lambda, is fitted.
        dfi = m - 2
        pval = 1 - ChiSqd(dfi, sst)
        sOut = sOut & "P = " & mStrUtil.NF(pval, 6, 4) & " with " & dfi & " degree(s) of freedom." & vbCrLf
        sOut = sOut & "Lambda = " & mStrUtil.NF(Lambda, 5, 2) & ". Variance = " & mStrUtil.NF(Variance, 5, 2) & ". Window size = " & WinSize & vbCrLf
    End Sub
    Sub TestNegBinDist(ByRef ID As Object, Count As Integer, TotalSites As Integer, WinSize As Short, ByRef sOut As String)
        'Purpose:  Use the negative binomial distribution assumption to test from a differences array.
        'Arguments:
        'ID(i) = The array containing the difference between two site ith to
        '        the i-1th.  Element numbers in the parameter list should
        '        range from 1 to NumGroup.                             double() - READ
        'Count = The number of entry in IDArray.                      long
        'TotalSites = Total number of sites to be examined.          long
        'WinSize = The number of sites to be grouped.                Integer - read
        'sOut = The formatted test result.                           string - OUT
        'Variables used:
        'k = Exponent parameter                                      double
        'Freq = The number of times each value occurs.               double()
        'Mean = The average number of groups of a point.         double
        'ExpF(i) = The expected number of times i will occur.        double()

        Dim m As Integer
        Dim dfi, i, l1 As Integer
        Dim k, Mean As Double
        Dim sst, tst, tmp, pval As Double
        Dim FullID() As Integer
        Dim Freq() As Integer        'counts of each dif value
        Dim ExpF() As Double         'counts of each dif neg bin dist
        Dim ReturnValue As Integer   '0 is successfull, 1 bad.
        Dim J1 As Integer            'The highest difference
        Dim MaxID As Integer

        ReDim Freq(30)
        ReDim ExpF(40)

        '// Sort differences
        mMathStat.QuickSort(ID, 0, Count - 1)
        MaxID = ID(Count - 1)
        If WinSize = 1 Then
            mMathStat.Sort2Freq(ID, Count, WinSize, Freq, J1)
            Freq(0) = TotalSites - mMathStat.SumInt(Freq, (J1))
        Else
            ReDim FullID(TotalSites)
            mMathStat.GetFullID(ID, Count, FullID)
            If TotalSites > MaxID Then
                For i = MaxID + 1 To TotalSites
                    FullID(i) = 0
                Next i
            End If
            mMathStat.GetGroupSum(FullID, (TotalSites), WinSize, Freq, J1)
        End If
        ' Trims Freq to J1 cells, since NegBin reads every entry up to NumCase - 1 as observed.
        ReDim Preserve Freq(J1 - 1)
        ReDim ExpF(J1 + 50)

        NegBin(Freq, J1, k, Mean, ExpF, m, ReturnValue)
        If m > J1 Then
            'Set the added observed counts to zero
            ReDim Preserve Freq(m - 1)
            For i = J1 To m - 1
                Freq(i) = 0
            Next i
        End If
        If ReturnValue = 0 Then
            sOut = vbCrLf & New String("="c, 45) & vbCrLf
            sOut = sOut & "          observed   expected        Chi-" & vbCrLf
            sOut = sOut & "   x     frequency  frequency      square" & vbCrLf
            sOut = sOut & New String("-"c, 45) & vbCrLf
            '
            sst = 0
            l1 = 0
            tst = 0
            For i = 0 To m - 1
                tmp = (Freq(i) - ExpF(i)) ^ 2 / ExpF(i)
                If i = m - 1 Then
                    sOut = sOut & ">=" & mStrUtil.NF(i, 2, 0) & mStrUtil.NF(Freq(i), 14, 0) & mStrUtil.NF(ExpF(i), 11, 2) & mStrUtil.NF(tmp, 12, 2) & vbCrLf
                Else
                    sOut = sOut & mStrUtil.NF(i, 4, 0) & mStrUtil.NF(Freq(i), 14, 0) & mStrUtil.NF(ExpF(i), 11, 2) & mStrUtil.NF(tmp, 12, 2) & vbCrLf
                End If
                sst = sst + tmp
                l1 = l1 + Freq(i)
                tst = tst + ExpF(i)
            Next i
            'Chi-square test from the negative binomial distribution
            sOut = sOut & New String("-"c, 45) & vbCrLf
            sOut = sOut & "Sum " & mStrUtil.NF(l1, 14, 0) & mStrUtil.NF(tst, 11, 2) & mStrUtil.NF(sst, 12, 2) & mStrUtil.CRCR

            ' Two parameters, the mean and k, are fitted, so four cells give one degree of
            ' freedom.
            dfi = m - 3
            pval = 1 - ChiSqd(dfi, sst)
            sOut = sOut & "P = " & mStrUtil.NF(pval, 6, 4) & " with " & dfi & " degree(s) of freedom." & vbCrLf
            sOut = sOut & "k = " & mStrUtil.NF(k, 8, 4) & vbCrLf
        Else
            ' The notice is appended to whatever sOut held on entry.
            sOut = sOut & vbCrLf & " Variance < Mean. Inappropriate for fitting negative binomial distribution." & vbCrLf
        End If
    End Sub
    '
    Sub GeometricDistSimulation(lNumInEachExpt As Integer, lNumExpt As Integer, _
    P As Double, ByRef lMax() As Integer, ByRef ProgressBar1 As System.Windows.Forms.ProgressBar)
    '//References:  ** Simulation Modeling and Analysis ** by Averill M. Law
    '//W. David Kelton
    ' Second Edition
    '// Page 222.
    Dim Coef As Double
    Dim GeometricNum As Integer
    Dim TempYi As Double
    Dim lExptNum As Integer
    Dim SeqNum As Integer

        ' Each experiment draws lNumInEachExpt geometric counts, the successes with probability P
        ' before the first failure, and keeps the largest in lMax. P = 0.5 gives a mean count of
        ' 1. P must be below 1, or the draw loop never ends.
        Coef = 1 - P

        'Set the ranges for the Progress bar.
        With ProgressBar1
            .Minimum = 0
            ' Value reaches at most lNumExpt - 1, one short of Maximum.
            .Maximum = lNumExpt
        End With
        'Randomize timer to a new seed.
        Randomize()

        'Begin generating uniform variates.
        For lExptNum = 0 To lNumExpt - 1
            lMax(lExptNum) = 0               'Zero out the counters.
            For SeqNum = 1 To lNumInEachExpt

                GeometricNum = 0

                Do  'Generate Xi's until we have our answer.
                    TempYi = Rnd()
                    If TempYi <= P Then
                        GeometricNum = GeometricNum + 1
                    End If
                Loop Until TempYi > P

                '//GeometricNum now contains the sample value.
                If GeometricNum > lMax(lExptNum) Then
                    lMax(lExptNum) = GeometricNum
                End If
            Next SeqNum
            'Update progress bar.
            ProgressBar1.Value = lExptNum
        Next lExptNum
        'Zero out progress bar.
        ProgressBar1.Value = 0
    End Sub
    '
    '
    Sub ChisquareTest(ByRef ContingencyTable(,) As Double, NumRow As Integer,
    NumCol As Integer, ByRef PhiCV As Double, ByRef X2 As Double,
    ByRef G2 As Double, ByRef ProbX2 As Double, ByRef ProbG2 As Double,
    ByRef Expected(,) As Double, ByRef RowSum() As Double, ByRef ColSum() As Double,
    ByRef GrandSum As Double)
        '//General X-squared test for a two-way class table.
        '//ContingencyTable = Observed frequencies                       double(,) - IN
        '//NumRow = The number of rows in the contingency table.         Integer   - IN
        '//NumCol = The number of columns in the contingency table.      Integer   - IN
        '
        Dim i, j, m As Integer
        ' Computes Pearson X2 and likelihood-ratio G2 for a NumRow by NumCol table, with an
        ' association measure and upper-tail p-values on (rows - 1)(cols - 1) degrees of freedom.
        ' Expected, RowSum and ColSum are reallocated here. Cells with a zero expected count are
        ' skipped.
        ReDim Expected(NumRow - 1, NumCol - 1)
        ReDim RowSum(NumRow - 1)
        ReDim ColSum(NumCol - 1)

        X2 = 0
        G2 = 0

        mMathStat.Obs2Exp(ContingencyTable, NumRow, NumCol, Expected, RowSum, ColSum, GrandSum)
        For i = 0 To NumRow - 1
            For j = 0 To NumCol - 1
                If Expected(i, j) > 0 Then
                    X2 = X2 + (ContingencyTable(i, j) - Expected(i, j)) ^ 2 / Expected(i, j)
                    ' A zero observed cell multiplies its log term by 0. The 0.5 shift keeps that
                    ' log finite, since 0 times Log(0) would give NaN.
                    If ContingencyTable(i, j) > 0 Then
                        G2 = G2 + ContingencyTable(i, j) *
                        Math.Log(ContingencyTable(i, j) / Expected(i, j))
                    Else
                        G2 = G2 + ContingencyTable(i, j) *
                        Math.Log((ContingencyTable(i, j) + 0.5) / (Expected(i, j) + 0.5))
                    End If
                End If
            Next j
        Next i
        G2 = 2 * G2
        'Calculate the association coefficient
        If NumCol = 2 And NumRow = 2 Then
            ' A 2 by 2 table uses phi = sqrt(X2 / n); X2 = 4 with n = 100 gives 0.2. Square tables
            ' use sqrt(X2 / (n + X2)) divided by its maximum sqrt((k - 1) / k). Other shapes use
            ' sqrt(X2 / (n (min(rows, cols) - 1))).
            PhiCV = Math.Sqrt(X2 / GrandSum)
        ElseIf NumCol = NumRow Then
            PhiCV = Math.Sqrt(X2 / (GrandSum + X2))
            PhiCV = PhiCV / Math.Sqrt((NumCol - 1) / NumCol)
        Else
            PhiCV = Math.Sqrt(X2 / GrandSum /
            (IIf(NumCol > NumRow, NumRow, NumCol) - 1))
        End If

        'Calculate significance probability
        m = (NumRow - 1) * (NumCol - 1)
        ' ChiSqd gives the lower tail, so 1 minus it is the p-value. A single row or column gives
        ' 0 degrees of freedom, which ChiSqd rejects.
        ProbX2 = 1 - ChiSqd(m, X2)
        ProbG2 = 1 - ChiSqd(m, G2)
    End Sub

    Sub ChisquareTestYates(ByRef ContingencyTable As Object, NumRow As Integer,
    NumCol As Integer, ByRef PhiCV As Double, ByRef X2 As Double,
    ByRef G2 As Double, ByRef ProbX2 As Double, ByRef ProbG2 As Double,
    ByRef Expected(,) As Double, ByRef RowSum() As Double, ByRef ColSum() As Double,
    ByRef GrandSum As Double)
        '//General X-squared test with Yates correction for continuity.
        Dim i, j, m As Integer
        Dim Tmp3 As Double
        ReDim Expected(NumRow - 1, NumCol - 1)
        ReDim RowSum(NumRow - 1)
        ReDim ColSum(NumCol - 1)
        X2 = 0
        G2 = 0

        mMathStat.Obs2Exp(ContingencyTable, NumRow, NumCol, Expected, RowSum, ColSum, GrandSum)
        For i = 0 To NumRow - 1
            For j = 0 To NumCol - 1
                If Expected(i, j) > 0 Then
                    ' Each |O - E| is reduced by 0.5 before squaring, and G2 likewise moves each
                    ' observed count 0.5 toward its expected value.
                    X2 = X2 + (Math.Abs(ContingencyTable(i, j) - Expected(i, j)) - 0.5) ^ 2 / Expected(i, j)
                    'See Numerical Recipes Pp. 538 & 539 regarding the use of absolute values.
                    Tmp3 = IIf(ContingencyTable(i, j) > Expected(i, j),
                    ContingencyTable(i, j) - 0.5, ContingencyTable(i, j) + 0.5)
                    G2 = G2 + Tmp3 * Math.Log(Tmp3 / Expected(i, j))
                End If
            Next j
        Next i
        G2 = 2 * G2
        If NumCol = 2 And NumRow = 2 Then
            PhiCV = Math.Sqrt(X2 / GrandSum)
        ElseIf NumCol = NumRow Then
            PhiCV = Math.Sqrt(X2 / (GrandSum + X2))
            PhiCV = PhiCV / Math.Sqrt((NumCol - 1) / NumCol)
        Else
            PhiCV = Math.Sqrt(X2 / GrandSum / (IIf(NumCol > NumRow, NumRow, NumCol) - 1))
        End If

        'Calculate significance probability
        m = (NumRow - 1) * (NumCol - 1)
        ProbX2 = 1 - ChiSqd(m, X2)
        ProbG2 = 1 - ChiSqd(m, G2)
    End Sub

    ''' <summary>
    ''' Counts, for samples of sizes M and N, how many arrangements give each U from 0 to M N.
    ''' Freq(U + 1) holds that count and Freq(0) is unused. With bGetDistr the counts become
    ''' cumulative probabilities, Freq(U + 1) = P(U' &lt;= U); M = 1 and N = 2 give 1/3, 2/3 and 1.
    ''' </summary>
    Sub MannWhitneyUDist(M As Integer, ByRef N As Integer, ByRef Freq() As Double, bGetDistr As Boolean)
    'Purpose - calculates probability distribution of U stat for a particular
    'combination of N and M.
    'Code from Bommer, R.E. and Gronnow,K.B.(1982)
    'Journal of Statistical Computation and Simulation 16, 321-326.

    Dim I, J, K, L, bigger, smaller, Total, N1, L1 As Integer

    Dim TmpS As Double

        If M > N Then
            bigger = M
            smaller = N
        Else
            bigger = N
            smaller = M
        End If
        Total = M * N + 1
        Dim Work((Total + 1) / 2 + smaller + 1) As Double
        ReDim Freq(Total)
        N1 = bigger + 1
        ' Starts from a smaller sample of one element, which has exactly one arrangement for each
        ' U from 0 to bigger.
        For I = 1 To N1  'Initial set-up of FREQ array
            Freq(I) = 1
        Next I
        If (smaller > 1) Then
            N1 = N1 + 1
            For I = N1 To Total
                Freq(I) = 0
            Next I
            Work(1) = 0
            J = bigger
            ' Each pass adds one element to the smaller sample. Work carries the partial sums the
            ' update needs, and the mirrored upper half of Freq is written from the lower half.
            For K = 2 To smaller
                Work(K) = 0
                J = J + bigger
                N1 = J + 2
                L = 1 + J \ 2
                L1 = K
                For I = 1 To L
                    L1 = L1 + 1 'Gives number of times to repeat
                    N1 = N1 - 1      'the calculation represented
                    TmpS = Freq(I) + Work(I) 'by the next two lines.
                    Freq(I) = TmpS
                    Work(L1) = TmpS - Freq(N1)
                    Freq(N1) = TmpS
                Next I
            Next K
        End If
        If bGetDistr Then
            TmpS = 0
            ' Takes a running sum first, then divides by the grand total, which is C(M + N, M)
            ' arrangements.
            For I = 1 To Total  'Change of FREQ to give probability distribution
                TmpS = TmpS + Freq(I)
                Freq(I) = TmpS
            Next I
            For I = 1 To Total
                Freq(I) = Freq(I) / TmpS
            Next I
        End If
    End Sub
    '
    Public Function NormInv(P As Double) As Double

        ' P1 and D pair each lower-tail probability with its standard normal deviate, so 0.975
        ' maps to 1.959962787. Only 0.45 to 0.99998 is covered, and the spacing tightens toward
        ' the upper end.
        Dim P1() As Double = New Double(217) {0.45, 0.46, 0.47, 0.48, 0.49, 0.5, 0.51,
          0.52, 0.53, 0.54, 0.55, 0.56, 0.57, 0.58, 0.59, 0.6, 0.61, 0.62, 0.63, 0.64, 0.65, 0.66, 0.67,
          0.68, 0.69, 0.7, 0.705, 0.71, 0.715, 0.72, 0.725, 0.73, 0.735, 0.74, 0.745, 0.75, 0.755, 0.76,
          0.765, 0.77, 0.775, 0.78, 0.785, 0.79, 0.795, 0.8, 0.805, 0.81, 0.815, 0.82, 0.825, 0.83,
          0.835, 0.84, 0.845, 0.85, 0.855, 0.86, 0.865, 0.87, 0.875, 0.88, 0.885, 0.89, 0.895, 0.9,
          0.901, 0.902, 0.903, 0.904, 0.905, 0.906, 0.907, 0.908, 0.909, 0.91, 0.911, 0.912, 0.913,
          0.914, 0.915, 0.916, 0.917, 0.918, 0.919, 0.92, 0.921, 0.922, 0.923, 0.924, 0.925, 0.926,
          0.927, 0.928, 0.929, 0.93, 0.931, 0.932, 0.933, 0.934, 0.935, 0.936, 0.937, 0.938, 0.939,
          0.94, 0.941, 0.942, 0.943, 0.944, 0.945, 0.946, 0.947, 0.948, 0.949, 0.95, 0.951, 0.952,
          0.953, 0.954, 0.955, 0.956, 0.957, 0.958, 0.959, 0.96, 0.961, 0.962, 0.963, 0.964, 0.965,
          0.966, 0.967, 0.968, 0.969, 0.97, 0.971, 0.972, 0.973, 0.974, 0.975, 0.976, 0.977, 0.978,
          0.979, 0.98, 0.981, 0.982, 0.983, 0.984, 0.985, 0.986, 0.987, 0.988, 0.989, 0.99, 0.991,
          0.992, 0.993, 0.994, 0.995, 0.9951, 0.9952, 0.9953, 0.9954, 0.9955, 0.9956, 0.9957, 0.9958,
          0.9959, 0.996, 0.9961, 0.9962, 0.9963, 0.9964, 0.9965, 0.9966, 0.9967, 0.9968, 0.9969, 0.997,
          0.9971, 0.9972, 0.9973, 0.9974, 0.9975, 0.9976, 0.9977, 0.9978, 0.9979, 0.998, 0.9981, 0.9982,
          0.9983, 0.9984, 0.9985, 0.9986, 0.9987, 0.9988, 0.9989, 0.999, 0.9991, 0.9992, 0.9993, 0.9994,
          0.9995, 0.9996, 0.9997, 0.9998, 0.99982, 0.99984, 0.99986, 0.99988, 0.9999, 0.99992, 0.99994,
          0.99996, 0.99998}
        Dim D() As Double = New Double(217) {-0.125661246, -0.100433574, -0.075269689, -0.050153414, -0.02506879, _
          0.000000000547142, 0.02506879, 0.050153414, 0.075269689, 0.100433574, 0.125661246, 0.150969169, _
          0.176374174, 0.20189354, 0.227545081, 0.253347241, 0.279319195, 0.305480959, 0.331853516, 0.358458952, _
          0.385320604, 0.412463237, 0.439913238, 0.467698831, 0.495850336, 0.524400458, 0.538835954, _
          0.553384622, 0.56805138, 0.58284137, 0.59775997, 0.612812818, 0.628005826, 0.643345203, 0.658837478, _
          0.674489526, 0.690308591, 0.706302325, 0.722478811, 0.738846607, 0.755414786, 0.772192978, _
          0.789191424, 0.806421028, 0.823893424, 0.841621042, 0.85961719, 0.877896141, 0.896473233, _
          0.915364982, 0.934589213, 0.954165204, 0.974113859, 0.994457898, 1.015222082, 1.036433474, _
          1.058121737, 1.080319496, 1.103062747, 1.126391354, 1.150349639, 1.174987081, 1.200359175, _
          1.226528461, 1.253565799, 1.281551939, 1.287270939, 1.293032353, 1.298837011, 1.304685765, _
          1.310579492, 1.316519099, 1.322505517, 1.328539709, 1.334622666, 1.340755412, 1.346939003, _
          1.353174529, 1.359463118, 1.365805932, 1.372204175, 1.378659091, 1.385171967, 1.391744133, _
          1.39837697, 1.405071903, 1.411830414, 1.418654036, 1.42554436, 1.432503036, 1.439531777, 1.446632365, _
          1.453806647, 1.461056547, 1.468384065, 1.475791283, 1.48328037, 1.490853584, 1.498513283, _
          1.506261924, 1.514102073, 1.522036411, 1.53006774, 1.538198993, 1.546433238, 1.554773691, _
          1.563223723, 1.571786871, 1.580466851, 1.589267566, 1.598193125, 1.607247851, 1.616436305, _
          1.625763292, 1.635233893, 1.644853476, 1.654627721, 1.664562648, 1.674664643, 1.684940489, _
          1.695397396, 1.706043047, 1.716885632, 1.727933898, 1.739197201, 1.750685567, 1.762409752, _
          1.774381322, 1.786612734, 1.799117431, 1.811909952, 1.825006054, 1.838422855, 1.852178997, _
          1.866294834, 1.88079265, 1.895696917, 1.911034592, 1.92683547, 1.9431326, 1.959962787, 1.977367186, _
          1.995392026, 2.014089488, 2.033518789, 2.053747519, 2.074853318, 2.096925995, 2.120070248, _
          2.144409184, 2.170088962, 2.197285001, 2.22621046, 2.257128033, 2.290366808, 2.326347, _
          2.365617523, 2.408915314, 2.457263672, 2.512145329, 2.575831338, 2.582809613, 2.589915976, _
          2.597155589, 2.604533938, 2.612056864, 2.619730589, 2.627561752, 2.63555745, 2.643725279, _
          2.652073383, 2.660610508, 2.669346065, 2.678290196, 2.687453858, 2.696848907, 2.706488205, _
          2.716385737, 2.726556745, 2.737017884, 2.747787409, 2.758885381, 2.770333922, 2.782157506, _
          2.794383307, 2.807041618, 2.820166347, 2.833795626, 2.847972545, 2.86274606, 2.878172116, _
          2.894315056, 2.911249408, 2.929062169, 2.947855779, 2.967752036, 2.988897353, 3.011469925, _
          3.035689741, 3.061832884, 3.090252582, 3.121411198, 3.155930871, 3.194677611, 3.238909633, _
          3.290559929, 3.352832753, 3.431658957, 3.540138409, 3.567850892, 3.598607538, 3.633197727, _
          3.672769766, 3.719090272, 3.775092398, 3.846215543, 3.944502694, 4.107606381}

        ' The 218 passed here must match the length of both arrays.
        NormInv = mXuInterpol.IntPol3PointUnequalInterval(P1, D, 218, P)
        Return NormInv
    End Function

    Public Function tInv95(DF As Integer) As Double
        'Calculates t as a function of DF accurate to ±.001 in the ranges
        'DF from 1 to 30
        'DF from 31 to 100
        'DF from 101 to 1000
        Dim MyDF As Integer
        MyDF = DF
        ' Uses fifth-degree fits in DF on three ranges. DF below 1 still falls in the first case,
        ' so callers must pass DF >= 1.
        Select Case MyDF
            Case Is < 31
                Return 3.724998907 - 0.378372426 * DF +
                0.037623128 * DF ^ 2 - 0.001915075 * DF ^ 3 +
                0.0000483113 * DF ^ 4 - 0.000000478231 * DF ^ 5
            Case Is < 101
                Return 2.232925012 - 0.011992977 * DF + 0.000268196 * DF ^ 2 -
                0.00000324943 * DF ^ 3 + 0.0000000203167 * DF ^ 4 -
                0.0000000000513832 * DF ^ 5
            Case Is < 1001
                Return 2.0044918 - 0.000302318 * DF + 0.000000971596 * DF ^ 2 -
                0.00000000158993 * DF ^ 3 + 0.00000000000127788 * DF ^ 4 -
                0.00000000000000039969 * DF ^ 5
            ' 1.96 is the two-sided 5% normal point. The other tInv functions end the same way at
            ' the 1%, 0.5% and 0.1% points.
            Case Else
                Return 1.96
        End Select
    End Function

    Public Function tInv99(DF As Integer) As Double
        'Calculates t as a function of DF accurate to ±.001
        'DF from 1 to 30
        'DF from 31 to 100
        'DF from 101 to 1000
        Dim MyDF As Integer
        MyDF = DF
        ' Same scheme as tInv95, ending at 2.58.
        Select Case MyDF

            Case Is < 31
                Return 7.087910468 - 1.014102566 * DF + 0.103028634 *
                DF ^ 2 - 0.005308597 * DF ^ 3 + 0.000134961 * DF ^ 4 -
                0.00000134308 * DF ^ 5
            Case Is < 101
                Return 3.164352816 - 0.026174847 * DF + 0.000588895 * DF ^ 2 -
                0.00000716154 * DF ^ 3 + 0.0000000448928 * DF ^ 4 -
                0.000000000113763 * DF ^ 5
            Case Is < 1001
                Return 2.668793515 - 0.000632608 * DF + 0.00000203523 * DF ^ 2 -
                0.00000000333246 * DF ^ 3 + 0.00000000000267939 * DF ^ 4 -
                0.000000000000000838258 * DF ^ 5
            Case Else
                Return 2.58
        End Select
    End Function


    Public Function tInv995(DF As Integer) As Double
        'Calculates t as a function of DF accurate to ±.0005
        'DF from 1 to 30
        'DF from 31 to 100
        'DF from 101 to 1000
        Dim MyDF As Integer
        MyDF = DF
        ' Same scheme as tInv95, ending at 2.81.
        Select Case MyDF
            Case Is < 31
                Return 9.081173469 - 1.436773494 * DF + 0.14720553 *
                DF ^ 2 - 0.007621068 * DF ^ 3 + 0.000194339 * DF ^ 4 -
                0.00000193801 * DF ^ 5
            Case Is < 101
                Return 3.565383448 - 0.033881761 * DF + 0.000763761 * DF ^ 2 -
                0.00000929671 * DF ^ 3 + 0.0000000583029 * DF ^ 4 -
                0.000000000147769 * DF ^ 5
            Case Is < 1001
                Return 2.925231229 - 0.000805118 * DF + 0.00000259142 * DF ^ 2 -
                0.0000000042442 * DF ^ 3 + 0.00000000000341296 * DF ^ 4 -
                0.00000000000000106786 * DF ^ 5
            Case Else
                Return 2.81
        End Select
    End Function


    Public Function tInv999(DF As Integer) As Double
        'Calculates t as a function of DF accurate to ±.0005
        'DF from 1 to 30
        'DF from 31 to 100
        'DF from 101 to 1000
        Dim MyDF As Integer
        MyDF = DF
        ' Same scheme as tInv95, ending at 3.29.
        Select Case MyDF
            Case Is < 31
                Return 15.49285328 - 2.907607177 * DF + 0.303246673 *
                DF ^ 2 - 0.015858317 * DF ^ 3 + 0.000406987 * DF ^ 4 -
                0.00000407642 * DF ^ 5
            Case Is < 101
                Return 4.523977331 - 0.055741327 * DF + 0.001262438 * DF ^ 2 -
                0.0000153964 * DF ^ 3 + 0.0000000966024 * DF ^ 4 -
                0.000000000244751 * DF ^ 5
            Case Is < 1001
                Return 3.47654398 - 0.001270356 * DF + 0.00000409398 * DF ^ 2 -
                0.00000000670989 * DF ^ 3 + 0.00000000000539827 * DF ^ 4 -
                0.00000000000000168959 * DF ^ 5
            Case Else
                Return 3.29
        End Select
    End Function

    Public Function DiffGamma(X As Double, Optional Epsilon As Double = 0.000001)
        Dim I, NValue As Integer

        ' Digamma psi(X) = -gamma + sum over n >= 1 of (1/n - 1/(X + n - 1)), cut at n = sqrt(1 /
        ' Epsilon), which is 1000 terms by default. X = 1 gives -0.5772. X = 2 gives about 0.4218
        ' against 0.4228, the truncation costing about 1/1001.
        NValue = Math.Sqrt(1 / Epsilon)
        DiffGamma = -0.577215664901533 + (1 - 1 / X)
        For I = 2 To NValue
            DiffGamma = DiffGamma + 1 / I - 1 / (X + I - 1)
        Next I
    End Function

    Public Function Pofr2Tail(R As Double, ByRef N As Integer) As Double
        Dim TValue As Double
        ' Two-tailed p for a correlation r from N pairs via t = r sqrt((N - 2) / (1 - r^2)) on N -
        ' 2 degrees of freedom; r = 0.5 and N = 14 give t = 2. N must exceed 2. |r| = 1 gives an
        ' infinite t and a p of 0.
        Pofr2Tail = (1 - R * R) / (N - 2)
        Pofr2Tail = Math.Sqrt(Pofr2Tail)
        TValue = R / Pofr2Tail
        Pofr2Tail = 2 * TArea(TValue, N - 2)

    End Function

End Module
