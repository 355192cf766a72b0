Imports Xunit

''' <summary>
''' The calculator's unit conversion, called as frmCalculator's Convert buttons call it: the whole
''' list item text into WhatConv, then Reverse, ValueToConvert, DoConversion, ConvertedValue_String.
''' </summary>
Public Class ConverterTests

    ''' <summary>
    ''' A new clsConverter per call keeps WhatConv, Reverse and the value from carrying over between
    ''' asserts; the result is read back as text, so each assert compares exact strings.
    ''' </summary>
    Private Shared Function Convert(ByVal Item As String, ByVal Value As Double, ByVal Reverse As Boolean) As String
        Dim Converter As New clsConverter
        Converter.WhatConv = Item
        Converter.Reverse = Reverse
        Converter.ValueToConvert = Value
        Converter.DoConversion()
        Return Converter.ConvertedValue_String
    End Function

    <Fact>
    Public Sub ConvertsOneItemForwardAndBack()
        Assert.Equal("25.4", Convert("in-mm (inches to or from millimetres)", 1, False))
        ' Reverse True runs the same item backwards, so 25.4 mm gives back 1 inch.
        Assert.Equal("1", Convert("in-mm (inches to or from millimetres)", 25.4, True))
    End Sub

    <Fact>
    Public Sub RoundsOnlyBranchesThatSetDecimals()
        ' ft³-m³ rounds to 6 decimals; in-mm sets none and keeps every digit.
        Assert.Equal("35.314475", Convert("ft³-m³ (cu. feet to or from cu. metres)", 1, True))
        ' The expected text comes from CStr on the same quotient, so the test holds for whatever
        ' digits CStr prints rather than a fixed literal.
        Assert.Equal(CStr(1 / 25.4), Convert("in-mm (inches to or from millimetres)", 1, True))
    End Sub

    <Fact>
    Public Sub TemperatureKeepsTheOffset()
        Const Item As String = "°F-°C (degrees fahrenheit to or from degrees celcius)"
        Assert.Equal("100", Convert(Item, 212, False))
        ' 32 °F going to 0 as well as 212 to 100 means a plain scale factor without the 32 offset
        ' would fail here.
        Assert.Equal("0", Convert(Item, 32, False))
        Assert.Equal("212", Convert(Item, 100, True))
    End Sub

    <Fact>
    Public Sub PileBlowsPerMinuteGiveTheStroke()
        Const Item As String = "BPM-Stroke, ft (blows per minute to or from ram stroke in feet)"
        ' 60 blows per minute gives a 4.025 ft stroke; the metres item expects 1.22682, which is
        ' 4.025 × 0.3048.
        Assert.Equal("4.025", Convert(Item, 60, False))
        Assert.Equal("60", Convert(Item, 4.025, True))
        Assert.Equal("1.22682", Convert("BPM-Stroke, m (blows per minute to or from ram stroke in metres)", 60, False))
    End Sub

    <Fact>
    Public Sub PsiAndPoundsPerSquareInchShareTheBarBranch()
        Assert.Equal("1", Convert("psi-bar (pounds per square inch to or from bars)", 14.5037738007, False))
        ' The bare key with no description gives the same result as the psi item.
        Assert.Equal("1", Convert("lb/in²-bar", 14.5037738007, False))
        Assert.Equal("14.5037738007", Convert("lb/in²-bar", 1, True))
    End Sub

    <Fact>
    Public Sub UnknownKeyLeavesTheValue()
        ' An item the converter does not match comes back as the input value unchanged.
        Assert.Equal("3.14159", Convert("furlong-m (furlongs to or from metres)", 3.14159, False))
    End Sub

    <Fact>
    Public Sub CubicYardsAndPoundsPerCubicYardUseTheirOwnFactors()
        ' 2 cubic yards to 1529120000 mm³ is 764560000 mm³ a yard, and 10 lb/yd³ to 5.93276 kg/m³
        ' is 0.593276 a unit.
        Assert.Equal("1529120000", Convert("yd³-mm³ (cu. yards to or from cu. millimetres)", 2, False))
        Assert.Equal("2", Convert("yd³-mm³ (cu. yards to or from cu. millimetres)", 1529120000, True))
        Assert.Equal("5.93276", Convert("lb/yd³-kg/m³ (lbs per cu. yard to or from kilograms per cu. metre)", 10, False))
        Assert.Equal("10", Convert("lb/yd³-kg/m³ (lbs per cu. yard to or from kilograms per cu. metre)", 5.93276, True))
    End Sub

End Class
