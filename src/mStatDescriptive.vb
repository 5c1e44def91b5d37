Module mStatDescriptive


    ''' <summary>
    ''' Descriptive statistics
    ''' </summary>
    ''' <param name="InputMatrix">An Nx2 matrix</param>
    ''' <param name="bValuedArray1st"></param>
    ''' <param name="lNumElement"></param>
    ''' <param name="NumClass"></param>
    ''' <param name="N"></param>
    ''' <param name="Mean"></param>
    ''' <param name="Std"></param>
    ''' <param name="Skew"></param>
    ''' <param name="Kurt"></param>
    ''' <param name="Minimum"></param>
    ''' <param name="Maximum"></param>
    ''' <remarks></remarks>
    Public Sub OneWayDescriptive(ByRef InputMatrix(,) As Double, ByVal bValuedArray1st As Boolean, ByVal lNumElement As Long, ByRef NumClass As Long, ByRef N() As Long, ByRef Mean() As Double, ByRef Std() As Double, _
    ByRef Skew() As Double, ByRef Kurt() As Double, ByRef Minimum() As Double, ByRef Maximum() As Double)

        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:   Calculates the mean, numbers, standard deviation, skewness, and kurtosis for classes
        '           of data for silent variable and data array or classes of data.
        'ARGUMENT:
        '           ValuedArray1st          ;Specify that data are in first column (silent variable)
        '                           =True   ;NO SILENT VARIABLE
        '                           =False  ;SILENT VARIABLE
        '   InputMatrix(,)                 ;Matrix Nx2 to be sorted by Data array values
        '                                       or Data silent variable = data_array(i,1) (=InputMatrix(i,0))
        '   lNumElement                 ;Specifies the number of data value to be processed
        '   NumClass            ;Number of the result group (used as input in silent variable)
        '   N() :               Nx1 Array Contains number of data for group
        '   Mean()              Nx1 Array Contains mean for group
        '   Std() :             Nx1 Array Contains standard deviation for group
        '   Skew() :             Nx1 Array Contains skewness for group
        '   Kurt() :             Array Contains kurtosis for group
        '   Minimun() :         Array contains minimum for Group
        '   Maximum()           Array contains maximum for group
        '
        'NOTE: The input Data is assumed to be arranged in the ascending order with the silent variable
        '//////////////////////////////////////////////////////////////////////////////////////////////

        Dim lIndex1 As Long ' Loop variable
        Dim dTempMin, dTempMax As Double
        Dim rTemp() As Double
        Dim dComparedVal As Object
        Dim lCountVal As Long

        Dim iValueCol As Integer
        Dim iSilentCol As Integer
        ' rTemp holds the values of the current group only, starting at index 0. A group cannot
        ' exceed lNumElement values, so this size always fits.
        ReDim rTemp(lNumElement - 1)

        'Adjust array size
        ReDim Preserve N(lNumElement - 1)
        ' Like N above, each output array is sized for the worst case of one group per row.
        ' Preserve keeps entries below NumClass, so groups written by an earlier call are
        ' retained.
        ReDim Preserve Mean(lNumElement - 1)
        ReDim Preserve Std(lNumElement - 1)
        ReDim Preserve Skew(lNumElement - 1)
        ReDim Preserve Kurt(lNumElement - 1)
        ReDim Preserve Minimum(lNumElement - 1)
        ReDim Preserve Maximum(lNumElement - 1)

        'Allocate array
        If bValuedArray1st Then
            ' bValuedArray1st True puts the values in column 0 and the group key in column 1.
            ' False swaps the two columns.
            iValueCol = 0
            iSilentCol = 1
        Else
            iValueCol = 1
            iSilentCol = 0
        End If

        'Initalize variable before loop execution
        dComparedVal = InputMatrix(0, iSilentCol)
        ' Row 0 is read unconditionally to open the first group, so lNumElement must be at least
        ' 1.
        rTemp(0) = InputMatrix(0, iValueCol) ' Value array
        dTempMin = rTemp(0)
        dTempMax = rTemp(0)

        lCountVal = 1

        'Loop thought variable array
        For lIndex1 = 1 To lNumElement - 1

            ' Groups are found only by a change of key between adjacent rows, so rows must be
            ' sorted or at least grouped by the key column. A key that reappears later starts a
            ' new group. dComparedVal is an Object, so this comparison is late-bound.
            If InputMatrix(lIndex1, iSilentCol) <> dComparedVal Then      'Check the silent variable to see if new value is detected or not
                ' NumClass is both input and output. Results are written from the slot it holds on
                ' entry, and it ends one past the last slot written.
                N(NumClass) = lCountVal
                Minimum(NumClass) = dTempMin
                Maximum(NumClass) = dTempMax

                ' Moment is called only for two or more values. A one-value group gets its value
                ' as the mean, and its Std, Skew and Kurt slots keep what they held (zero for
                ' slots newly created by ReDim).
                If lCountVal > 1 Then
                    Moment(rTemp, lCountVal, Mean(NumClass), Std(NumClass), Skew(NumClass), Kurt(NumClass))
                Else
                    Mean(NumClass) = rTemp(0)
                End If

                NumClass = NumClass + 1 'Increase the number of group
                ' initialize a new group
                dComparedVal = InputMatrix(lIndex1, iSilentCol)
                ' rTemp is refilled from index 0, so values of the finished group do not carry
                ' over.
                rTemp(0) = InputMatrix(lIndex1, iValueCol) ' Value array
                dTempMin = rTemp(0)
                dTempMax = rTemp(0)
                lCountVal = 1
            Else
                'Increase data count for group here
                If InputMatrix(lIndex1, iValueCol) > dTempMax Then
                    ' Since min <= max, a value above the maximum cannot also be below the
                    ' minimum, so checking the minimum only in the ElseIf branch loses nothing.
                    dTempMax = InputMatrix(lIndex1, iValueCol)
                ElseIf InputMatrix(lIndex1, iValueCol) < dTempMin Then
                    dTempMin = InputMatrix(lIndex1, iValueCol)
                End If

                lCountVal = lCountVal + 1

                ' After the increment, lCountVal - 1 is the next free index. For example, the
                ' second value of a group goes to rTemp(1).
                rTemp(lCountVal - 1) = InputMatrix(lIndex1, iValueCol)
            End If

        Next lIndex1

        ' The last group ends with the data, so it is stored here as the others are above.
        N(NumClass) = lCountVal
        Minimum(NumClass) = dTempMin
        Maximum(NumClass) = dTempMax
        If lCountVal > 1 Then
            Moment(rTemp, lCountVal, Mean(NumClass), Std(NumClass), Skew(NumClass), Kurt(NumClass))
        Else
            Mean(NumClass) = rTemp(0)
        End If
        NumClass = NumClass + 1

        ' Trims each array to the NumClass slots counted so far. For example, NumClass = 3 keeps
        ' indexes 0 to 2.
        ReDim Preserve N(NumClass - 1)
        ReDim Preserve Mean(NumClass - 1)
        ReDim Preserve Std(NumClass - 1)
        ReDim Preserve Skew(NumClass - 1)
        ReDim Preserve Kurt(NumClass - 1)
        ReDim Preserve Minimum(NumClass - 1)
        ReDim Preserve Maximum(NumClass - 1)

    End Sub

    ''' <summary>
    ''' Compute the (weighted) mean and variance of a series of numbers
    ''' </summary>
    ''' <param name="NumArray"></param>
    ''' <param name="NumCase"></param>
    ''' <param name="WeightArray"></param>
    ''' <param name="SumN"></param>
    ''' <param name="Mean"></param>
    ''' <param name="Var"></param>
    ''' <remarks>Approx 1 us/call on P133 for NumCase < 200</remarks>
    Public Sub MeanVarWt(ByRef NumArray() As Double, ByVal NumCase As Integer, ByRef WeightArray() As Double, ByRef SumN As Double, ByRef Mean As Double, ByRef Var As Double)
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:    Compute the (weighted) mean and variance
        'ARGUMENT:
        '   NumArray :          An array of real data of size ( 1, NumCase )
        '   NumCase  :          Integer, number of cases &  weight factors for data in array zin
        '   WeightArray() :     Array contains weight factors associated with data (Size NumCase )
        '   Sumn :              Variable contains sum of weight factors
        '   Mean :              Variable contains (weighted) mean
        '   Var :               Variable contains (weighted) variance
        'NOTES      : It is assumed that zin contains data with an order from the smallest value
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer ' loop counter of the file Data
        Dim Den As Double ' Denominateur of variance
        Dim zi As Double ' Sum of data for storing and accumulating data


        ' Cases 0 and 1 leave SumN as passed in, and case 1 ignores the weight.
        Select Case NumCase

            Case 0 'no element
                Mean = 0.0
                Var = 0.0
            Case 1 'only one element so variance is 0
                Mean = NumArray(0)
                Var = 0.0
            Case Else 'at least 2 elements computing weighted mean then variance
                'Initializing variable before summation
                zi = 0.0
                Den = 0.0
                SumN = 0.0

                For lIndex = 0 To NumCase - 1
                    'Processing data of one case input table
                    zi = zi + NumArray(lIndex) * WeightArray(lIndex)
                    Den = Den + NumArray(lIndex) * NumArray(lIndex) * WeightArray(lIndex)
                    SumN = SumN + WeightArray(lIndex)
                Next
                Mean = zi / SumN
                ' This is the one-pass form of sum(w*(x-Mean)^2)/(SumN-1), so the weights act as
                ' case counts. Example: values 1, 2, 3 with unit weights give zi = 6, Den = 14,
                ' SumN = 3, so Mean = 2 and Var = (42 - 36)/6 = 1.
                Var = (SumN * Den - zi ^ 2) / (SumN * (SumN - 1))
        End Select

    End Sub

    ''' <summary>
    ''' Calculate the arithmetic weighted mean of a vector NumArray
    ''' (dims NumCase) containing NumCase ACTIVE data
    ''' </summary>
    ''' <param name="NumArray"></param>
    ''' <param name="NumCase"></param>
    ''' <param name="WeightArray"></param>
    ''' <param name="SumN"></param>
    ''' <returns>Returns the arithmetic weighted mean</returns>
    ''' <remarks>Approx 1 us/call on P133 for NumCase < 200</remarks>
    Public Function AMeanWt(ByRef NumArray As Object, ByVal NumCase As Integer, ByRef WeightArray As Object, Optional ByRef SumN As Double = 0) As Double
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:    returns the arithmetic weighted mean of values in array NumArray
        'ARGUMENT:
        '   NumArray() :        The source array
        '   NumCase :           The desired # of data point
        '   WeightArray() :     An array containing "weights" for each data
        '   SumN :              Sum of the weight array
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer 'loop var
        Dim MeanVal As Double
        Dim Den As Double ' Denominator of variance

        ' With no cases, SumN is returned unchanged.
        If NumCase = 0 Then
            AMeanWt = 0
            Exit Function
        End If

        'Initializing variable before summation
        Den = 0.0
        ' SumN is passed back ByRef so callers such as VarWt can reuse the weight total.
        SumN = 0.0

        ' NumArray and WeightArray are Object, so element access and arithmetic are late-bound.
        ' Any numeric array indexed from 0 is accepted.
        For lIndex = 0 To NumCase - 1
            'Processing data of one case input table
            Den = Den + NumArray(lIndex) * WeightArray(lIndex)
            SumN = SumN + WeightArray(lIndex)
        Next

        ' Example: values 1 and 3 with weights 3 and 1 give (3 + 3)/4 = 1.5.
        MeanVal = Den / SumN
        AMeanWt = MeanVal

    End Function

    ''' <summary>
    ''' Weighted variance of array NumArray (dims NumCase)
    ''' </summary>
    ''' <param name="NumArray">An array of real data of size ( 1, NumCase )</param>
    ''' <param name="NumCase">Integer, Number of cases &  weight factors</param>
    ''' <param name="WeightArray">Array containing weight factors, Size NumCase</param>
    ''' <param name="MeanWt">Weighted mean of NumArray - currently NOT part of function</param>
    ''' <param name="SumN">Sum of weighting factor</param>
    ''' <returns>Returns the weighted variance of array NumArray </returns>
    ''' <remarks>Uses AMeanWt. Accepts numarray as integer or double.
    ''' Approx 3 us/call on P133 for NumCase < 200</remarks>
    Public Function VarWt(ByRef NumArray As Object, ByVal NumCase As Integer, ByRef WeightArray As Object, Optional ByRef MeanWt As Double = 0, Optional ByRef SumN As Double = 0) As Double
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:    Weighted variance of array NumArray (dims NumCase)
        'ARGUMENT:
        '   NumArray() :        Array of realdata of size ( 1, NumCase )
        '   NumCase  :          The number of cases &  weight factors for data in array zin (macro to AMeanWt)
        '   WeightArray() :     Array containing weight factors, Size NumCase
        '   SumN :              Sum of the weights
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer ' loop counter of the file Data
        Dim Den As Double ' temporary store

        ' For fewer than two cases, MeanWt and SumN are left as passed in.
        If NumCase < 2 Then
            VarWt = 0.0
            Exit Function 'Cannot estimate variance for less than 2 points
        End If

        ' Any MeanWt passed in is overwritten, and this call also sets the SumN used below.
        MeanWt = AMeanWt(NumArray, NumCase, WeightArray, SumN)

        'Initializing variable before summation
        Den = 0.0
        For lIndex = 0 To NumCase - 1
            'Processing data of one case input table
            Den = Den + WeightArray(lIndex) * (NumArray(lIndex) - MeanWt) ^ 2
        Next

        ' This gives the same estimate as MeanVarWt, computed in two passes about the mean.
        ' Example: values 1 and 3 with unit weights give mean 2, Den = 2 and SumN = 2, so the
        ' variance is 2.
        VarWt = Den / (SumN - 1)

    End Function

    ''' <summary>
    ''' Calculate the geometric weighted mean of a vector NumArray
    ''' (dims NumCase) containing NumCase ACTIVE data
    ''' </summary>
    ''' <param name="NumArray"></param>
    ''' <param name="NumCase"></param>
    ''' <param name="WtArray"></param>
    ''' <returns>Returns the geometric weighted mean</returns>
    ''' <remarks>Approx 2 us/call on P133 for NumCase < 200</remarks>
    Public Function GMeanWt(ByRef NumArray As Object, ByVal NumCase As Integer, ByRef WtArray As Object) As Double
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:    returns the geometric weighted mean of values in array NumArray
        'ARGUMENT:
        '   NumArray() :        The source array
        '   NumCase :           Integer, Number of cases to
        '   WtArray() :         Weight arrayc
        '   GMeanWt :           The geometric weigthed mean
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer 'loop var
        Dim MeanVal As Double
        Dim Den As Double ' Denominator of variance
        Dim Sumn As Double

        'Initializing variable before summation
        Den = 1.0
        Sumn = 0.0

        For lIndex = 0 To NumCase - 1

            'Check zero value in NumArray array
            If NumArray(lIndex) = 0 Then
                ' A zero makes the whole product zero, so the loop stops at once and returns 0.
                GMeanWt = 0
                Exit Function
            End If

            'Processing data of one case input table
            Den = Den * NumArray(lIndex) ^ WtArray(lIndex)
            Sumn = Sumn + WtArray(lIndex)
        Next

        ' The weighted product is raised to 1/sum of weights. Example: values 2 and 8 with weights
        ' 1 and 1 give 16^(1/2) = 4.
        MeanVal = Den ^ (1.0 / Sumn)
        GMeanWt = MeanVal

    End Function

    ''' <summary>
    ''' Calculate the harmonic weighted mean of a vector NumArray
    ''' (dims NumCase) containing NumCase ACTIVE or INACTIVE data
    ''' Singular data are replaced by the average value using MinVal
    ''' </summary>
    ''' <param name="NumArray"></param>
    ''' <param name="NumCase"></param>
    ''' <param name="Weight"></param>
    ''' <param name="MinVal">MinVal   : A low value assigned to zero values (used by harmonic and geometric averaging)</param>
    ''' <returns>Returns the harmonic weighted mean</returns>
    ''' <remarks></remarks>
    Public Function HMeanWt(ByRef NumArray As Object, ByRef NumCase As Integer, ByRef Weight As Object, Optional ByVal MinVal As Double = 0.000001) As Double
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:    Calculates the harmonic weighted mean of a vector NumArray (dims NumCase)
        '           containing NumCase ACTIVE or INACTIVE data
        '           Singular data are replaced by the average value using MinVal
        'ARGUMENT:
        '   NumArray() :        The source array
        '   NumCase :           Integer, The number of data point
        '   Weight :            The weigthing factors
        '   MinVal:             A low value assigned to zero values (used by
        '                       harmonic and geometric averaging) -> MODIFIED
        '   HMeanWt :           The harmonic weighted mean
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer 'loop var
        Dim MeanVal As Double
        Dim Den As Double ' Denominator of variance
        Dim Num As Double ' Numerator of variance

        Den = 0
        Num = 0
        For lIndex = 0 To NumCase - 1

            'Check zero value in array
            If NumArray(lIndex) = 0 Then
                ' A zero is counted as if it were MinVal, adding 1/MinVal (1e6 with the default)
                ' instead of dividing by zero. A single zero therefore pulls the mean close to
                ' zero. Example: values 2 and 0 with unit weights give 2/(0.5 + 1e6), about 2e-6.
                Den = Den + (1 / MinVal) * Weight(lIndex)
                Num = Num + Weight(lIndex)
            Else
                Den = Den + (1 / NumArray(lIndex)) * Weight(lIndex)
                Num = Num + Weight(lIndex)
            End If

        Next

        ' Num is the weight total. Example: values 2 and 4 with unit weights give 2/(0.5 + 0.25),
        ' about 2.667.
        MeanVal = Num / Den
        HMeanWt = MeanVal

    End Function

    ''' <summary>
    ''' Calculate the arithmetic mean of a vector NumArray (dims nCase)
    ''' containing nCase ACTIVE data
    ''' </summary>
    ''' <param name="NumArray"></param>
    ''' <param name="NumCase"></param>
    ''' <returns>Return AMean, the arithmetic mean</returns>
    ''' <remarks>Approx 2 us/call on P133 for NumCase < 200</remarks>
    Public Function AMean(ByRef NumArray As Object, ByVal NumCase As Integer) As Double
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:
        '   returns the arithmetic mean of values in array NumArray
        'ARGUMENT:
        '   NumArray() :        The source array
        '   NumCase :    Integer, Number of data in the source array
        '//////////////////////////////////////////////////////////////////////////////////////////
        Dim MeanVal As Double
        Dim Value As Double
        Dim lIndex As Integer 'Loop var

        'Initializing variable before summation
        Value = Nothing

        ' Value was set from Nothing, which for a Double is 0.0. With no cases, 0 is returned
        ' rather than dividing by NumCase.
        If NumCase = 0 Then
            AMean = 0
            Exit Function
        End If

        For lIndex = 0 To NumCase - 1
            Value = Value + NumArray(lIndex)
        Next

        MeanVal = Value / NumCase
        AMean = MeanVal

    End Function

    ''' <summary>
    ''' Computes the mean of the NumCase OF elements of NumMean arrays
    ''' and stores them into the array OutMean
    ''' </summary>
    ''' <param name="InMat"></param>
    ''' <param name="OutMean"></param>
    ''' <param name="NumMean"></param>
    ''' <param name="NumCase"></param>
    ''' <param name="bVarInCol"></param>
    ''' <remarks></remarks>
    Public Sub GetMultMean(ByRef InMat As Object, ByRef OutMean As Object, ByVal NumMean As Integer, ByVal NumCase As Integer, Optional ByVal bVarInCol As Boolean = True)
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE    : Computes the mean of the NumCase OF elements of NumMean arrays
        '             and stores them into the array OutMean
        'ARGUMENT:
        '   InMat :             The array of data matrix(Numcase, NumMean)
        '   OutMean()  :        The output array contains the means of variable
        '   NumMean :           The number of OutMean (size)
        '   NumCase :           Integer, the number of data in each mean array (vector)
        '   bVarInCol:          True: each variable = one column
        '                       False: each variable = one row
        '               =True var in col
        '               =False var in row
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lVarIndex, lIndex As Integer ' Loop variables
        Dim Value As Double

        ' With no cases, every mean is set to 0, which avoids the division by NumCase.
        If NumCase = 0 Then
            For lVarIndex = 0 To NumMean - 1
                OutMean(lVarIndex) = 0
            Next
            Exit Sub
        End If

        ' True reads InMat(case, variable) and False reads InMat(variable, case). OutMean must
        ' hold at least NumMean entries.
        If bVarInCol Then

            For lVarIndex = 0 To NumMean - 1

                'Initializing variable before calculation
                Value = 0.0

                For lIndex = 0 To NumCase - 1
                    Value = Value + InMat(lIndex, lVarIndex)
                Next

                'Calculate mean
                OutMean(lVarIndex) = ((Value) / NumCase)
            Next

        Else

            For lVarIndex = 0 To NumMean - 1

                'Initializing variable before calculation
                Value = 0.0

                For lIndex = 0 To NumCase - 1
                    Value = Value + InMat(lVarIndex, lIndex)
                Next

                'Calculate mean
                OutMean(lVarIndex) = ((Value) / NumCase)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Computes the mean and variance of the NumCase OF elements of NumMean arrays
    ''' with given missing value and stores them into the array OutMean
    ''' </summary>
    ''' <param name="InMat"></param>
    ''' <param name="OutMean"></param>
    ''' <param name="OutVar"></param>
    ''' <param name="NumMean"></param>
    ''' <param name="NumCase"></param>
    ''' <param name="MissingVal"></param>
    ''' <remarks></remarks>
    Public Sub GetMultMeanVarWithMissing(ByRef InMat As Object, ByRef OutMean As Object, ByRef OutVar As Object, ByVal NumMean As Integer, ByVal NumCase As Integer, ByRef MissingVal As Double)
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE    : Computes the mean and variance of the NumCase OF elements of NumMean arrays NumArray() size with
        '             given missing value and stores them into the array OutMean
        '             and OutVar()
        'ARGUMENT:
        '   InMat() :             The array NumCase x NumMean
        '   OutMean   :        The output array contains the means of variable
        '   OutVar :        The output array contains the variance of variable
        '   NumMean :           The number of OutMean (size)
        '   NumCase :           Integer, the number of data in each mean array
        '   MissingVal :        Value that marks missing data
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lVarIndex, lIndex As Integer ' Loop variables
        Dim Value1, Value2 As Double
        Dim lCaseActive As Integer ' Number of active case (value different from MissingVal)

        ' With no cases, only OutMean is zeroed; OutVar is left as passed in.
        If NumCase = 0 Then
            For lVarIndex = 0 To NumMean - 1
                OutMean(lVarIndex) = 0
            Next
            Exit Sub
        End If

        'Initializing variable before calculation
        For lVarIndex = 0 To NumMean - 1
            Value1 = 0.0
            Value2 = 0.0
            ' Each column counts its own active cases, so columns may be averaged over different
            ' numbers of rows.
            lCaseActive = 0
            For lIndex = 0 To NumCase - 1
                ' Missing values are matched by exact equality, so MissingVal must be the very
                ' value stored as the marker in the data.
                If InMat(lIndex, lVarIndex) <> MissingVal Then
                    Value1 = Value1 + InMat(lIndex, lVarIndex)
                    Value2 = Value2 + InMat(lIndex, lVarIndex) * InMat(lIndex, lVarIndex)
                    lCaseActive = lCaseActive + 1
                End If
            Next
            'Calculate mean
            OutMean(lVarIndex) = ((Value1) / lCaseActive)
            ' This is the one-pass sample variance over active cases only. Example: active values
            ' 2, 4, 6 give Value1 = 12, Value2 = 56 and n = 3, so the mean is 4 and the variance
            ' is (168 - 144)/6 = 4.
            OutVar(lVarIndex) = (lCaseActive * Value2 - Value1 * Value1) / (lCaseActive * (lCaseActive - 1))
        Next lVarIndex

    End Sub

    ''' <summary>
    ''' Calculate the geometric mean of a vector NumArray
    ''' (dims NumCase) containing NumCase ACTIVE data
    ''' </summary>
    ''' <param name="NumArray"></param>
    ''' <param name="NumCase"></param>
    ''' <returns>Return GMean, the geometric mean</returns>
    ''' <remarks></remarks>
    Public Function GMean(ByRef NumArray As Object, ByVal NumCase As Integer) As Double
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE    : Returns the geometric mean of values in array NumArray
        'ARGUMENT:
        '   NumArray() :        The source array
        '   NumCase    :        The desired # of data points
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer 'loop var
        Dim MeanVal As Double
        Dim Value As Double ' Product of data

        'Initializing variable before summation
        Value = 1.0

        ' Example: values 2 and 8 give a product of 16, and 16^(1/2) = 4.
        For lIndex = 0 To NumCase - 1
            'Check zero value in array
            If NumArray(lIndex) = 0 Then
                ' A zero makes the product zero, so 0 is returned at once.
                GMean = 0
                Exit Function
            End If
            'Processing data of one case input table
            Value = Value * NumArray(lIndex)
        Next

        'Calculate the geometric mean
        MeanVal = Value ^ (1.0 / NumCase)
        GMean = MeanVal

    End Function

    ''' <summary>
    ''' Calculate the harmonic mean of a vector NumArray
    ''' (dims NumCase) containing NumCase ACTIVE or INACTIVE data
    ''' Singular data are replaced by the average value using MinVal
    ''' </summary>
    ''' <param name="NumArray"></param>
    ''' <param name="NumCase"></param>
    ''' <param name="MinVal">MinVal   : A low value assigned to zero values (used by harmonic and geometric averaging)</param>
    ''' <returns>Returns the harmonic weighted mean</returns>
    ''' <remarks></remarks>
    Public Function HMean(ByRef NumArray As Object, ByRef NumCase As Integer, Optional ByVal MinVal As Double = 0.000001) As Double
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE    : Calculates the harmonic mean of a vector NumArray()
        '           (dims NumCase) containing NumCase ACTIVE or INACTIVE data
        '           Singular data are replaced by the average value using MinVal
        'ARGUMENT:
        '   NumArray() :        The source array
        '   NumCase :           interger     Number of data in each sub vector
        '   MinVal:             A low value assigned to zero values
        '                       (used by harmonic and geometric averaging)
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer
        Dim Value As Double ' Sum of data for storing and accumulating data

        If NumCase = 0 Then
            HMean = 0
            Exit Function
        End If

        Value = 0.0
        For lIndex = 0 To NumCase - 1

            'Check zero value in array
            If NumArray(lIndex) = 0 Then
                ' A zero is counted as if it were MinVal, adding 1/MinVal instead of dividing by
                ' zero. Example: values 2 and 4 give 2/(0.5 + 0.25), about 2.667.
                Value = Value + 1.0 / MinVal
            Else
                Value = Value + 1 / NumArray(lIndex)
            End If
        Next

        'Calculate the harmonic mean
        HMean = NumCase / Value

    End Function

    ''' <summary>
    ''' Computes the variance of an array (non-weighted)
    ''' </summary>
    ''' <param name="NumArray"></param>
    ''' <param name="NumCase"></param>
    ''' <returns>the unbiased variance of the data in numarray(first
    ''' sequence number is zero). If above test fails, then Var is returned as
    ''' zero</returns>
    ''' <remarks>Approx 1.5 us/call on P133 for NumCase < 200</remarks>
    Public Function Var(ByRef NumArray As Object, ByVal NumCase As Integer) As Double
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE:    Computes the variance of an array (vector) NumArray (dims NumCase)
        'ARGUMENT:
        '   NumArray() :        The source array
        '   NumCase   :         The desired # of data points
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim iVarIndex As Integer ' Loop variables
        'Number and denominator is a double derived from a sum
        'of integers, but are themselves handled as doubles.
        Dim Num As Double
        Dim Den As Double

        ' Fewer than two points return 0, since the n - 1 divisor needs at least two.
        If NumCase < 2 Then
            Var = 0.0
            Exit Function
        End If

        'Initializing variable before summation
        Den = Nothing
        Num = Nothing
        ' Here Num collects the sum of squares and Den the plain sum, despite their names.
        For iVarIndex = 0 To NumCase - 1
            'Processing data of one case input table
            Num = Num + NumArray(iVarIndex) * NumArray(iVarIndex)
            Den = Den + NumArray(iVarIndex)
        Next

        ' Example: values 1, 2, 3 give Num = 14 and Den = 6, so the variance is (42 - 36)/(3*2) =
        ' 1.
        Var = (NumCase * Num - Den ^ 2) / (NumCase * (NumCase - 1))

    End Function

    ''' <summary>
    ''' Calculates the mean and standard deviation for array NumArray()
    ''' </summary>
    ''' <param name="NumArray">Source array</param>
    ''' <param name="NumCase">The desired number of elements</param>
    ''' <param name="Mean">Output mean of the array</param>
    ''' <param name="Std">Output standard deviation of the array</param>
    ''' <remarks>Approx 2.5 us/call on P133 for NumCase < 20 
    ''' Best suited for small arrays</remarks>
    Public Sub MeanAndSTD(ByRef NumArray As Object, ByRef NumCase As Integer, ByRef Mean As Double, ByRef Std As Double)
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE    : Calculates the mean and standard deviation for array NumArray() exact one-pass
        '             calculation
        ' ARGUMENT:
        '   NumArray():           The source array
        '   NumCase :           The desired number of elements
        '   Mean  :             Output mean of the array with NumCase data points
        '   Std :               Output standard deviation of the array
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer ' Loop variables
        Dim Num As Double ' Sum of the square of numarray elements
        Dim Den As Double ' Sum of numarray elements
        Dim S As Double

        ' A single value is its own mean with a std of 0. The early exit also avoids the NumCase -
        ' 1 = 0 divisor below.
        If NumCase = 1 Then
            Mean = NumArray(0)
            Std = 0.0
            Exit Sub
        End If

        'Initializing variable before summation
        Den = Nothing
        Num = Nothing

        For lIndex = 0 To NumCase - 1
            Num = Num + NumArray(lIndex) * NumArray(lIndex)
            Den = Den + NumArray(lIndex)
        Next lIndex

        ' Example: values 1, 2, 3 give Num = 14 and Den = 6, so S = 42 - 36 = 6, then 6/6 = 1, Std
        ' = 1 and Mean = 2.
        S = NumCase * Num - Den * Den
        ' CDbl makes the product a Double, so NumCase * (NumCase - 1) cannot overflow Integer for
        ' large counts.
        S = S / (NumCase * CDbl(NumCase - 1))
        Std = System.Math.Sqrt(S)
        Mean = Den / NumCase

    End Sub

    ''' <summary>
    ''' Get the one-pass mean and variance for NumCase points
    ''' of the coregionalization matrix XMat
    ''' </summary>
    ''' <param name="XMat"></param>
    ''' <param name="lMatSize"></param>
    ''' <param name="Mean"></param>
    ''' <param name="Std"></param>
    ''' <remarks>Approx 2.5 us/call on P133 for lMatSize < 20 
    ''' Best suited for small arrays</remarks>
    Public Sub MeanAndSTDLM(ByRef XMat(,) As Double, ByVal lMatSize As Integer, ByRef Mean As Double, ByRef Std As Double)
        '//////////////////////////////////////////////////////////////////////////////////////////////
        'PURPOSE    : Get the one-pass mean and variance for NumCase points
        '             of the coregionalization matrix XMat
        'ARGUMENTS  : - XMat     i coregionalization amtrix on input, modified on output
        '             - lMatSize i dimension of Xmat
        '             - Mean     o mean of all matrix 
        '             - Std      o std of all matrix
        '//////////////////////////////////////////////////////////////////////////////////////////////
        Dim lIndex As Integer ' Loop variables
        Dim lIndex2 As Integer ' Loop variables
        Dim Num As Double ' Sum of the square of xmat elements
        Dim Den As Double ' Sum of xmat elements
        Dim Var As Double
        Dim NN As Double ' Number of matrix element

        'Initializing variable before summation
        Den = Nothing
        Num = Nothing

        'Sum only over the lower triangle, without the diagonal
        For lIndex = 1 To lMatSize - 1
            For lIndex2 = 0 To lIndex - 1
                Num = Num + XMat(lIndex, lIndex2) ^ 2
                Den = Den + XMat(lIndex, lIndex2)
            Next lIndex2
        Next lIndex

        'Compute matrix elements
        NN = lMatSize * (lMatSize - 1) / 2
        Var = NN * Num - Den ^ 2
        Var = Var / (NN * (NN - 1.0))
        Std = System.Math.Sqrt(Var)
        Mean = Den / NN

    End Sub

End Module
