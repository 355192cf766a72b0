' Runs a small calculator window that also converts the displayed number between units. Typed
' text, control keys and on-screen buttons all feed DoKeyPress, which builds the display in
' txtResult and keeps a pending operation in three string fields: the first operand, the operator
' and the second operand. DoCalculatorEquals applies the pending operator to the stored first
' operand and the current display, then marks the result with the "=" operator so the next digit
' starts a fresh entry. Two combo boxes pick a category and then a conversion, and the chosen
' item's text both labels the two convert buttons and is handed to the converter, whose result
' replaces the display.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input


Partial Public Class frmCalculator

    ''' <summary>
    ''' Backing field for Converter; it stays Nothing until the property is first read, so no
    ''' converter exists unless a conversion is run.
    ''' </summary>
    Private m_Converter As clsConverter

    ''' <summary>
    ''' The first operand's display text, captured when an operator key is pressed. "" means no
    ''' operation is pending, which is what stops DoCalculatorEquals from doing any arithmetic.
    ''' </summary>
    Private m_Val1 As String = ""
    ''' <summary>
    ''' The pending operator: "" when none, one of / + - * while waiting for the second operand, or
    ''' "=" once a result or a converted value is on display.
    ''' </summary>
    Private m_Op As String = ""
    ''' <summary>
    ''' The second operand as typed. "" until its first digit, so that digit clears the display.
    ''' </summary>
    Private m_Val2 As String = ""


    ''' <summary>
    ''' Lazily creates the converter on first read, so both convert buttons share one instance;
    ''' setting it to Nothing just makes the next read build a new one.
    ''' </summary>
    Public Property Converter() As clsConverter
        Get
            If m_Converter Is Nothing Then m_Converter = New clsConverter
            Return m_Converter
        End Get
        Set(ByVal value As clsConverter)
            m_Converter = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub Label_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        'Moves the window by dragging with the left button, the only one DragMove accepts
        If e.ChangedButton = MouseButton.Left Then Window.DragMove()
    End Sub

    Private Sub CloseButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        'Close the active window
        Me.Close()
    End Sub

    Private Sub Rectangle_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' This enables the window to be moved around
        Window.DragMove()
    End Sub

    Private Sub image_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        'Opens up a link to the website
        System.Diagnostics.Process.Start("http://www.vendor.example")
    End Sub

    ''' <summary>
    ''' Typed characters arrive here as text, so keyboard digits and operators reach DoKeyPress as
    ''' the same strings the on-screen buttons send. Backspace, Delete and Enter produce no text and
    ''' are handled in KeyPressControlChar instead.
    ''' </summary>
    Private Sub KeyPress(ByVal sender As Object, ByVal e As System.Windows.Input.TextCompositionEventArgs)
        'Whenever a key is pressed on the form, this function handles redirecting the function to 
        'The DoKeyPress Function
        DoKeyPress(e.Text)
    End Sub

    ''' <summary>
    ''' Single entry point for every calculator key, whether typed or clicked. Its effect depends on
    ''' the three state fields, so digits, operators and "=" must all pass through here to keep the
    ''' fields matching the display.
    ''' </summary>
    Public Sub DoKeyPress(ByVal KeyPressed As String)
        ' A lone "0" is only a placeholder, so it is cleared before any key other than an
        ' operator or "=", which read it as an operand. Typing 5 then shows "5" rather than "05".
        If txtResult.Text = "0" And InStr("/+-*=", KeyPressed) = 0 Then
            txtResult.Text = ""
        End If

        ' Keys that match no case fall through with no further effect.
        Select Case KeyPressed
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."
                ' A first operand and an operator are stored but the second operand hasn't
                ' started, so the display still shows the first operand and must be emptied before
                ' the new digit is appended.
                If m_Val1 <> "" And m_Op <> "" And m_Val2 = "" Then
                    txtResult.Text = ""
                End If

                ' After a result, a digit begins a new calculation rather than extending the
                ' result. For example, 2+3= shows 5, and then typing 7 shows 7, not 57.
                If m_Op = "=" Then
                    ClearCalculator()
                    txtResult.Text = ""
                End If

                ' A second decimal point is ignored, so a display can never hold more than one.
                If KeyPressed = "." And InStr(txtResult.Text, ".") <> 0 Then
                    '...Do nothing
                Else
                    txtResult.Text = txtResult.Text & KeyPressed
                End If
                ' m_Val2 is set to the whole display, so once it is non-empty the clearing step
                ' above is skipped and later digits extend the second operand.
                m_Val2 = txtResult.Text

            Case "C"
                ClearCalculator()

            Case "/", "+", "-", "*"
                ' Chains operations left to right: on 2 + 3 *, the pending 2+3 is evaluated first,
                ' the display shows 5, and 5 then becomes the first operand of the multiplication.
                ' After "=", m_Val1 is "", so an operator just starts a new operation on the shown
                ' result.
                If m_Val1 <> "" Then DoCalculatorEquals()
                m_Val1 = txtResult.Text
                m_Op = KeyPressed
                ' Resetting m_Val2 makes the next digit clear the display, which still shows the
                ' first operand.
                m_Val2 = ""

            Case "="
                DoCalculatorEquals()

        End Select
    End Sub


    ''' <summary>
    ''' Works only when a first operand is stored and the display parses as a number; otherwise
    ''' nothing changes, so "=" with no pending operation does nothing. The second operand is read
    ''' from the display rather than from m_Val2.
    ''' </summary>
    Public Sub DoCalculatorEquals()
        Dim Val1 As Double = 0
        Dim Val2 As Double = 0
        If IsNumeric(m_Val1) = True And IsNumeric(txtResult.Text) = True Then
            Val1 = CDbl(m_Val1)
            Val2 = CDbl(txtResult.Text)

            Select Case m_Op
                Case "+"
                    txtResult.Text = CStr(Val1 + Val2)
                Case "-"
                    txtResult.Text = CStr(Val1 - Val2)
                Case "*"
                    txtResult.Text = CStr(Val1 * Val2)
                Case "/"
                    ' Double division does not throw on a zero divisor; the result is whatever
                    ' text CStr gives for the infinite or undefined value.
                    txtResult.Text = CStr(Val1 / Val2)
            End Select
            ' Marking the result with "=" makes the next digit start a new entry, and clearing
            ' m_Val1 stops a following operator from evaluating the same operation again.
            m_Op = "="
            m_Val1 = ""
        End If
    End Sub

    ''' <summary>
    ''' Handles keys that produce no text input.
    ''' </summary>
    Private Sub KeyPressControlChar(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        Select Case e.Key
            Case Key.Back
                ' Backspace drops the last character; the guard keeps Left from getting a negative
                ' length on an empty display.
                If Len(txtResult.Text) > 0 Then txtResult.Text = Strings.Left(txtResult.Text, Len(txtResult.Text) - 1)
            Case Key.Delete
                ClearCalculator()
            Case Key.Enter
                ' Enter routes through DoKeyPress, so it behaves exactly like pressing "=".
                DoKeyPress("=")
        End Select
    End Sub

    ''' <summary>
    ''' Puts back the "0" placeholder, which DoKeyPress clears before the next digit. m_Val2 is left
    ''' as it is, but with m_Val1 emptied it has no effect until an operator resets it.
    ''' </summary>
    Public Sub ClearCalculator()
        txtResult.Text = "0"
        m_Val1 = ""
        m_Op = ""
    End Sub

    Private Sub CalculatorButton_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles btnMultiply.MouseLeftButtonDown, btnSubtract.MouseLeftButtonDown, btnDivide.MouseLeftButtonDown, btnAdd.MouseLeftButtonDown, btnPeriod.MouseLeftButtonDown, btnEquals.MouseLeftButtonDown, btn9.MouseLeftButtonDown, btn8.MouseLeftButtonDown, btn7.MouseLeftButtonDown, btn6.MouseLeftButtonDown, btn5.MouseLeftButtonDown, btn4.MouseLeftButtonDown, btn3.MouseLeftButtonDown, btn2.MouseLeftButtonDown, btn1.MouseLeftButtonDown, btn0.MouseLeftButtonDown, btnClear.MouseLeftButtonDown
        'This sub handles all the 1 - 0 buttons and all the basic mathematic functions
        'This way the first 3 lines of code don't need to be repeated a whole bunch of times
        If Not (sender.ButtonText = "C") Then
            ' ButtonText is read through late binding on sender, so each listed button must expose
            ' a ButtonText property holding the key string DoKeyPress expects.
            DoKeyPress(sender.ButtonText)
        Else
            ' "C" goes straight to ClearCalculator, skipping the placeholder check in DoKeyPress;
            ' the result is the same.
            ClearCalculator()
        End If
    End Sub

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        'Fills the Conversion Type / comboboxes when the window is launched
        cmbConversionType.Items.Add("Linear")
        cmbConversionType.Items.Add("Area")

        cmbConversionType.Items.Add("Volume")
        cmbConversionType.Items.Add("Mass")
        cmbConversionType.Items.Add("Force")
        cmbConversionType.Items.Add("Pressure/stress")
        cmbConversionType.Items.Add("Energy")
        cmbConversionType.Items.Add("Engineering")
        cmbConversionType.Items.Add("Torque")
        cmbConversionType.Items.Add("Temperature")
        cmbConversionType.Items.Add("Pile")

        ' Setting the index raises SelectionChanged, which fills the conversion list and, through
        ' its own index change, labels the convert buttons. The window therefore opens ready to
        ' convert.
        cmbConversionType.SelectedIndex = 0
    End Sub

    Private Sub cmbConversionType_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbConversionType.SelectionChanged
        'Fills the Convert From and To / comboboxes when the relevant items are selected
        cmbConversion.Items.Clear()
        ' Matched in lower case, so each case label must be the lower-case form of a category
        ' added in Window_Loaded. An item with no matching case would leave the conversion list
        ' empty.
        Select Case cmbConversionType.SelectedItem.ToString.ToLower
            Case "linear"
                ' Each entry must contain "(" followed later by "to or from", because
                ' cmbConversion_SelectionChanged splits the text there to name the two units. The
                ' full text is also what the converter receives as WhatConv.
                cmbConversion.Items.Add("in-mm (inches to or from millimetres)")
                cmbConversion.Items.Add("ft-mm (feet to or from millimetres)")
                cmbConversion.Items.Add("yd-mm (yards to or from millimetres)")
                cmbConversion.Items.Add("in-m (inches to or from metres)")
                cmbConversion.Items.Add("ft-m (feet to or from metres)")
                cmbConversion.Items.Add("yd-m (yards to or from metres)")
                cmbConversion.Items.Add("mile-m (miles to or from metres)")
                cmbConversion.Items.Add("mile-km (miles to or from kilometres)")
                cmbConversion.Items.Add("mil-micrometre (mils to or from mmicrometres)")
                cmbConversion.Items.Add("yd-ft (yards to or from mfeet)")
            Case "area"
                cmbConversion.Items.Add("in²-mm² (sq. inches to or from sq. millimetres)")
                cmbConversion.Items.Add("ft²-mm² (sq. feet to or from sq. millimetres)")
                cmbConversion.Items.Add("yd²-mm² (sq. yards to or from sq. millimetres)")
                cmbConversion.Items.Add("in²-m² ( sq. inches to or from sq. metres)")
                cmbConversion.Items.Add("ft²-m² (sq. feet to or from sq. metres)")
                cmbConversion.Items.Add("yd²-m² (sq. yards to or from sq. metres)")
                cmbConversion.Items.Add("acre-m² (acres to or from sq. metres)")
                cmbConversion.Items.Add("acre-ha (acres to or from hectares)")
                cmbConversion.Items.Add("mi²-ha (sq. miles to or from hectares)")
                cmbConversion.Items.Add("mi²-km² (sq. miles to or from sq. kilometres)")
            Case "volume"
                cmbConversion.Items.Add("in³-mm³ (cu. inches to or from cu. millimetres)")
                cmbConversion.Items.Add("ft³-mm³ (cu. feet to or from cu. millimetres)")
                cmbConversion.Items.Add("yd³-mm³ (cu. yards to or from cu. millimetres)")
                cmbConversion.Items.Add("in³-m³ (cu. inches to or from cu. metres)")
                cmbConversion.Items.Add("ft³-m³ (cu. feet to or from cu. metres)")
                cmbConversion.Items.Add("yd³-m³ (cu. yards to or from cu. metres)")
                cmbConversion.Items.Add("US Gal-m³ (US gallon to or from cu. metres)")
                cmbConversion.Items.Add("CDN Gal-m³ (CDN gallon to or from cu. metres)")
                cmbConversion.Items.Add("acre.ft-m³ (acre-feet to or from cu. metres)")
                cmbConversion.Items.Add("in³-mL (cu. inches to or from millilitres)")
                cmbConversion.Items.Add("ft³-mL (cu. feet to or from millilitres)")
                cmbConversion.Items.Add("yd³-mL (cu yards to or from millilitres)")
                cmbConversion.Items.Add("US Gal-mL (US gallon to or from millilitres)")
                cmbConversion.Items.Add("CDN Gal-mL (CDN gallon to or from millilitres)")
                cmbConversion.Items.Add("in³-L (cu. inches to or from litres)")
                cmbConversion.Items.Add("ft³-L (cu. feet to or from litres)")
                cmbConversion.Items.Add("yd³-L (cu. yards to or from litres)")
                cmbConversion.Items.Add("US Gal-L (US gallon to or from litres)")
                cmbConversion.Items.Add("CDN Gal-L (CDN gallon to or from litres)")
                cmbConversion.Items.Add("US Gal/min-m³/s (US gallon per minutes to or from cu. metres per minute)")
                cmbConversion.Items.Add("CDN Gal/min-m³/s (CDN gallon per minutes to or from cu. metres per minute)")
            Case "mass"
                cmbConversion.Items.Add("lb-kg (pounds to or from kilograms)")
                cmbConversion.Items.Add("ton-tonne (imperial tons to or from metric tonnes)")
                cmbConversion.Items.Add("lb/ft³-kg/m³ (lbs per cu. foot to or from kilograms per cu. metre)")
                cmbConversion.Items.Add("lb/ft-kg/m (lbs per foot to or from kilograms per metre)")
                cmbConversion.Items.Add("lb/yd³-kg/m³ (lbs per cu. yard to or from kilograms per cu. metre)")
                cmbConversion.Items.Add("lb/ft²-kg/m² (lbs per sq. foot to or from kilograms per sq. metre)")
                cmbConversion.Items.Add("oz/ft²-g/m² (ounce per sq. foot to or from grams per sq. metre)")
            Case "force"
                cmbConversion.Items.Add("lb-N (pounds to or from newtons)")
                cmbConversion.Items.Add("kip-kN (kips to or from kilonewtons)")
                cmbConversion.Items.Add("ton-kN (tons to or from kilonewtons)")
                cmbConversion.Items.Add("lb/ft-N/m (pounds per foot to or from Newtons per metre)")
                cmbConversion.Items.Add("lb/ft-kN/m (pounds per foot to or from kilonewtons per metre)")
                cmbConversion.Items.Add("lb/ft³-kN/m³ (pounds per cu. foot to or from kilonewtons per cu. metre)")
                cmbConversion.Items.Add("lb/yd³-kN/m³ (pounds per cu. yard to or from kilonewtons per cu. metre)")
            Case "pressure/stress"
                cmbConversion.Items.Add("lb/in²-kPa (pounds per square inch to or from kiloPascals)")
                cmbConversion.Items.Add("ton/ft²-kPa (imperial tons per sq. foot to or from kiloPascals)")
                cmbConversion.Items.Add("lb/ft²-kPa (pounds per square foot to or from kiloPascals)")
                cmbConversion.Items.Add("kip/in²-MPa (kips per square inch to or from MegaPascals)")
                cmbConversion.Items.Add("kip/ft²-MPa (kips per square foot to or from MegaPascals)")
                cmbConversion.Items.Add("psi-bar (pounds per square inch to or from bars)")
            Case "engineering"
                cmbConversion.Items.Add("in²-mm² (sq. inches to or from sq. millimetres)")
                cmbConversion.Items.Add("in³-mm³ (cu. inches to or from cu. millimetres)")
                cmbConversion.Items.Add("in^4-mm^4 (inches ^ 4 to or from millimetres ^ 4)")
            Case "torque"
                cmbConversion.Items.Add("ft.lb-N.m (foot-lbs to or from Newton-metres)")
                cmbConversion.Items.Add("ft.lb-tonne.m (foot-lbs to or from metric tonne-m)")
                cmbConversion.Items.Add("in.lb-N.m (inch-lbs to or from Newton-metres)")
            Case "temperature"
                cmbConversion.Items.Add("°F-°C (degrees fahrenheit to or from degrees celcius)")
            Case "pile"
                cmbConversion.Items.Add("BPM-Stroke, ft (blows per minute to or from ram stroke in feet)")
                cmbConversion.Items.Add("BPM-Stroke, m (blows per minute to or from ram stroke in metres)")
                cmbConversion.Items.Add("ft.lb-Joules (foot-pounds to or from Joules)")
            Case "energy"
                cmbConversion.Items.Add("ft.lb-Joules (foot-pounds to or from Joules)")
                cmbConversion.Items.Add("in.lb-Joules (inch-pounds to or from Joules)")
        End Select

        ' Clearing the items above already raised a selection change with nothing selected, which
        ' the handler ignores. This line selects the first conversion of the new category and
        ' relabels the buttons.
        cmbConversion.SelectedIndex = 0
    End Sub

    Private Sub cmbConversion_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbConversion.SelectionChanged
        'Sets up the Convert From and To Buttons based on the selections made each combobox
        If cmbConversion.SelectedItem Is Nothing Then Exit Sub
        ' For "lb-kg (pounds to or from kilograms)", "(" is at 7 and "to or from" at 15. The first
        ' unit is Mid(s, 8, 7) trimmed to "pounds". The second starts at 25 with length 35-15-10 =
        ' 10, which gives " kilograms" and stops short of the closing parenthesis. The buttons
        ' then read "Convert pounds to kilograms" and "Convert kilograms to pounds".
        Dim strConv As String = cmbConversion.SelectedItem.ToString
        Dim strMid = "to or from"
        Dim strCol1 As String = ""
        Dim strCol2 As String = ""
        Dim intTopPos As Integer = 0
        Dim intMidPos As Integer = 0
        intTopPos = InStr(strConv, "(")
        intMidPos = InStr(strConv, strMid)
        ' If the text lacks either marker, the buttons show "Error!" instead of unit names.
        If Not intMidPos = 0 And Not intTopPos = 0 Then
            strCol1 = Trim(Mid(strConv, intTopPos + 1, intMidPos - intTopPos - 1))
            strCol2 = Trim(Mid(strConv, intMidPos + Len(strMid), Len(strConv) - intMidPos - Len(strMid)))
            btnForward.Content = "Convert " & strCol1 & " to " & strCol2
            btnReverse.Content = "Convert " & strCol2 & " to " & strCol1
        Else
            btnForward.Content = "Error!"
            btnReverse.Content = "Error!"
        End If
    End Sub


    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnForward.Click
        'Converts the value in the calculator display forward
        Dim dblCalcValue As Double = 0
        If IsNumeric(txtResult.Text) Then
            dblCalcValue = CDbl(txtResult.Text)
            ' WhatConv, Reverse and ValueToConvert are all set before DoConversion runs, and
            ' ConvertedValue_String is read only afterwards.
            Converter.WhatConv = cmbConversion.SelectedItem.ToString
            Converter.Reverse = False
            Converter.ValueToConvert = dblCalcValue
            Converter.DoConversion()
            txtResult.Text = Converter.ConvertedValue_String
            ' Treats the converted value like a result, so the next digit starts a new entry
            ' instead of extending it.
            m_Op = "="
        Else
            MsgBox("The conversion could be not performed because the value in the calculator display is not a valid number.")
        End If
    End Sub

    Private Sub btnReverse_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnReverse.Click
        'Converts the value in the calculator display in reverse
        Dim dblCalcValue As Double = 0
        If IsNumeric(txtResult.Text) Then
            dblCalcValue = CDbl(txtResult.Text)
            Converter.WhatConv = cmbConversion.SelectedItem.ToString
            ' The only difference from the forward button: Reverse is True, so the converter goes
            ' from the second unit in the item text to the first.
            Converter.Reverse = True
            Converter.ValueToConvert = dblCalcValue
            Converter.DoConversion()
            txtResult.Text = Converter.ConvertedValue_String
            m_Op = "="
        Else
            MsgBox("The conversion could be not performed because the value in the calculator display is not a valid number.")
        End If
    End Sub

End Class
