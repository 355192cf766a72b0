''' <summary>
''' Converts one number between pairs of units. The caller sets ValueToConvert, WhatConv and
''' Reverse, calls DoConversion, and then reads ConvertedValue or ConvertedValue_String.
''' DoConversion compares the lowercased WhatConv with a fixed set of keys such as "in-mm" or
''' "°f-°c". Each key names a left unit and a right unit, and Reverse flips the direction so one key
''' serves both ways. Most keys multiply by a factor going forward and divide by it in reverse,
''' while a few use an offset, a chain of factors or a square root. A matched key may also set how
''' many decimals the result is rounded to, and both outputs are filled from that same rounded
''' value.
''' </summary>
Public Class clsConverter
    ''' <summary>
    ''' DoConversion reads this input once and never writes it back, so repeated calls with
    ''' unchanged inputs give the same outputs.
    ''' </summary>
    Private m_ValueToConvert As Double
    Public Property ValueToConvert() As Double
        Get
            Return m_ValueToConvert
        End Get
        Set(ByVal value As Double)
            m_ValueToConvert = value
        End Set
    End Property

    ''' <summary>
    ''' After DoConversion this holds the same result as ConvertedValue, in text form.
    ''' </summary>
    Private m_ConvertedValue_String As String
    Public Property ConvertedValue_String() As String
        Get
            Return m_ConvertedValue_String
        End Get
        Set(ByVal value As String)
            m_ConvertedValue_String = value
        End Set
    End Property

    ''' <summary>
    ''' Stays 0 until DoConversion first runs, since a Double field starts at zero.
    ''' </summary>
    Private m_ConvertedValue As Double
    Public Property ConvertedValue() As Double
        Get
            Return m_ConvertedValue
        End Get
        Set(ByVal value As Double)
            m_ConvertedValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, so calling DoConversion before WhatConv is set throws when
    ''' WhatConv.ToLower is evaluated.
    ''' </summary>
    Private m_WhatConv As String
    Public Property WhatConv() As String
        Get
            Return m_WhatConv
        End Get
        Set(ByVal value As String)
            ' InStr returns the 1-based position of the first "(" or 0 when there is none, and VB
            ' treats any nonzero number as True, so only labels that contain a parenthesis are
            ' cut.
            If InStr(value, "(") Then
                ' Keeps the trimmed text before the parenthesis, so "in-mm (inches to
                ' millimetres)" is stored as "in-mm". A value that starts with "(" becomes an
                ' empty string and matches no key. Case is kept here, and DoConversion lowercases
                ' the key when it compares.
                value = Trim(Left(value, InStr(value, "(") - 1))
            End If
            m_WhatConv = value
        End Set
    End Property

    ''' <summary>
    ''' False converts from the left unit of the key to the right one, and True converts from right
    ''' to left.
    ''' </summary>
    Private m_Reverse As Boolean
    Public Property Reverse() As Boolean
        Get
            Return m_Reverse
        End Get
        Set(ByVal value As Boolean)
            m_Reverse = value
        End Set
    End Property
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Each key is tested by its own If rather than by an ElseIf chain. All keys are distinct, so
    ''' at most one block changes x. A key that matches nothing leaves x equal to the input, which
    ''' is then returned unchanged and unrounded.
    ''' </summary>
    Public Sub DoConversion()
        Dim x As Double
        Dim y As String
        ' A value of 0 means "do not round" rather than "round to a whole number", so keys that
        ' never set Decimals return full precision.
        Dim Decimals As Integer

        ' Works on a local copy, so ValueToConvert is left as the caller set it.
        x = ValueToConvert
        Decimals = 0
        ' Going forward, 2 gives 50.8, and in reverse 50.8 gives 2 again. No Decimals is set, so
        ' the result is not rounded.
        If WhatConv.ToLower = "in-mm" Then
            If Reverse = False Then
                x = x * 25.4
            Else
                x = x / 25.4
            End If
        End If
        If WhatConv.ToLower = "in-m" Then
            If Reverse = False Then
                ' Goes through millimetres and then divides by 1000, so 10 gives 254 / 1000 =
                ' 0.254. The reverse divides by 0.0254 in one step, which is the same overall
                ' factor.
                x = (x * 25.4) / 1000
            Else
                x = x / 0.0254
            End If
        End If
        If WhatConv.ToLower = "ft-mm" Then
            If Reverse = False Then
                x = x * 304.8
            Else
                x = x / 304.8
            End If
        End If
        If WhatConv.ToLower = "ft-m" Then
            If Reverse = False Then
                x = (x * 304.8) / 1000
            Else
                x = x / 0.3048
            End If
        End If
        If WhatConv.ToLower = "yd-m" Then
            If Reverse = False Then
                x = x * 0.9144
            Else
                x = x / 0.9144
            End If
        End If
        If WhatConv.ToLower = "yd-mm" Then
            If Reverse = False Then
                ' Goes through metres and then scales by 1000, so 2 gives 1.8288 and then 1828.8.
                x = (x * 0.9144) * 1000
            Else
                x = (x / 1000) / 0.9144
            End If
        End If
        If WhatConv.ToLower = "yd-ft" Then
            If Reverse = False Then
                ' Converts yards to millimetres and then divides by millimetres per foot, so 1
                ' gives 914.4 / 304.8 = 3, apart from floating-point error. The reverse runs the
                ' same chain backwards.
                x = ((x * 0.9144) * 1000) / 304.8
            Else
                x = ((x * 304.8) / 1000) / 0.9144
            End If
        End If
        If WhatConv.ToLower = "mile-km" Then
            If Reverse = False Then
                x = x * 1.609344
            Else
                x = x / 1.609344
            End If
            ' Rounded to 7 decimals. For example, 3 gives 4.828032, which already fits.
            Decimals = 7
        End If
        If WhatConv.ToLower = "mile-m" Then
            If Reverse = False Then
                x = (x * 1.609344) * 1000
            Else
                x = (x / 1000) / 1.609344
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "mil-micrometre" Then
            If Reverse = False Then
                ' Uses the same 25.4 factor as "in-mm", because a mil and a micrometre are each a
                ' thousandth of an inch and of a millimetre.
                x = x * 25.4
            Else
                x = x / 25.4
            End If
        End If

        'area
        If WhatConv.ToLower = "in²-mm²" Then
            If Reverse = False Then
                x = x * 645.16
            Else
                x = x / 645.16
            End If
        End If
        If WhatConv.ToLower = "in²-m²" Then
            If Reverse = False Then
                ' Divides by 144 to get square feet and then applies the "ft²-m²" factor. So 144
                ' gives 0.09290304, which the 8-decimal rounding leaves intact.
                x = (x / 144) * 0.09290304
            Else
                x = (x / 0.09290304) * 144
            End If
            Decimals = 8
        End If
        If WhatConv.ToLower = "ft²-mm²" Then
            If Reverse = False Then
                ' Multiplies by 144 to get square inches and then applies the square-inch factor,
                ' so 1 gives 92903.04.
                x = (x * 144) * 645.16
            Else
                x = (x / 645.16) / 144
            End If
        End If
        If WhatConv.ToLower = "ft²-m²" Then
            If Reverse = False Then
                x = x * 0.09290304
            Else
                x = x / 0.09290304
            End If
            Decimals = 8
        End If
        If WhatConv.ToLower = "yd²-mm²" Then
            If Reverse = False Then
                ' Goes through square metres and then scales by 1000000, so 1 gives 836127.4.
                x = (x * 0.8361274) * 1000000
            Else
                x = (x / 0.8361274) / 1000000
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "yd²-m²" Then
            If Reverse = False Then
                x = x * 0.8361274
            Else
                x = x / 0.8361274
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "mi²-km²" Then
            If Reverse = False Then
                x = x * 2.58999
            Else
                x = x / 2.58999
            End If
            Decimals = 6
        End If
        If WhatConv.ToLower = "acre-ha" Then
            If Reverse = False Then
                x = x * 0.4046856
            Else
                x = x / 0.4046856
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "acre-m²" Then
            If Reverse = False Then
                ' Converts to hectares and then multiplies by 10000, so 1 gives 4046.856.
                x = (x * 0.4046856) * 10000
            Else
                x = (x / 10000) / 0.4046856
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "mi²-ha" Then
            If Reverse = False Then
                x = x * 259
            Else
                x = x / 259
            End If
        End If

        'volume
        If WhatConv.ToLower = "in³-mm³" Then
            If Reverse = False Then
                x = x * 16387
            Else
                x = x / 16387
            End If
            ' In reverse, 1 gives 1 / 16387 ≈ 0.0000610, which rounds to 0.00006 at 5 decimals.
            Decimals = 5
        End If
        If WhatConv.ToLower = "in³-m³" Then
            If Reverse = False Then
                ' Divides by 1728 to get cubic feet first, so 1728 gives 0.028317.
                x = (x / 1728) * 0.028317
            Else
                x = (x / 0.028317) * 1728
            End If
            Decimals = 6
        End If
        If WhatConv.ToLower = "in³-ml" Then
            If Reverse = False Then
                x = x * 16.387
            Else
                x = x / 16.387
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "ft³-mm³" Then
            If Reverse = False Then
                ' Multiplies by 1728 and then by the "in³-mm³" factor, so 1 gives 28316736.
                x = (x * 1728) * 16387
            Else
                x = (x / 16387) / 1728
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "ft³-m³" Then
            If Reverse = False Then
                x = x * 0.028317
            Else
                x = x / 0.028317
            End If
            Decimals = 6
        End If
        If WhatConv.ToLower = "ft³-ml" Then
            If Reverse = False Then
                x = (x * 1728) * 16.387
            Else
                x = (x / 16.387) / 1728
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "in³-l" Then
            If Reverse = False Then
                x = (x / 1728) * 28.3168
            Else
                x = (x / 28.3168) * 1728
            End If
            Decimals = 6
        End If
        If WhatConv.ToLower = "ft³-l" Then
            If Reverse = False Then
                x = x * 28.3168
            Else
                x = x / 28.3168
            End If
            Decimals = 6
        End If
        If WhatConv.ToLower = "yd³-l" Then
            If Reverse = False Then
                ' Multiplies by 27 before the cubic-foot-to-litre factor, so 1 gives 764.5536.
                x = (x * 27) * 28.3168
            Else
                x = (x / 28.3168) / 27
            End If
            Decimals = 6
        End If
        If WhatConv.ToLower = "yd³-mm³" Then
            If Reverse = False Then
                x = (x * 0.76456) * 1000000000
            Else
                x = (x / 0.76456) / 1000000000
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "yd³-m³" Then
            If Reverse = False Then
                x = x * 0.76456
            Else
                x = x / 0.76456
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "acre.ft-m³" Then
            If Reverse = False Then
                x = x * 1233.482
            Else
                x = x / 1233.482
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "yd³-ml" Then
            If Reverse = False Then
                ' Goes through cubic millimetres and then divides by 1000, so 1 gives 764560000 /
                ' 1000 = 764560. The reverse undoes each step in the opposite order.
                x = ((x * 0.76456) * 1000000000) / 1000
            Else
                x = ((x * 1000) / 1000000000) / 0.76456
            End If
            Decimals = 5
        End If


        'Density
        If WhatConv.ToLower = "lb/ft²-kg/m²" Then
            If Reverse = False Then
                x = x * 4.88243
            Else
                x = x / 4.88243
            End If
            Decimals = 6
        End If
        If WhatConv.ToLower = "lb/ft³-kg/m³" Then
            If Reverse = False Then
                x = x * 16.0185
            Else
                x = x / 16.0185
            End If
            Decimals = 6
        End If

        'Linear weight
        If WhatConv.ToLower = "lb/ft-kg/m" Then
            If Reverse = False Then
                x = x * 1.488243
            Else
                x = x / 1.488243
            End If
            Decimals = 7
        End If

        'mass
        If WhatConv.ToLower = "lb-kg" Then
            If Reverse = False Then
                x = x * 0.45359237
            Else
                x = x / 0.45359237
            End If
            Decimals = 8
        End If
        If WhatConv.ToLower = "lb/yd³-kg/m³" Then
            If Reverse = False Then
                x = x * 0.593276
            Else
                x = x / 0.593276
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "oz/ft²-g/m²" Then
            If Reverse = False Then
                x = x * 305.15
            Else
                x = x / 305.15
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "ton-tonne" Then
            If Reverse = False Then
                x = x * 0.90718474
            Else
                x = x / 0.90718474
            End If
            Decimals = 8
        End If


        'Force, axial stress
        If WhatConv.ToLower = "ton-kn" Then
            If Reverse = False Then
                ' Multiplies by 2000 and by the "lb-n" factor, then divides by 1000, so 1 gives
                ' 8896.444 / 1000 = 8.896444.
                x = ((x * 2000) * 4.448222) / 1000
            Else
                x = ((x * 1000) / 4.448222) / 2000
            End If
            Decimals = 7
        End If


        'Force, line load
        If WhatConv.ToLower = "kip-kn" Then
            If Reverse = False Then
                x = x * 4.448222
            Else
                x = x / 4.448222
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "lb/ft-n/m" Then
            If Reverse = False Then
                x = x * 14.5939
            Else
                x = x / 14.5939
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "lb/ft-kn/m" Then
            If Reverse = False Then
                ' Uses the "lb/ft-n/m" factor with a further division by 1000, so 1 gives
                ' 0.0145939.
                x = (x * 14.5939) / 1000
            Else
                x = (x / 14.5939) * 1000
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "lb-n" Then
            If Reverse = False Then
                x = x * 4.448222
            Else
                x = x / 4.448222
            End If
            Decimals = 7
        End If

        'force, volumetric load
        If WhatConv.ToLower = "lb/yd³-kn/m³" Then
            If Reverse = False Then
                x = x * 0.00582
            Else
                x = x / 0.00582
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "lb/ft³-kn/m³" Then
            If Reverse = False Then
                x = x * 0.1570875
            Else
                x = x / 0.1570875
            End If
            Decimals = 7
        End If

        'force, unit stress
        If WhatConv.ToLower = "kip/in²-mpa" Then
            If Reverse = False Then
                x = x * 6.894758
            Else
                x = x / 6.894758
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "lb/ft²-kpa" Then
            If Reverse = False Then
                x = x * 0.0478803
            Else
                x = x / 0.0478803
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "lb/in²-kpa" Then
            If Reverse = False Then
                x = x * 6.894758
            Else
                x = x / 6.894758
            End If
            Decimals = 7
        End If


        'moment
        If WhatConv.ToLower = "ft/lb-nm" Then
            If Reverse = False Then
                x = x * 1.355818
            Else
                x = x / 1.355818
            End If
            Decimals = 7
        End If


        'section properties
        If WhatConv.ToLower = "in³/ft-mm³/m" Then
            ' The factor equals 16387.064 / 0.3048. The "in³/ft-mm³/mm" key below uses this value
            ' divided by a further 1000.
            If Reverse = False Then
                x = x * 53763.3333333333
            Else
                x = x / 53763.3333333333
            End If
            ' 15 is the most decimals Math.Round accepts for a Double, and no key asks for more.
            Decimals = 15
        End If
        If WhatConv.ToLower = "in^4-mm^4" Then
            ' The factor is 25.4 to the fourth power, or 645.16 squared. Neither this key nor the
            ' "in4-mm4" key sets Decimals, so both return unrounded products.
            If Reverse = False Then
                x = x * 416231.4255999999
            Else
                x = x / 416231.4255999999
            End If
        End If
        ' The factor equals 416231.4256 / 0.3048, which is the fourth-power factor per 0.3048. The
        ' "in^4/ft-mm^4/mm" key uses it divided by a further 1000.
        If WhatConv.ToLower = "in4/ft-mm4/m" Then
            If Reverse = False Then
                x = x * 1365588.66666667
            Else
                x = x / 1365588.66666667
            End If
            Decimals = 15
        End If
        If WhatConv.ToLower = "in4-mm4" Then
            If Reverse = False Then
                x = x * 416231.4256
            Else
                x = x / 416231.4256
            End If
        End If
        If WhatConv.ToLower = "in³/ft-mm³/mm" Then
            If Reverse = False Then
                x = x * 53.7633333333333
            Else
                x = x / 53.7633333333333
            End If
            Decimals = 15
        End If
        If WhatConv.ToLower = "in^4/ft-mm^4/mm" Then
            If Reverse = False Then
                x = x * 1365.58866666667
            Else
                x = x / 1365.58866666667
            End If
            Decimals = 15
        End If
        If WhatConv.ToLower = "in³/in-mm³/mm" Then
            If Reverse = False Then
                ' The factor is 645.16, which is 25.4 squared.
                x = x * 645.16
            Else
                x = x / 645.16
            End If
        End If
        If WhatConv.ToLower = "in4/in-mm4/mm" Then
            If Reverse = False Then
                ' The factor is 25.4 cubed, so 1 gives 16387.064.
                x = x * 16387.064
            Else
                x = x / 16387.064
            End If
        End If

        'Miscellaneous conversions
        If WhatConv.ToLower = "n-in" Then
            If Reverse = False Then
                ' Multiplies by 3 and then by 3.2, so 1 gives 9.6. This matches "pi-n" in reverse
                ' followed by "pi-in".
                x = (x * 3) * 3.2
            Else
                x = (x / 3.2) / 3
            End If
        End If
        If WhatConv.ToLower = "n-mm" Then
            If Reverse = False Then
                ' 243.84 equals 3 × 3.2 × 25.4, so this key matches "n-in" followed by "in-mm".
                x = x * 243.84
            Else
                x = x / 243.84
            End If
        End If
        If WhatConv.ToLower = "pi-in" Then
            If Reverse = False Then
                x = x * 3.2
            Else
                x = x / 3.2
            End If
        End If
        If WhatConv.ToLower = "pi-mm" Then
            If Reverse = False Then
                x = (x * 3.2) * 25.4
            Else
                x = (x / 25.4) / 3.2
            End If
        End If
        If WhatConv.ToLower = "pi-n" Then
            If Reverse = False Then
                ' Forward divides by 3 and reverse multiplies, so 9 gives 3.
                x = x / 3
            Else
                x = x * 3
            End If
        End If

        If WhatConv.ToLower = "tl-pi-in" Then
            If Reverse = False Then
                ' Multiplies by the pi constant and then divides by 25.4, so 25.4 gives
                ' 3.141592659 before rounding to 10 decimals. "tl-pi-mm" is the same without the
                ' division.
                x = (x * 3.141592659) / 25.4
            Else
                x = (x * 25.4) / 3.141592659
            End If
            Decimals = 10
        End If
        If WhatConv.ToLower = "tl-pi-mm" Then
            If Reverse = False Then
                x = x * 3.141592659
            Else
                x = x / 3.141592659
            End If
            Decimals = 10
        End If
        If WhatConv.ToLower = "ton/ft²-kpa" Then
            If Reverse = False Then
                x = x * 95.76053
            Else
                x = x / 95.76053
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "kip/ft²-mpa" Then
            If Reverse = False Then
                ' The ×1000 and ÷1000 cancel, leaving the "lb/ft²-kpa" factor, so 10 gives
                ' 0.478803.
                x = ((x * 1000) * 0.0478803) / 1000
            Else
                x = ((x / 0.0478803) / 1000) * 1000
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "gateleakage" Then
            If Reverse = False Then
                ' Multiplies by the "us gal-l" factor and divides by 0.3048, so 1 gives about
                ' 12.418983. The reverse swaps both operations.
                x = ((x * 3.785306) / 0.3048)
            Else
                x = ((x * 0.3048) / 3.785306)
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "pipeleakage" Then
            If Reverse = False Then
                ' Applies the gallon factor and then divides by 25.4 and by 1.60935. The reverse
                ' undoes each step in the opposite order.
                x = ((x * 3.785306) / 25.4) / 1.60935
            Else
                x = ((x / 3.785306) * 25.4) * 1.60935
            End If
            Decimals = 7
        End If

        'flow, volumetric
        If WhatConv.ToLower = "us gal-l" Then
            ' This gallon factor is shared by every "us gal" key and by both leakage keys above.
            If Reverse = False Then
                x = x * 3.785306
            Else
                x = x / 3.785306
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "us gal-ml" Then
            If Reverse = False Then
                x = (x * 3.785306) * 1000
            Else
                x = (x / 3.785306) / 1000
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "us gal-m³" Then
            If Reverse = False Then
                x = ((x * 3.785306) / 1000)
            Else
                x = ((x * 1000) / 3.785306)
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "cdn gal-l" Then
            If Reverse = False Then
                x = x * 4.546087
            Else
                x = x / 4.546087
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "cdn gal-ml" Then
            If Reverse = False Then
                x = (x * 4.546087) * 1000
            Else
                x = (x / 4.546087) / 1000
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "cdn gal-m³" Then
            If Reverse = False Then
                x = (x * 4.546087) / 1000
            Else
                x = (x * 1000) / 4.546087
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "us gal/min-m³/s" Then
            If Reverse = False Then
                ' Converts gallons to litres, then divides by 1000 for cubic metres and by 60 for
                ' seconds. So 60 gives 0.003785306, which rounds to 0.0037853 at 7 decimals.
                x = ((x * 3.785306) / 1000) / 60
            Else
                x = ((x * 60) * 1000) / 3.785306
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "cdn gal/min-m³/s" Then
            If Reverse = False Then
                x = ((x * 4.546087) / 1000) / 60
            Else
                ' The reverse multiplies by 60 after the litre step, so 0.001 gives about 13.198.
                x = ((x * 1000) / 4.546087) * 60
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "in²/in-mm²/mm" Then
            If Reverse = False Then
                x = x * 25.4
            Else
                x = x / 25.4
            End If
            Decimals = 15
        End If
        If WhatConv.ToLower = "in²/ft-mm²/mm" Then
            If Reverse = False Then
                ' Multiplies by 25.4 and divides by 12, so 12 gives 25.4.
                x = (x * 25.4) / 12
            Else
                x = (x / 25.4) * 12
            End If
            Decimals = 15
        End If
        If WhatConv.ToLower = "in²/ft-mm²/m" Then
            If Reverse = False Then
                x = ((x * 25.4) / 12) * 1000
            Else
                x = ((x / 25.4) * 12) / 1000
            End If
            Decimals = 15
        End If
        If WhatConv.ToLower = "in.lb-n.mm" Then
            If Reverse = False Then
                x = (x * 25.4) * 4.448222
            Else
                x = (x / 25.4) / 4.448222
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "k.ft/ft-kn.m/m" Then
            If Reverse = False Then
                x = x * 4.448222
            Else
                x = x / 4.448222
            End If
            Decimals = 7
        End If

        'For bearing pile analyses
        If WhatConv.ToLower = "dftdm" Then
            If Reverse = False Then
                ' Goes in the opposite direction to "ft-m": forward divides by 0.3048, so 0.3048
                ' gives 1.
                x = x / 0.3048
            Else
                x = x * 0.3048
            End If
            Decimals = 15
        End If
        If WhatConv.ToLower = "dft²dm²" Then
            If Reverse = False Then
                x = x / 0.09290304
            Else
                x = x * 0.09290304
                Decimals = 9
            End If
        End If
        If WhatConv.ToLower = "s-in" Then
            If Reverse = False Then
                ' Multiplies by 425 and then divides by 25.4, so 1 gives about 16.7323 before
                ' 15-decimal rounding. "s-mm" is the same without the division.
                x = (x * 425) / 25.4
            Else
                x = (x * 25.4) / 425
            End If
            Decimals = 15
        End If
        If WhatConv.ToLower = "s-mm" Then
            If Reverse = False Then
                x = x * 425
            Else
                x = x / 425
            End If
            Decimals = 15
        End If

        If WhatConv.ToLower = "°f-°c" Then
            If Reverse = False Then
                ' Subtracts the 32 offset before scaling, so 212 gives 180 × 5 / 9 = 100. The
                ' reverse scales first and then adds 32, which turns 100 back into 212.
                x = ((x - 32) * 5) / 9
            Else
                x = ((x * 9) / 5) + 32
            End If
            Decimals = 15
        End If

        If WhatConv.ToLower = "ft.lb-n.m" Then
            If Reverse = False Then
                x = x * 1.355818
            Else
                x = x / 1.355818
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "in.lb-n.m" Then
            If Reverse = False Then
                ' Divides by 12 and then applies the "ft.lb-n.m" factor, so 12 gives 1.355818.
                x = (x / 12) * 1.355818
            Else
                x = (x * 12) / 1.355818
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "ft.lb-joules" Then
            If Reverse = False Then
                x = x * 1.355818
            Else
                x = x / 1.355818
            End If
            Decimals = 7
        End If
        If WhatConv.ToLower = "in.lb-joules" Then
            If Reverse = False Then
                x = (x / 12) * 1.355818
            Else
                x = (x * 12) / 1.355818
            End If
            Decimals = 7
        End If

        ' The setter keeps this key's comma and space because it only cuts at "(". Forward is an
        ' inverse square, so 60 gives 14490 / 3600 = 4.025, and the reverse turns 4.025 back into
        ' Sqrt(3600) = 60. An input of 0 gives infinity rather than an error, and a negative
        ' reverse input makes Math.Sqrt return NaN.
        If WhatConv.ToLower = "bpm-stroke, ft" Then
            If Reverse = False Then
                x = 14490 / (x ^ 2)
            Else
                x = Math.Sqrt(14490 / x)
            End If
            Decimals = 5
        End If
        If WhatConv.ToLower = "bpm-stroke, m" Then
            If Reverse = False Then
                ' Scales the foot result by 304.8 / 1000, so 60 gives 4.025 × 0.3048 = 1.22682.
                ' The reverse converts back to feet before the square root, so 1.22682 gives 60.
                x = (14490 / (x ^ 2)) * 304.8 / 1000
            Else
                x = Math.Sqrt(14490 / ((x * 1000) / 304.8))
            End If
            Decimals = 5
        End If

        If WhatConv.ToLower = "ft.lb-tonne.m" Then
            If Reverse = False Then
                ' Forward divides rather than multiplies, so 7233.0138 gives 1.
                x = x / 7233.0138
            Else
                x = x * 7233.0138
            End If
            Decimals = 8
        End If

        ' Both spellings share one block through Or. Because the comparison uses lowercased text,
        ' "PSI-bar" also matches. Going forward, 14.5037738007 gives 1.
        If WhatConv.ToLower = "psi-bar" Or WhatConv.ToLower = "lb/in²-bar" Then
            If Reverse = False Then
                x = x / 14.5037738007
            Else
                x = x * 14.5037738007
            End If
            Decimals = 12
        End If

        ' y is a String, so this implicit conversion turns the unrounded Double into text. It is
        ' replaced below only when the matched key set Decimals.
        y = x
        If Decimals <> 0 Then
            ' Math.Round rounds halves to the even digit by default, and NaN or infinity pass
            ' through it unchanged.
            y = Math.Round(x, Decimals)
        End If
        ' Converts the text in y back to a Double. Both outputs come from the same y, so they
        ' describe the same rounded result.
        ConvertedValue = y
        ConvertedValue_String = y
    End Sub
End Class
