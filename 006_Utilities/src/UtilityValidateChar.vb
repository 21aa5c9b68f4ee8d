Imports System.Globalization

''' <summary>
''' Checks of the numbers typed into the order screens. Each check returns "Success" or the text of
''' the error, which the screens show (prefixed with the field's name for volumes).
''' </summary>
Public Module UtilityValidateChar

    Public Const VALIDATION_SUCCESS As String = "Success"

    ''' <summary>
    ''' A volume: a number from pdblMin to pdblMax with at most pintDecimals decimals (none by
    ''' default). Blank passes only when pblnAllowBlank is set.
    ''' </summary>
    Public Function ValidateVolume(ByVal pstrValue As String, ByVal pdblMax As Double, ByVal pdblMin As Double, Optional ByVal pintDecimals As Integer = 0, Optional ByVal pblnAllowBlank As Boolean = False) As String
        Return ValidateNumber(pstrValue, pdblMax, pdblMin, pintDecimals, pblnAllowBlank, "Volume")
    End Function

    ''' <summary>
    ''' A price: a number from pdblMin to pdblMax with at most pintDecimals decimals (two by default).
    ''' Blank passes unless pblnAllowBlank is cleared.
    ''' </summary>
    Public Function ValidatePrice(ByVal pstrValue As String, ByVal pdblMax As Double, ByVal pdblMin As Double, Optional ByVal pintDecimals As Integer = 2, Optional ByVal pblnAllowBlank As Boolean = True) As String
        Return ValidateNumber(pstrValue, pdblMax, pdblMin, pintDecimals, pblnAllowBlank, "Price")
    End Function

    Private Function ValidateNumber(ByVal pstrValue As String, ByVal pdblMax As Double, ByVal pdblMin As Double, ByVal pintDecimals As Integer, ByVal pblnAllowBlank As Boolean, ByVal pstrWhat As String) As String
        Dim ldecValue As Decimal
        pstrValue = If(pstrValue, "").Trim
        If pstrValue.Length = 0 Then
            If pblnAllowBlank Then Return VALIDATION_SUCCESS
            Return "Please enter the " & pstrWhat.ToLower & "."
        End If
        If Not Decimal.TryParse(pstrValue, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, ldecValue) Then
            Return "Invalid " & pstrWhat.ToLower & " : " & pstrValue
        End If
        Dim lintDot As Integer = pstrValue.IndexOf("."c)
        ' A price's trailing zeros are not counted ("60135.0000" has no decimals); a volume's are.
        If lintDot >= 0 AndAlso If(pstrWhat = "Price", pstrValue.TrimEnd("0"c), pstrValue).Length - lintDot - 1 > pintDecimals Then
            If pintDecimals = 0 Then Return pstrWhat & " cannot have decimals."
            Return pstrWhat & " cannot have more than " & pintDecimals & " decimals."
        End If
        If ldecValue < CDec(pdblMin) OrElse ldecValue > CDec(pdblMax) Then
            Return pstrWhat & " must be between " & pdblMin.ToString(CultureInfo.InvariantCulture) & " and " & pdblMax.ToString(CultureInfo.InvariantCulture) & "."
        End If
        Return VALIDATION_SUCCESS
    End Function

    ''' <summary>
    ''' The number in units of 10^-pintPlaces as whole text: "12.34" with 2 gives "1234", "12.5"
    ''' gives "1250"; further decimals are cut off and blank gives "0".
    ''' </summary>
    Public Function ShiftDecimalInText(ByVal pstrValue As String, ByVal pintPlaces As Integer) As String
        pstrValue = If(pstrValue, "").Trim
        Dim lstrSign As String = ""
        If pstrValue.StartsWith("-") Then
            lstrSign = "-"
            pstrValue = pstrValue.Substring(1)
        End If
        Dim lstrParts As String() = pstrValue.Split("."c)
        Dim lstrDecimals As String = If(lstrParts.Length > 1, lstrParts(1), "").PadRight(pintPlaces, "0"c).Substring(0, pintPlaces)
        Dim lstrResult As String = (lstrParts(0) & lstrDecimals).TrimStart("0"c)
        If lstrResult.Length = 0 Then Return "0"
        Return lstrSign & lstrResult
    End Function

    ''' <summary>
    ''' The number cut (not rounded) to pintDigits decimals: "1.239" with 2 gives 1.23.
    ''' </summary>
    Public Function GetExactPrecisionWithoutRounding(ByVal pstrValue As String, ByVal pintDigits As Integer) As Double
        Dim ldecValue As Decimal = Decimal.Parse(CStr(pstrValue).Trim, NumberStyles.Float, CultureInfo.InvariantCulture)
        Dim ldecScale As Decimal = CDec(Math.Pow(10, pintDigits))
        Return CDbl(Decimal.Truncate(ldecValue * ldecScale) / ldecScale)
    End Function

End Module
