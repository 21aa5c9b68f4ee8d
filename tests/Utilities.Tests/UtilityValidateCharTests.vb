Imports Utilities
Imports Xunit

Public Class UtilityValidateCharTests

    ''' <summary>
    ''' A key counts as let through when the filter leaves Handled False, so True means the
    ''' character would be typed into a box already holding pstrText.
    ''' </summary>
    Private Shared Function Typed(ByVal pstrText As String, ByVal pchrKey As Char) As Boolean
        Dim ltxtBox As New TextBox With {.Text = pstrText}
        Dim lobjArgs As New KeyPressEventArgs(pchrKey)
        UtilityKeyEvents.TextBox_Numeric_KeyPress(ltxtBox, lobjArgs)
        Return Not lobjArgs.Handled
    End Function

    ''' <summary>As the order screens call the checks and attach the key filter.</summary>
    <Fact>
    Public Sub VolumeAndPriceAreCheckedAndTheKeyFilterLetsOnlyNumbersThrough()
        Assert.Equal("Success", UtilityValidateChar.ValidateVolume("100", 9999999999, 1, 0, False))
        Assert.Equal("Volume cannot have decimals.", UtilityValidateChar.ValidateVolume("10.5", 9999999999, 1, 0, False))
        Assert.Equal("Volume must be between 1 and 9999999999.", UtilityValidateChar.ValidateVolume("0", 9999999999, 1, 0, False))
        Assert.Equal("Please enter the volume.", UtilityValidateChar.ValidateVolume("", 9999999999, 1, 0, False))
        ' With a minimum of 0 and the last argument True, an empty volume passes instead of being
        ' asked for.
        Assert.Equal("Success", UtilityValidateChar.ValidateVolume("", 9999999999, 0, 0, True))
        Assert.Equal("Success", UtilityValidateChar.ValidatePrice("84.1234", 9999999999.0, -9999999999.0, 4, True))
        ' Without a decimals argument, prices allow two decimals; passing 4 (as above) accepts
        ' 84.1234.
        Assert.Equal("Price cannot have more than 2 decimals.", UtilityValidateChar.ValidatePrice("84.123", 9999999999.0, -9999999999.0))
        Assert.Equal("Invalid price : 8a", UtilityValidateChar.ValidatePrice("8a", 9999999999.0, 0.0, 4))

        Assert.True(Typed("12", "7"c))
        Assert.True(Typed("12", ControlChars.Back))
        Assert.True(Typed("12", "."c))
        ' A second decimal point is refused, and so are a minus sign and letters.
        Assert.False(Typed("12.5", "."c))
        Assert.False(Typed("12", "-"c))
        Assert.False(Typed("12", "a"c))
    End Sub

    <Fact>
    Public Sub ShiftDecimalInTextCutsToWholeUnits()
        ' The text is moved two places and cut, not rounded: 12.3456 gives 1234, 12.5 is padded to
        ' 1250, -0.5 gives -50 and an empty text gives "0".
        Assert.Equal("1234", ShiftDecimalInText("12.34", 2))
        Assert.Equal("1250", ShiftDecimalInText("12.5", 2))
        Assert.Equal("1234", ShiftDecimalInText("12.3456", 2))
        Assert.Equal("-50", ShiftDecimalInText("-0.5", 2))
        Assert.Equal("0", ShiftDecimalInText("", 2))
        ' 1.239 becomes 1.23, not 1.24, since digits past the precision are dropped.
        Assert.Equal(1.23, GetExactPrecisionWithoutRounding("1.239", 2))
    End Sub

End Class
