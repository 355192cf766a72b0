' Runs a WPF calculator window that estimates pile driving from hammer, pile and load inputs,
' using the Hiley formula and the Engineering News formula. Choosing a hammer fills the ram mass,
' anvil mass, energy and BPM list. The pile-weight method for the selected pile tab then stores
' weight and area in m_PileWeight and m_PileArea, which CalculateHiley reads along with the load
' range to fill TheGrid. Metric entries are converted to inches, pounds, tons and ft·lb through
' ConvertInputs before any arithmetic, and results are converted back for display. m_Loaded blocks
' the handlers until the window has loaded and is briefly cleared around programmatic writes so
' they do not trigger recalculation. Printing builds a FlowDocument from the current inputs and
' the rows in TheGrid.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Shapes

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Public Class MainWindow
    ''' <summary>
    ''' False until MainWindow_Loaded runs, so TextChanged and SelectionChanged events raised while
    ''' the window is still being built do nothing. It is also set False for a moment around code
    ''' that writes into boxes, so the handlers fired by those writes return at once instead of
    ''' recalculating or rewriting the value.
    ''' </summary>
    Dim m_Loaded As Boolean = False
    ''' <summary>
    ''' Pile weight in pounds, whatever the unit mode. Every pile-weight method shown stores pounds
    ''' and converts only the text it displays. CalculateHiley will not calculate while this is 0.
    ''' </summary>
    Dim m_PileWeight As Single = 0
    ''' <summary>
    ''' Pile cross-section from the pile-weight methods, in square inches as they store it. It is
    ''' the divisor in both auto-rebound formulas, so a 0 here stops CalculateHiley whenever auto
    ''' rebound is checked. DoChangeUnits also converts this value in place.
    ''' </summary>
    Dim m_PileArea As Single = 0
    ''' <summary>
    ''' Blow efficiency from the last Hiley run. It is reset to 0 at the start of each run and
    ''' printed with three decimals.
    ''' </summary>
    Dim m_Efficiency As Single = 0
    Dim m_EntryValue As String = "" 'keeps track of original value when entering certain boxes so we know if an entry was actaully changed
    ''' <summary>
    ''' Result rows for the Hiley grid. It becomes grdResults.ItemsSource after a successful run,
    ''' and CreateFlowDocument reads it by index when printing.
    ''' </summary>
    Public TheGrid As New GridData
    ''' <summary>
    ''' True only after a calculation completes. btnPrint_Click refuses to print while it is False.
    ''' </summary>
    Public m_WasCalculated As Boolean = False
    'Hyperlink 
    Private Sub image_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Passes the address to the shell, which opens it in the default handler.
        System.Diagnostics.Process.Start("http://www.foundation-tools.example")
    End Sub

    ''' <summary>
    ''' The selected item's Content is the model name. It drives the hammer table lookup, the
    ''' efficiency reset and a new Hiley run, in that order.
    ''' </summary>
    Private Sub cmbHammer_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        Dim HammerModel As String
        HammerModel = cmbHammer.SelectedValue.Content
        FillinHammerData(HammerModel)
        ' InStr returns 0 when "other" is absent. So every listed model resets the hammer
        ' efficiency to 1.0, while an "other" entry keeps whatever the user typed.
        If InStr(HammerModel.ToLower, "other") = 0 Then
            txtHammerEfficiency.Text = "1.0"
        End If
        CalculateHiley()
    End Sub
    ''' <summary>
    ''' Fills the hammer boxes for a model from fixed tables, which hold pounds and ft·lb. It
    ''' rebuilds the BPM list first, then sets the table values, replaces the energy with one
    ''' derived from ram mass, and converts to metric only when the metric option is checked. It
    ''' does nothing before the window has loaded.
    ''' </summary>
    Sub FillinHammerData(ByVal HammerModel As String)
        If m_Loaded = False Then Exit Sub
        Dim CalcImperial As Boolean = True

        If optMetric.IsChecked Then
            CalcImperial = False
        Else
            CalcImperial = True
        End If

        ' MaxBPM is passed as the ComboBox to fill. Its list is rebuilt before MaxBPM.Text is set
        ' below, so the new text refers to the new list.
        FillinBPM(MaxBPM, HammerModel.ToUpper)

        ' Matching is on the upper-cased name, so case in the item text does not matter. An
        ' unlisted name matches no case and goes on to compute energy from whatever RamMass
        ' already holds.
        Select Case HammerModel.ToUpper
            Case "B-9"
                RamMass.Text = "2000"
                MaxPotential.Text = 21000
                MaxBPM.Text = 37
                txtAnvilMass.Text = 950
            Case "B-21"
                RamMass.Text = "4630"
                MaxPotential.Text = 53200
                MaxBPM.Text = 35
                txtAnvilMass.Text = 329
            Case "B-32"
                RamMass.Text = "7050"
                MaxPotential.Text = 81080
                MaxBPM.Text = 35
                txtAnvilMass.Text = 546
            Case "B-5505"
                RamMass.Text = "9200"
                MaxPotential.Text = 105900
                MaxBPM.Text = 35
                txtAnvilMass.Text = 1850
            Case "B-64"
                RamMass.Text = "14110"
                MaxPotential.Text = 162260
                MaxBPM.Text = 35
                txtAnvilMass.Text = 2350
            Case "B-6505"
                RamMass.Text = "17640"
                MaxPotential.Text = 202900
                MaxBPM.Text = 35
                txtAnvilMass.Text = 2600
            Case "B-6505HD"
                RamMass.Text = "22050"
                MaxPotential.Text = 220500
                MaxBPM.Text = 38
                txtAnvilMass.Text = 2600
            Case "B-200 (LEGACY)"
                RamMass.Text = "2000"
                MaxPotential.Text = 18000
                MaxBPM.Text = 38
                txtAnvilMass.Text = 1100
            Case "B-225 (LEGACY)"
                RamMass.Text = "3000"
                MaxPotential.Text = 29000
                MaxBPM.Text = 40
                txtAnvilMass.Text = 1392
            Case "B-300 (LEGACY)"
                RamMass.Text = "3750"
                MaxPotential.Text = 34000
                MaxBPM.Text = 38
                txtAnvilMass.Text = 1392
            Case "B-400 (LEGACY)"
                RamMass.Text = "5000"
                MaxPotential.Text = 46000
                MaxBPM.Text = 38
                txtAnvilMass.Text = 2141
            Case "B-2005 (LEGACY)"
                RamMass.Text = "2000"
                MaxPotential.Text = 14355
                MaxBPM.Text = 36
                txtAnvilMass.Text = 580
            Case "B-3005 (LEGACY)"
                RamMass.Text = "3000"
                MaxPotential.Text = 21533
                MaxBPM.Text = 36
                txtAnvilMass.Text = 802
            Case "B-3505 (LEGACY)"
                RamMass.Text = "4000"
                MaxPotential.Text = 28711
                MaxBPM.Text = 36
                txtAnvilMass.Text = 802
            Case "B-4505 (LEGACY)"
                RamMass.Text = "6600"
                MaxPotential.Text = 47400
                MaxBPM.Text = 36
                txtAnvilMass.Text = 1326
            Case "B-5005 (LEGACY)"
                RamMass.Text = "7600"
                MaxPotential.Text = 54600
                MaxBPM.Text = 36
                txtAnvilMass.Text = 2392
            Case "B-6005 (LEGACY)"
                RamMass.Text = "13640"
                MaxPotential.Text = 100100
                MaxBPM.Text = 35
                txtAnvilMass.Text = 3750
            Case "OTHER (NON-TELMEVAN)"
                RamMass.Text = ""
                MaxPotential.Text = ""
                MaxBPM.Text = 35
                txtAnvilMass.Text = ""
                ' The cleared boxes are left for the user to fill, with nothing to compute or convert.
                Exit Sub
        End Select

        Dim factor As Single = 0
        factor = 8.75625

        Dim Potential As Single = 0
        ' The table's potential is replaced by ram mass × this fixed factor, 14490 / 40² − 0.3, and
        ' MaxBPM is then set to 40. For example, a ram of 2000 lb gives 17513 ft·lb.
        Potential = factor * CSng(RamMass.Text)
        ' The pattern "###...0" gives a whole number with no thousands separator, which the
        ' IsNumeric checks elsewhere accept.
        MaxPotential.Text = Format(Potential, "###################0")
        ' Setting 40 here matches the factor. DoPotentialTextChanged's BPM formula, sqrt(14490 /
        ' (E/W + 0.3)), gives 40 again from this energy and ram mass, so the two boxes agree.
        MaxBPM.Text = 40

        ' Imperial mode keeps the table values as they are, since they are already in pounds and
        ' ft·lb.
        If CalcImperial = True Then Exit Sub

        'Ram and Anvil mass
        RamMass.Text = Format(ConvertInputs(RamMass.Text, "lb-kg", CalcImperial), "###############0.0")
        txtAnvilMass.Text = Format(ConvertInputs(txtAnvilMass.Text, "lb-kg", CalcImperial), "###############0.0")
        MaxPotential.Text = Format(ConvertInputs(MaxPotential.Text, "ft.lb-Joules", CalcImperial), "###############0")

    End Sub
    ''' <summary>
    ''' Builds one BPM list entry whose Content is the integer BPM. Entries outside the normal band
    ''' are drawn light grey (200,200,200) and those inside are black.
    ''' </summary>
    Private Function CreateComboBoxItem(ByVal BPM As Integer, ByVal OutOfNormalRange As Boolean) As ComboBoxItem
        Dim comboBoxItem As ComboBoxItem = New ComboBoxItem()
        comboBoxItem.Content = BPM
        If OutOfNormalRange Then
            comboBoxItem.Foreground = New SolidColorBrush(Color.FromRgb(200, 200, 200))
        Else
            comboBoxItem.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
        End If
        Return comboBoxItem
    End Function
    ''' <summary>
    ''' Clears the combo and adds one entry for each integer from UpperBPM to LowerBPM inclusive,
    ''' where UpperBPM holds the smaller number. Entries between the two _Colored bounds are black
    ''' and the rest are grey. For B-9 that is 37 to 56, which is 20 entries: 40 to 53 black, and 37
    ''' to 39 and 54 to 56 grey.
    ''' </summary>
    Public Sub FillinBPM(ByVal cmbBPM As ComboBox, ByVal HammerModel As String)
        cmbBPM.Items.Clear()
        Dim UpperBPM As Integer = 0
        Dim LowerBPM As Integer = 0
        Dim UpperBPM_Colored As Integer = 0
        Dim LowerBPM_Colored As Integer = 0

        Select Case HammerModel.ToUpper
            Case "B-9"
                UpperBPM = 37
                LowerBPM = 56
                UpperBPM_Colored = 40
                LowerBPM_Colored = 53
            Case "B-21"
                UpperBPM = 35
                LowerBPM = 56
                UpperBPM_Colored = 38
                LowerBPM_Colored = 53
            Case "B-32"
                UpperBPM = 35
                LowerBPM = 56
                UpperBPM_Colored = 38
                LowerBPM_Colored = 53
            Case "B-5505"
                UpperBPM = 35
                LowerBPM = 56
                UpperBPM_Colored = 38
                LowerBPM_Colored = 53
            Case "B-64"
                UpperBPM = 35
                LowerBPM = 56
                UpperBPM_Colored = 38
                LowerBPM_Colored = 53
            Case "B-6505"
                UpperBPM = 35
                LowerBPM = 56
                UpperBPM_Colored = 38
                LowerBPM_Colored = 53
            Case "B-6505HD"
                UpperBPM = 38
                LowerBPM = 56
                UpperBPM_Colored = 41
                LowerBPM_Colored = 53
            ' For these models the coloured bounds equal the full range, so no entry is greyed.
            Case "B-200 (LEGACY)"
                UpperBPM = 38
                LowerBPM = 58
                UpperBPM_Colored = 38
                LowerBPM_Colored = 58
            Case "B-225 (LEGACY)"
                UpperBPM = 40
                LowerBPM = 60
                UpperBPM_Colored = 40
                LowerBPM_Colored = 60
            Case "B-300 (LEGACY)"
                UpperBPM = 38
                LowerBPM = 60
                UpperBPM_Colored = 38
                LowerBPM_Colored = 60
            Case "B-400 (LEGACY)"
                UpperBPM = 38
                LowerBPM = 60
                UpperBPM_Colored = 38
                LowerBPM_Colored = 60
            ' For these models the black band is only 38 to 45 within a 35 to 60 list, leaving 18
            ' of the 26 entries grey.
            Case "B-2005 (LEGACY)"
                UpperBPM = 35
                LowerBPM = 60
                UpperBPM_Colored = 38
                LowerBPM_Colored = 45
            Case "B-3005 (LEGACY)"
                UpperBPM = 35
                LowerBPM = 60
                UpperBPM_Colored = 38
                LowerBPM_Colored = 45
            Case "B-3505 (LEGACY)"
                UpperBPM = 35
                LowerBPM = 60
                UpperBPM_Colored = 38
                LowerBPM_Colored = 45
            Case "B-4505 (LEGACY)"
                UpperBPM = 35
                LowerBPM = 60
                UpperBPM_Colored = 38
                LowerBPM_Colored = 45
            Case "B-5005 (LEGACY)"
                UpperBPM = 35
                LowerBPM = 60
                UpperBPM_Colored = 38
                LowerBPM_Colored = 45
            Case "B-6005 (LEGACY)"
                UpperBPM = 35
                LowerBPM = 60
                UpperBPM_Colored = 38
                LowerBPM_Colored = 45
            ' The Other case leaves all four bounds at 0, as does any unlisted name, so the loop
            ' adds exactly one entry, 0, drawn black.
            Case "OTHER (NON-TELMEVAN)"
                RamMass.Text = ""
                MaxPotential.Text = ""
                MaxBPM.Text = 35
                txtAnvilMass.Text = ""
        End Select

        'FIll the normal range CB values
        Dim i As Integer = 0
        For i = UpperBPM To LowerBPM
            ' A value on either coloured bound counts as inside the band and is drawn black.
            If i >= UpperBPM_Colored And i <= LowerBPM_Colored Then
                cmbBPM.Items.Add(CreateComboBoxItem(i, False))
            Else
                cmbBPM.Items.Add(CreateComboBoxItem(i, True))
            End If
        Next

    End Sub
    'Operations for dragging the window with left click of mouse
    Private Sub CloseButton_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Me.Close()
    End Sub
    Private Sub Rectangle_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Window.DragMove()
    End Sub
    Private Sub Label_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' DragMove needs the left button held down, so this handler acts only on a left-button
        ' press.
        If e.ChangedButton = MouseButton.Left Then Window.DragMove()
    End Sub
    'Theses handle the calculation events when a textbox value observes a change
    Private Sub txtEnergy_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' Each keystroke in the Engineering News inputs recomputes the result right away.
        Calculate()
    End Sub
    Private Sub txtCapacity_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Calculate()
    End Sub
    'Does the engineering news conversions
    Public Sub Calculate()
        If m_Loaded = False Then Exit Sub
        Dim metric As Boolean = optMetric.IsChecked
        Dim EnergyValue As Single = 0 'ft·lb
        Dim CapacityValue As Single = 0 'lb
        Dim PenetrationValue As Double = 0 'in
        Dim CanCalc As Boolean = True

        ' A missing or non-numeric input clears both outputs instead of raising an error. The
        ' text-to-Single assignment relies on VB's implicit conversion.
        If IsNumeric(txtEnergy.Text) Then
            EnergyValue = txtEnergy.Text
            If metric = True Then EnergyValue = ConvertInputs(EnergyValue, "ft.lb-Joules")
        Else
            CanCalc = False
        End If
        If IsNumeric(txtCapacity.Text) Then
            ' The entry is multiplied by 2000 to give pounds, as the unit note on CapacityValue
            ' states. In metric mode the product is then run through the kN conversion with the
            ' input direction.
            CapacityValue = txtCapacity.Text * 2000
            If metric = True Then CapacityValue = ConvertInputs(CapacityValue, "ton-kN")
        Else
            CanCalc = False
        End If
        ' Cleared before the outcome is known, so any failed or blocked run leaves printing
        ' disabled.
        m_WasCalculated = False

        If CanCalc = True Then
            PenetrationValue = (2 * EnergyValue / CapacityValue) - 0.1
            'only the input values were converted from SI to French,  
            'now the output answers must be converted back to SI if appropriated
            If metric = True Then
                ' Penetration × 10 is the movement over 10 blows. In metric mode it goes back to
                ' mm with Reverse False, the display direction.
                txtInches.Text = Format(ConvertInputs(PenetrationValue * 10, "in-mm", False), "###########0.0")
            Else
                txtInches.Text = Format(PenetrationValue * 10, "###########0.0")
            End If

            'Next stage in answers is to calculate the blows per inch.  6" of ground per blow will take 1/.6 blows/in to move the ground
            'need to prevent a zero divide
            If PenetrationValue = 0 Then
                ' A zero set gives "N/A" and leaves m_WasCalculated False, so this result cannot
                ' be printed.
                txtBlows.Text = "N/A"
            Else
                txtBlows.Text = Format(1 / PenetrationValue, "###########0.0")
                m_WasCalculated = True
            End If
        Else
            txtBlows.Text = ""
            txtInches.Text = ""
        End If
    End Sub

    'Operations for length text change events that recalcualte text values as needed
    Private Sub txtSteelOD_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' The round-steel weight is computed here even if another pile tab is selected.
        ' CalculateHiley then calls CalculatePileWeight, which recomputes for the tab actually
        ' selected, so that tab's values are the ones used.
        CalculateSteelPileWeight()
        CalculateHiley()
    End Sub
    Private Sub txtSteelThk_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CalculateSteelPileWeight()
        CalculateHiley()
    End Sub
    'Used to calculate the weight of a pile for use in the Hiley formula calculation
    Public Sub CalculateSteelPileWeight()
        If m_Loaded = False Then Exit Sub
        Dim CalcMetric As Boolean = optMetric.IsChecked
        Dim OD As Single = 0
        Dim LengthInches As Single = 0
        Dim Thickness As Single = 0
        Dim CanCalc As Boolean = True
        If IsNumeric(txtSteelOD.Text) Then
            OD = txtSteelOD.Text
            ' In metric mode the entries are mm, and the input-direction conversion turns them
            ' into inches before any arithmetic.
            If CalcMetric = True Then OD = ConvertInputs(OD, "in-mm")
        Else
            CanCalc = False
        End If
        If IsNumeric(txtSteelThk.Text) Then
            Thickness = txtSteelThk.Text
            If CalcMetric = True Then Thickness = ConvertInputs(Thickness, "in-mm")
        Else
            CanCalc = False
        End If
        If IsNumeric(txtPileLength.Text) Then
            If CalcMetric = True Then
                ' Metric length is in metres and goes straight to inches through the "in-m"
                ' conversion. Imperial length is in feet, so it is multiplied by 12.
                LengthInches = txtPileLength.Text
                LengthInches = ConvertInputs(LengthInches, "in-m")
            Else
                LengthInches = txtPileLength.Text * 12
            End If
        Else
            CanCalc = False
        End If

        'Now We should have all the inputs
        If CanCalc = True Then
            Dim Area As Single
            Dim Volume As Single
            Dim Weight As Single
            Area = ((OD - Thickness) * Math.PI) * Thickness
            ' The area is stored in square inches for the auto-rebound formulas in CalculateHiley.
            m_PileArea = Area
            Volume = Area * LengthInches
            'for the out put to be in lb, convert Length and width to ft, then multiply the cubic feet by 490lb/ft³
            Weight = (Volume * 490) / 1728
            If CalcMetric = False Then
                txtSteelPileWeight.Text = Format(Weight, "################0")
            Else
                txtSteelPileWeight.Text = Format(ConvertInputs(Weight, "lb-kg", False), "################0")
            End If
            ' The shared weight stays in pounds even in metric mode. Only the text above is
            ' converted to kg.
            m_PileWeight = Weight
        Else
            ' Any missing input zeroes both shared fields, which stops CalculateHiley until the
            ' steel inputs are complete.
            txtSteelPileWeight.Text = ""
            m_PileWeight = 0
            m_PileArea = 0
        End If
    End Sub
    ''' <summary>
    ''' Computes the weight of a solid round concrete pile in pounds. The area is π·OD²/4 in square
    ''' inches, multiplied by the length in inches, divided by 1728 to give cubic feet, and
    ''' multiplied by the unit weight in lb/ft³. For example, OD 12 in, 150 pcf and 40 ft give 113.1
    ''' in² × 480 in = 31.42 ft³, which is 4712 lb.
    ''' </summary>
    Public Sub CalculateConcretePileWeight()
        If m_Loaded = False Then Exit Sub
        Dim CalcMetric As Boolean = optMetric.IsChecked
        Dim OD As Single = 0
        Dim LengthInches As Single = 0
        Dim ConcreteWeight As Single = 0
        Dim CanCalc As Boolean = True
        If IsNumeric(txtConcreteOD.Text) Then
            OD = txtConcreteOD.Text
            If CalcMetric = True Then OD = ConvertInputs(OD, "in-mm")
        Else
            CanCalc = False
        End If
        If IsNumeric(txtConcreteWeight.Text) Then
            ConcreteWeight = txtConcreteWeight.Text
            ' A metric unit weight in kg/m³ is turned into lb/ft³ so the 1728 in³ per ft³ step
            ' below still applies.
            If CalcMetric = True Then ConcreteWeight = ConvertInputs(ConcreteWeight, "lb/ft³-kg/m³")
        Else
            CanCalc = False
        End If
        If IsNumeric(txtPileLength.Text) Then
            If CalcMetric = True Then
                'Convert metres to inches
                LengthInches = txtPileLength.Text
                If CalcMetric = True Then LengthInches = ConvertInputs(LengthInches, "in-m")
            Else
                'Convert feet to inches
                LengthInches = txtPileLength.Text * 12
            End If
        Else
            CanCalc = False
        End If

        'Now We should have all the inputs
        If CanCalc = True Then
            Dim Area As Single
            Dim Volume As Single
            Dim Weight As Single
            Area = (OD ^ 2 * Math.PI) / 4
            ' The solid section's full area becomes the shared pile area for the auto-rebound
            ' formulas.
            m_PileArea = Area
            Volume = Area * LengthInches
            '12in x 12in x 12 in = 1728in³ for a cubic foot
            Weight = (Volume / 1728) * ConcreteWeight
            If CalcMetric = False Then
                txtConcretePileWeight.Text = Format(Weight, "################0")
            Else
                txtConcretePileWeight.Text = Format(ConvertInputs(Weight, "lb-kg", False), "################0")
            End If
            m_PileWeight = Weight
        Else
            ' A failure here zeroes only the weight. m_PileArea keeps its previous value, but the
            ' zero weight alone stops CalculateHiley.
            txtConcretePileWeight.Text = ""
            m_PileWeight = 0
        End If
    End Sub
    ''' <summary>
    ''' Converts one value through clsConverter. An empty string comes back as "" and any other
    ''' non-numeric value comes back as 0, so callers can pass box text without checking it first.
    ''' From the calls in this class, the default Reverse True turns a metric entry into the
    ''' imperial unit used in calculations, and Reverse False turns an imperial result into metric
    ''' for display.
    ''' </summary>
    Public Function ConvertInputs(ByRef value As Object, ByVal WhatConversion As String, Optional ByVal Reverse As Boolean = True) As Object
        If TypeOf value Is String AndAlso value = "" Then
            ConvertInputs = ""
            Exit Function
        End If
        If Not IsNumeric(value) Then
            ConvertInputs = 0
            Exit Function
        End If
        Dim objConv As New clsConverter
        objConv.ValueToConvert = value
        objConv.WhatConv = WhatConversion
        objConv.Reverse = Reverse  'use reverse SI to metric
        objConv.DoConversion()

        ' The result is an Object, which callers either Format or assign to a Single through
        ' implicit conversion.
        ConvertInputs = objConv.ConvertedValue

    End Function

    ''' <summary>
    ''' Runs the Hiley calculation and fills the results grid. It gathers every input in inches,
    ''' pounds and ft·lb and computes the blow efficiency. Then it either steps a working-load or
    ''' ultimate-load range to find the set per blow, or steps a blows-per-inch range to find the
    ''' load. Each step becomes one row in TheGrid, converted for display when metric is checked.
    ''' Any missing input leaves a failure message and blocks printing.
    ''' </summary>
    Public Sub CalculateHiley()
        If m_Loaded = False Then Exit Sub

        Dim AlreadyWarned As Boolean = False
        m_Efficiency = 0
        Dim CalcImperial As Boolean = True

        If optMetric.IsChecked Then
            CalcImperial = False
        Else
            CalcImperial = True
        End If
        ' Clearing first means a failed run leaves TheGrid empty rather than holding rows from
        ' earlier inputs.
        TheGrid.Clear()
        Dim Length As Single = 0    'inches
        Dim BlowWeight As Single = 0    'lbs (w1)
        Dim AnvilWeight As Single = 0    'lbs
        Dim CoeffR As Single = 0    'Coeff of restitution (e)
        Dim Rebound As Single = 0   'inches (h2)
        Dim HammerBPM As Single = 0    'bpm hammer manufacturer's
        Dim CanCalc As Boolean = True
        Dim LoadFactor As Single = 0 'used to calculate working load to ulitmate load and vica versa
        'Length
        If IsNumeric(txtPileLength.Text) Then
            ' Length ends up in inches. In metric mode Length / 12 is the metres entry, which is
            ' converted to feet and multiplied back by 12. A 12 m entry gives about 39.37 ft, or
            ' 472.4 in.
            Length = CSng(txtPileLength.Text) * 12
            If CalcImperial = False Then
                'convert feet to meters
                Length = ConvertInputs(Length / 12, "ft-m") * 12
            End If
        Else
            CanCalc = False
        End If
        'pile mass
        CalculatePileWeight()
        'Coeff Restitution
        CoeffR = 0
        Dim CR As String = ""
        ' The coefficient box is an editable ComboBox. A selected item's content wins over typed
        ' text.
        If txtCoefficient.SelectedItem IsNot Nothing Then
            CR = txtCoefficient.SelectedItem.content
        Else
            CR = txtCoefficient.Text
        End If
        If IsNumeric(CR) Then
            CoeffR = CSng(CR)
        ElseIf InStr(CR, "(") > 0 Then
            If IsNumeric(Strings.Left(CR, InStr(CR, "(") - 1)) Then
                CoeffR = CSng(Strings.Left(CR, InStr(CR, "(") - 1))
            Else
                CanCalc = False
            End If
        Else
            CanCalc = False
        End If

        If m_PileWeight = 0 Then CanCalc = False
        'Ram weight
        BlowWeight = 0
        If IsNumeric(RamMass.Text) Then
            ' Ram and anvil masses are entered in kg in metric mode and converted to pounds,
            ' matching the pounds held in m_PileWeight.
            BlowWeight = RamMass.Text
            If CalcImperial = False Then BlowWeight = ConvertInputs(BlowWeight, "lb-kg")
        Else
            CanCalc = False
        End If
        'anvil weight
        AnvilWeight = 0
        If IsNumeric(txtAnvilMass.Text) Then
            ' The pile's own weight comes from m_PileWeight.
            AnvilWeight = txtAnvilMass.Text
            If CalcImperial = False Then AnvilWeight = ConvertInputs(AnvilWeight, "lb-kg")
        Else
            CanCalc = False
        End If
        'Rebound
        Rebound = 0
        Dim UseAutoRebound As Boolean = False
        ' With auto rebound checked, the rebound box is ignored and the rebound is computed from
        ' the load in each row below. Otherwise the entered rebound, converted to inches, is used
        ' for every row.
        If Me.chkAutoRebound.IsChecked Then
            UseAutoRebound = True
        Else
            If IsNumeric(txtRebound.Text) Then
                Rebound = txtRebound.Text
                If CalcImperial = False Then Rebound = ConvertInputs(Rebound, "in-mm")
            Else
                CanCalc = False
            End If
        End If
        'Max BPM
        HammerBPM = 0
        ' A non-numeric BPM stops the calculation like any other missing input.
        If IsNumeric(MaxBPM.Text) Then
            HammerBPM = Me.MaxBPM.Text
        Else
            CanCalc = False
        End If

        ' Both auto-rebound formulas divide by m_PileArea, so a zero area is refused here rather
        ' than dividing by it.
        If m_PileArea = 0 And UseAutoRebound = True Then
            CanCalc = False
        End If

        'Now calculate
        If CanCalc = True Then
            Dim Efficiency As Single
            ' Efficiency = (W + P·e²) / (W + P), where W is the ram weight and P is the pile plus
            ' anvil weight. It gives 1 when e = 1 and W / (W + P) when e = 0. For example, W 2000,
            ' pile 2459, anvil 950 and e 0.4 give (2000 + 545.4) / 5409 = 0.4706.
            Efficiency = (((BlowWeight + ((m_PileWeight + AnvilWeight) * CoeffR ^ 2)) / (BlowWeight + (m_PileWeight + AnvilWeight))))
            m_Efficiency = Efficiency
            Dim Potential As Single  'w1·h1
            'Max Potential
            Potential = 0
            ' This input and those below are read after the first CanCalc test, so the second test
            ' at the next If catches their failures.
            If IsNumeric(MaxPotential.Text) Then
                Potential = Me.MaxPotential.Text
                If CalcImperial = False Then Potential = ConvertInputs(Potential, "ft.lb-Joules")
            Else
                CanCalc = False
            End If
            'Set per blow, in inches
            Dim Penetration As Single = 0
            'form variables
            Dim LoadIncrement As Single = 1
            Dim Load As Single = 0
            Dim MaxLoad As Single = 0
            'get the range values from the form
            If IsNumeric(txtWorkingLoad_Min.Text) Then
                Load = txtWorkingLoad_Min.Text
            Else
                CanCalc = False
            End If
            If IsNumeric(txtIncrement.Text) Then
                LoadIncrement = txtIncrement.Text
                ' A zero or negative increment is refused. The sign of the step comes from the
                ' order of the range, set just below, not from the user's entry.
                If LoadIncrement <= 0 Then CanCalc = False
            Else
                CanCalc = False
            End If
            If IsNumeric(txtWorkingLoad_Max.Text) Then
                MaxLoad = txtWorkingLoad_Max.Text
            Else
                CanCalc = False
            End If
            Dim HammerEfficiency As Single = 0
            If IsNumeric(txtHammerEfficiency.Text) Then
                HammerEfficiency = txtHammerEfficiency.Text
                ' Hammer efficiency multiplies the energy, so a zero or negative value is refused.
                If HammerEfficiency <= 0 Then CanCalc = False
            Else
                CanCalc = False
            End If
            'Now Need to do calculations
            Dim WorkingLoad As Single = 0
            Dim ReboundLoad As Single
            ' A range entered high to low gets a negative step, so the For loops count down.
            If MaxLoad < Load Then
                LoadIncrement = -System.Math.Abs(LoadIncrement)
            End If
            If CanCalc = True Then
                TheGrid.Clear()
                If optCalcWorkingLoad.IsChecked = True OrElse optCalcUltimateLoad.IsChecked = True Then
                    ' Not CalcImperial is True here, so metric kN entries become tons before the
                    ' range limit and the loop. That keeps the ×2000 step to pounds valid in both
                    ' modes.
                    If CalcImperial = False Then
                        Load = ConvertInputs(Load, "ton-kN", Not CalcImperial)
                    End If
                    If CalcImperial = False Then
                        MaxLoad = ConvertInputs(MaxLoad, "ton-kN", Not CalcImperial)
                    End If
                    If CalcImperial = False Then
                        LoadIncrement = ConvertInputs(LoadIncrement, "ton-kN", Not CalcImperial)
                    End If


                    'limit to 200 values
                    If Math.Abs(Load - MaxLoad) / Math.Abs(LoadIncrement) > 200 Then
                        ' Widens the step so one run yields about 200 rows at most, keeping its
                        ' direction. For example, 1 to 500 with an increment of 1 gives 499 > 200,
                        ' so the step becomes 2.495.
                        LoadIncrement = (MaxLoad - Load) / 200
                    End If

                    ReboundLoad = 0
                    ' The end bound is extended by half a step so the last value is included
                    ' despite Single rounding in the running sum. For 1 to 20 step 1 the loop
                    ' bound is 20.5, so 20 is included. With a negative step the half step lowers
                    ' the bound, which has the same effect when counting down.
                    For WorkingLoad = Load To MaxLoad + (LoadIncrement / 2) Step LoadIncrement
                        Dim UltimateLoad As Single = 0

                        ' In ultimate-load mode the entered value is the ultimate load, and a
                        ' third of it is later reported as the safe load. In working-load mode the
                        ' ultimate load is three times the working load. Either way the rebound
                        ' uses ultimate / 3: 50 tons working gives 300000 lb ultimate and 100000
                        ' lb for rebound.
                        If optCalcUltimateLoad.IsChecked = True Then
                            UltimateLoad = WorkingLoad * 2000
                            ReboundLoad = UltimateLoad
                        Else
                            UltimateLoad = 3 * WorkingLoad * 2000
                            ReboundLoad = UltimateLoad / 3
                        End If
                        If UseAutoRebound = True Then
                            ' Auto rebound, in inches, is 2·Load·L / (Area · 29000000). For
                            ' example, 100000 lb, 480 in and 18.06 in² give 9.6e7 / 18.06 / 2.9e7
                            ' ≈ 0.183 in.
                            Rebound = ((2 * ReboundLoad * Length) / m_PileArea) / 29000000
                        End If
                        'divide the potential (w1·h1) by the load, then subtract half the Rebound as the ram only gets half way the the plug
                        Dim EnergyPerLoad As Single = (Potential * Efficiency * HammerEfficiency) / UltimateLoad
                        ' EnergyPerLoad is in feet, since ft·lb divided by lb. Half the rebound,
                        ' converted to feet, is subtracted and the set returns to inches below.
                        ' For example, 17513 × 0.4706 × 1.0 / 300000 = 0.02747 ft, minus 0.00764
                        ' ft, is 0.01983 ft, which is 0.238 in or 4.2 blows/in.
                        Dim SetFeet As Single = EnergyPerLoad - (Rebound / 12) / 2
                        Penetration = SetFeet * 12

                        'Now set the values in the screen
                        If 1 / Penetration >= 10 And 1 / Penetration < 20 Then
                            AlreadyWarned = True
                        End If

                        Dim Answer As New clsGridData
                        ' Imperial results are shown in inches and tons unconverted. The Else branch
                        ' converts loads, rebound and set back to kN and mm with Reverse set to False.
                        If CalcImperial = True Then
                            'All hiley calculations need to be done in m mesaures.  all textbox values need to be handles appropriately
                            If optCalcUltimateLoad.IsChecked = True Then
                                ' The safe load shown is ultimate / 3 in ultimate mode, or the
                                ' entered working load as it stands in working mode, both in tons.
                                Answer.Load_Safe = Format(UltimateLoad / 3 / 2000, "#############0.0")
                            Else
                                Answer.Load_Safe = Format(WorkingLoad, "#############0.0")
                            End If
                            Answer.Load_Ultimate = Format(UltimateLoad / 2000, "#############0.0")
                            Answer.Rebound = Format(Rebound, "########0.00")
                            ' Blows are rounded to one decimal before the refusal test, so 19.96
                            ' blows/in counts as 20.0 and shows "Refusal". A negative set, where
                            ' half the rebound exceeds the energy term, shows "Not Possible".
                            If Math.Round(1 / Penetration, 1) >= 20 Then
                                Answer.BPM = "Refusal"
                                Answer.Penetration = "Refusal"
                            ElseIf 1 / Penetration < 0 Then
                                Answer.BPM = "Not Possible"
                                Answer.Penetration = "Not Possible"
                            Else
                                Answer.BPM = Format(1 / Penetration, "#############0.0")
                                Answer.Penetration = Format(Penetration, "#############0.0")
                            End If
                        Else
                            'the loads needed to all be kept in ton until changed to display
                            'also the BPM is linked to ton to make sure the numbers were reverting the same (instead to each other)
                            If optCalcUltimateLoad.IsChecked = True Then
                                ' CalcImperial is False here, so passing it as Reverse converts
                                ' tons to kN for display. WorkingLoad is already in tons because
                                ' the range was converted at the start.
                                Answer.Load_Safe = Format(ConvertInputs(UltimateLoad / 3 / 2000, "ton-kN", CalcImperial), "#############0.0")
                            Else
                                Answer.Load_Safe = Format(ConvertInputs(WorkingLoad, "ton-kN", CalcImperial), "#############0.0")
                            End If
                            Answer.Load_Ultimate = Format(ConvertInputs(UltimateLoad / 2000, "ton-kN", CalcImperial), "#############0.0")
                            Answer.Rebound = Format(ConvertInputs(Rebound, "in-mm", CalcImperial), "############0.0")
                            If Math.Round(1 / Penetration, 1) >= 20 Then
                                Answer.BPM = "Refusal"
                                Answer.Penetration = "Refusal"
                            ElseIf 1 / Penetration < 0 Then
                                Answer.BPM = "Not Possible"
                                Answer.Penetration = "Not Possible"
                            Else
                                Answer.Penetration = Format(ConvertInputs(Penetration, "in-mm", CalcImperial), "#############0.0")
                                ' The BPM column is 1 / Penetration with Penetration still in
                                ' inches. Only the penetration text is converted to mm, while the
                                ' headers label the count per 25 mm.
                                Answer.BPM = Format(1 / Penetration, "#############0.0")
                            End If
                        End If
                        'Add to Grid
                        TheGrid.Add(Answer)
                    Next
                End If
                ' Pile-set mode steps a blows-per-inch range and solves for the load each blow
                ' count corresponds to. The range holds blow counts, so it is not unit-converted.
                ' TheGrid was cleared earlier in this block, so only this mode's rows are added
                ' when it runs.
                If optCalcPileSet.IsChecked = True Then
                    ' Pile set calcs
                    Dim RQD As Single = 0
                    Dim BlowsPerInch As Single = 0
                    Dim A As Single
                    Dim b As Single
                    Dim c As Single
                    Dim X1 As Single
                    Dim X2 As Single

                    ' The range is put in ascending order with a positive step, so this loop
                    ' always counts up from the smaller blow count.
                    If MaxLoad < Load Then
                        Dim temp As Single = Load
                        Load = MaxLoad
                        MaxLoad = temp
                        LoadIncrement = Math.Abs(LoadIncrement)
                    End If

                    ' 20 blows is the refusal limit used throughout. A minimum at or above it
                    ' stops the run with the grid already cleared, as a failed calculation.
                    If Load >= 20 Then
                        MsgBox("20 blows per inch is considered to be practical refusal.  You have entered a minimum value that exceeds this.")
                        Me.txtMessage.Text = "Hiley calculations could not be performed."
                        m_WasCalculated = False
                        Exit Sub
                    End If

                    ' The loop uses the same half-step bound as the load loop, so the maximum blow
                    ' count gets a row.
                    For BlowsPerInch = Load To MaxLoad + (LoadIncrement / 2) Step LoadIncrement

                        ' RQD is the set per blow in inches. For example, 5 blows per inch gives
                        ' 0.2 in.
                        RQD = 1 / BlowsPerInch

                        'next segment of code calculates the rebound based on the working loder formula found at http://co.odot.state.co.us/designsupport/Bridge_Notes/Geotech/WorkingStressDesign.pdf

                        Dim HPWD As Single = 0
                        Dim PU2 As Single = 0
                        If UseAutoRebound = True Then

                            ' The load P here solves A·P² + RQD·P − 12·E·eff = 0. That comes from
                            ' setting P equal to E·eff / ((RQD + rebound/2)/12), with the auto
                            ' rebound 2PL/(Area·29000000), and multiplying through by P/12.
                            A = (1 * Length) / (m_PileArea) / 29000000

                            'quadratic formula calcs: X1 = (-b +(b² - 4ac)^.5) / (2a)  X2 = (-b -(b² - 4ac)^.5) / (2a)

                            b = RQD
                            c = -12 * Potential * Efficiency * HammerEfficiency
                            ' A is positive and c is negative, so the square root is larger than b
                            ' and the + root X1 is the positive one. X2 is used only when X1 is
                            ' not positive.
                            X1 = (-b + Math.Sqrt(b ^ 2 - 4 * A * c)) / (2 * A)
                            X2 = (-b - Math.Sqrt(b ^ 2 - 4 * A * c)) / (2 * A)
                            'Assign the vaild answer
                            If X1 > 0 Then
                                PU2 = X1
                            Else
                                PU2 = X2
                            End If

                            ' The rebound is recomputed from the solved load with the same
                            ' expression as the load-range branch.
                            Rebound = ((2 * PU2 * Length) / m_PileArea) / 29000000 'Rebound in inches

                        End If

                        'form the correct penetration
                        HPWD = (RQD + Rebound / 2) / 12
                        PU2 = (Potential * Efficiency * HammerEfficiency) / HPWD

                        ' Penetration holds the set itself, so 1 / Penetration in the tests below
                        ' is the row's blow count. Rows reaching 20 still show "Refusal" even
                        ' though the minimum was checked above.
                        Penetration = RQD

                        'determine if it will be sent to the output
                        If BlowsPerInch >= 10 And BlowsPerInch < 20 Then
                            AlreadyWarned = True
                        End If

                        Dim Answer As New clsGridData
                        If CalcImperial = True Then
                            ' Ultimate and safe loads come from the solved load in pounds: divide
                            ' by 2000 for tons and by 3 again for the safe figure.
                            Answer.Load_Safe = Format(PU2 / 3 / 2000, "#############0.0")
                            Answer.Load_Ultimate = Format(PU2 / 2000, "#############0.0")
                            Answer.Rebound = Format(Rebound, "########0.00")
                            If Math.Round(1 / Penetration, 1) >= 20 Then
                                Answer.BPM = "Refusal"
                                Answer.Penetration = "Refusal"
                            ElseIf 1 / Penetration < 0 Then
                                Answer.BPM = "Not Possible"
                                Answer.Penetration = "Not Possible"
                            Else
                                'here we don't need to worry about converting answers as the inputs were fine.  Just the input data needs conversion if current mode was inch based
                                Answer.BPM = Format(1 / RQD, "#############0.0")
                                Answer.Penetration = Format(Penetration, "#############0.0")
                            End If
                        Else
                            'the loads needed to all be kept in ton until changed to display
                            'also the BPM is linked to ton to make sure the numbers were reverting the same (instead to each other)
                            Answer.Load_Safe = Format(ConvertInputs(PU2 / 3 / 2000, "ton-kN", CalcImperial), "#############0.0")
                            Answer.Load_Ultimate = Format(ConvertInputs(PU2 / 2000, "ton-kN", CalcImperial), "#############0.0")
                            Answer.Rebound = Format(ConvertInputs(Rebound, "in-mm", CalcImperial), "############0.0")
                            If Math.Round(1 / Penetration, 1) >= 20 Then
                                Answer.BPM = "Refusal"
                                Answer.Penetration = "Refusal"
                            ElseIf 1 / Penetration < 0 Then
                                Answer.BPM = "Not Possible"
                                Answer.Penetration = "Not Possible"
                            Else
                                Answer.BPM = Format(1 / RQD, "#############0.0")
                                Answer.Penetration = Format(ConvertInputs(Penetration, "in-mm", CalcImperial), "#############0.0")
                            End If
                        End If
                        TheGrid.Add(Answer)
                    Next BlowsPerInch


                End If

                'add the grid to the output screen
                Me.grdResults.ItemsSource = TheGrid
                ' Headers are rewritten from scratch for the current unit mode. CreateFlowDocument
                ' copies them into the printout.
                If CalcImperial = True Then
                    grdResults.Columns(0).Header = "Blows/in."
                    grdResults.Columns(1).Header = "Penetration," & vbCrLf & "in/blow"
                    grdResults.Columns(2).Header = "Rebound, in"
                    grdResults.Columns(3).Header = "Ultimate Load, " & vbCrLf & "tons"
                    grdResults.Columns(4).Header = "Safe Load, tons"
                Else
                    grdResults.Columns(0).Header = "Blows/25 mm."
                    grdResults.Columns(1).Header = "Penetration," & vbCrLf & "mm/blow"
                    grdResults.Columns(2).Header = "Rebound, mm"
                    grdResults.Columns(3).Header = "Ultimate Load, " & vbCrLf & "kN"
                    grdResults.Columns(4).Header = "Safe Load, kN"
                End If
                If AlreadyWarned = True Then
                    ' The blow-count limit is named per inch or per 25 mm to match the unit
                    ' option.
                    Me.txtMessage.Text = "Warning:  The blows per inch has exceeded 10 blows/" & IIf(CalcImperial = True, "inch", "25 mm") & ".  Greater than 10 blows/" & IIf(CalcImperial = True, "inch", "25 mm") & " is not recommended by the manufacturer for continuous use but can be used for short periods."
                Else
                    Me.txtMessage.Text = "Calculation Succeeded."
                End If
                m_WasCalculated = True
            Else
                ' This is reached when an input read after the efficiency step failed, such as
                ' energy, the load range, the increment or hammer efficiency.
                Me.txtMessage.Text = "Hiley calculations could not be performed.  Please complete the inputs in the white boxes and the calculations will be automatically performed."
                m_WasCalculated = False
            End If
        Else
            ' This is reached when a basic input failed: length, coefficient, pile weight, ram or
            ' anvil mass, rebound, BPM, or the pile area needed for auto rebound.
            Me.txtMessage.Text = "Hiley calculations could not be performed.  Please complete the inputs in the white boxes and the calculations will be automatically performed."
            m_WasCalculated = False
        End If

    End Sub

    Private Sub txtHPile_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If m_Loaded = False Then Exit Sub
        ' text box handling for H-Pile Text
        CalculateHPileWeight()
        CalculateHiley()
    End Sub
    ''' <summary>
    ''' Computes the H-pile weight as weight per foot times length in feet, with the weight per foot
    ''' taken from the designation text. For example, "HP12x53" and 40 ft give 53 × 40 = 2120 lb. In
    ''' metric mode the length in metres is turned into feet, and the designation's number is read
    ''' as kg/m and turned into lb/ft, so m_PileWeight still ends up in pounds.
    ''' </summary>
    Sub CalculateHPileWeight()
        Dim CalcImperial As Boolean = optImperial.IsChecked
        Dim LengthFeet As Single = 0
        Dim PileSize As Single = 0
        Dim WeightPerFoot As Single = 0
        Dim Designation As String = ""
        If IsNumeric(txtPileLength.Text) Then
            LengthFeet = txtPileLength.Text
            If CalcImperial = False Then
                LengthFeet = ConvertInputs(LengthFeet, "ft-m")
            End If
            If Not txtHPile.Text = "" Then
                Designation = txtHPile.Text
                ' Only WeightPerFoot is used below. PileSize comes back from the parse but is not
                ' read here.
                ParseHPile(Designation, PileSize, WeightPerFoot)
                If CalcImperial = False Then
                    WeightPerFoot = ConvertInputs(WeightPerFoot, "lb/ft-kg/m")
                    txtHPileWeight.Text = Format(ConvertInputs(WeightPerFoot * LengthFeet, "lb-kg", False), "###################0.0")
                Else
                    ' Imperial weight is shown as the raw product with no Format applied, so it
                    ' can show many decimals.
                    txtHPileWeight.Text = WeightPerFoot * LengthFeet
                End If
                m_PileWeight = WeightPerFoot * LengthFeet
            Else
                txtHPileWeight.Text = ""
                m_PileWeight = 0
            End If
        Else
            m_PileWeight = 0
        End If

        ' The H-pile area is typed in, not derived. In metric mode it is entered in mm² and stored
        ' as in².
        If IsNumeric(txtPileArea_H.Text) Then
            If CalcImperial = False Then
                m_PileArea = txtPileArea_H.Text
                If CalcImperial = False Then
                    m_PileArea = ConvertInputs(m_PileArea, "in²-mm²")
                End If
            Else
                m_PileArea = txtPileArea_H.Text
            End If
        Else
            m_PileArea = 0
        End If
    End Sub
    ''' <summary>
    ''' Splits an H-pile designation at its first "x". The number after the "x" becomes the weight
    ''' per foot, and the digits before it are joined to form the size. For example, "HP14x117"
    ''' gives 117 and 14. A designation with no "x" sets both outputs to 0.
    ''' </summary>
    Private Sub ParseHPile(ByVal PileDesignation As String, ByRef PileSize As Single, ByRef WeightPerFoot As Single)
        Dim CharIndex As Integer = 0
        Dim XPosition As Integer = 0
        Dim Character As String = ""

        'Get the Chars that are at the end of the designation
        If InStr(PileDesignation.ToLower, "x") <> 0 Then
            XPosition = InStr(PileDesignation.ToLower, "x")
            ' A trailing x, or text after it that is not a number, gives a weight of 0 and leaves
            ' PileSize unchanged.
            If XPosition < Len(PileDesignation) AndAlso IsNumeric(Strings.Right(PileDesignation, Len(PileDesignation) - XPosition)) Then
                ' Right takes everything after the "x". With "HP14x117", XPosition is 5, so it
                ' takes the last 8 − 5 = 3 characters, "117".
                WeightPerFoot = Strings.Right(PileDesignation, Len(PileDesignation) - XPosition)
            Else
                WeightPerFoot = 0
                Exit Sub
            End If

            'Get the Pile number which are the chars betweeen the H and the x
            Dim tmpPileSize As String = ""
            CharIndex = 0
            ' Each character before the "x" is tested on its own, and only digits are kept.
            ' Letters are skipped, so "HP14" yields "14". The Do...Loop Until form runs at least
            ' once, even when the "x" is the first character.
            Do
                CharIndex = CharIndex + 1
                Character = Mid(PileDesignation, CharIndex, 1)
                If IsNumeric(Character) Then
                    tmpPileSize = tmpPileSize & Character
                End If
            Loop Until CharIndex >= XPosition - 1

            ' If no digits were found, PileSize keeps whatever value the caller passed in.
            If tmpPileSize <> "" And IsNumeric(tmpPileSize) Then
                PileSize = CSng(tmpPileSize)
            End If
        Else
            PileSize = 0
            WeightPerFoot = 0
        End If
    End Sub

    Private Sub MainWindow_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        ' Imperial is checked while m_Loaded is still False, so any handler reached by that change
        ' that tests m_Loaded does nothing. The hammer selection that follows runs with m_Loaded
        ' True, so FillinHammerData fills the boxes for the first model.
        optImperial.IsChecked = True
        m_Loaded = True
        cmbHammer.SelectedIndex = 0
    End Sub

    Private Sub txtPileLength_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' A length change affects both the pile weight and the Hiley rows, so both are refreshed.
        CalculatePileWeight()
        CalculateHiley()
    End Sub
    ''' <summary>
    ''' Sends the weight calculation to the method for each selected pile tab. Each test is a
    ''' separate If, so with no pile tab selected the shared weight and area keep their last values.
    ''' </summary>
    Public Sub CalculatePileWeight()
        If Me.tbRoundSteel.IsSelected Then
            CalculateSteelPileWeight()
        End If
        If Me.tbHPile.IsSelected Then
            Me.CalculateHPileWeight()
        End If
        If Me.tbConcrete.IsSelected Then
            CalculateConcretePileWeight()
        End If
        If Me.tbOther.IsSelected Then
            Me.CalculateOtherPileWeight()
        End If
    End Sub

    ''' <summary>
    ''' Takes the pile weight and area exactly as the user typed them. In metric mode they are kg
    ''' and mm², converted to pounds and in².
    ''' </summary>
    Private Sub CalculateOtherPileWeight()
        Dim CalcMetric As Boolean = True
        If optImperial.IsChecked = True Then CalcMetric = False
        If IsNumeric(txtPileWeight_O.Text) Then
            m_PileWeight = txtPileWeight_O.Text
            If CalcMetric = True Then
                Me.m_PileWeight = ConvertInputs(m_PileWeight, "lb-kg")
            End If
        Else
            m_PileWeight = 0
        End If
        If IsNumeric(txtPileArea_O.Text) Then
            m_PileArea = txtPileArea_O.Text
            If CalcMetric = True Then
                Me.m_PileArea = ConvertInputs(m_PileArea, "in²-mm²")
            End If
        Else
            m_PileArea = 0
        End If
    End Sub

    ''' <summary>
    ''' Shared TextChanged handler for inputs that feed only the Hiley calculation.
    ''' </summary>
    Private Sub CalculateHileyEvent(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CalculateHiley()
    End Sub

    Private Sub txtConcreteOD_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If m_Loaded = False Then Exit Sub
        CalculatePileWeight()
        CalculateHiley()
    End Sub

    Private Sub txtOther_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If m_Loaded = False Then Exit Sub
        CalculatePileWeight()
        CalculateHiley()
    End Sub

    ''' <summary>
    ''' Pile-set mode starts with a range of 1 to 20 blows in steps of 1. It then reuses the
    ''' working-load handler to relabel the range boxes and recalculate.
    ''' </summary>
    Private Sub optCalcPileSet_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txtWorkingLoad_Min.Text = 1
        txtWorkingLoad_Max.Text = 20
        txtIncrement.Text = 1
        optCalcWorkingLoad_Checked(sender, e)
    End Sub

    ''' <summary>
    ''' Relabels the two range boxes to match the calculation mode and unit option, then
    ''' recalculates. It returns without doing anything while optMetric or optCalcPileSet is still
    ''' Nothing, as when the event arrives before those fields are assigned.
    ''' </summary>
    Private Sub optCalcWorkingLoad_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim CalcMetric As Boolean
        If Not optMetric Is Nothing Then
            CalcMetric = optMetric.IsChecked
            Dim BLOWS As String = "in"
            Dim LOADUNIT As String = "tons"
            If CalcMetric = True Then
                BLOWS = "25 mm"
                LOADUNIT = "kN"
            End If
            If optCalcPileSet IsNot Nothing Then
                If optCalcPileSet.IsChecked = True Then
                    lblWorkingLoad_Min.Content = "Min Blows/" & BLOWS
                    lblWorkingLoad_Max.Content = "Max Blows/" & BLOWS
                ElseIf optCalcUltimateLoad.IsChecked Then
                    lblWorkingLoad_Min.Content = "Min Ultimate Load, " & LOADUNIT
                    lblWorkingLoad_Max.Content = "Max Ultimate Load, " & LOADUNIT
                Else
                    lblWorkingLoad_Min.Content = "Min Working Load, " & LOADUNIT
                    lblWorkingLoad_Max.Content = "Max Working Load, " & LOADUNIT
                End If
                CalculateHiley()
            End If
        End If
    End Sub

    Private Sub btnPrint_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' m_WasCalculated is True only after a run that reached its end, so results from failed
        ' inputs cannot be printed.
        If m_WasCalculated = True Then
            PrintIt()
        Else
            MsgBox("The calcualations must be successfully performed before you can print the results.", , "JALVIBEX Calculator")
        End If
    End Sub


    ''' <summary>
    ''' Builds the printout and sends its paginator to the dialog's PrintDocument. Any exception
    ''' from printing is caught and reported in a message box.
    ''' </summary>
    Private Sub PrintIt()
        'Create the PrintDialog.
        Dim dlg As New PrintDialog()

        'Create the document.
        Dim doc As FlowDocument = CreateFlowDocument(dlg)
        doc.Name = "DocOutput"
        'Run the print process.
        Dim readonlydoc As IDocumentPaginatorSource = doc
        Try
            dlg.PrintDocument(readonlydoc.DocumentPaginator, "JALVIBEX Calculator Printing")
        Catch ex As Exception
            MsgBox("An error occurred while printing.")
        End Try
    End Sub
    ''' <summary>
    ''' Assembles the printout. It starts with a header of logo and title, then the hammer data. If
    ''' the Hiley tab is selected it adds the Hiley inputs and the results table in pages of grids,
    ''' otherwise the Engineering News inputs and results. A usage note comes last. All unit labels
    ''' follow the metric option at print time.
    ''' </summary>
    Private Function CreateFlowDocument(ByVal printDlg As PrintDialog) As FlowDocument
        ' Create the FlowDocument.

        Dim doc As FlowDocument

        'Add content to the PrintDocument
        ' Create the first paragarph.
        Dim sect As Section
        Dim par As Paragraph
        Dim bold As Bold
        Dim Line As Line
        Dim run As Run
        Dim MasterMass As String = "lbs"
        Dim MasterWeight As String = "lbs"
        Dim MasterLoad As String = "tons"
        Dim MasterLength As String = "ft"
        Dim MastertinyLength As String = "in"
        Dim MasterEnergy As String = "ft.lbs"
        Dim MasterPileLength As String = "in"
        Dim Masterdensity As String = "pcf"
        Dim MasterArea As String = "in²"
        Dim CalcMetric As Boolean = optMetric.IsChecked
        ' Only the printed labels change here. The values come from the boxes, which already hold
        ' the current unit.
        If CalcMetric = True Then
            MasterPileLength = "25 mm"
            MasterMass = "kg"
            MasterWeight = "kN"
            MasterLoad = "kN"
            MasterLength = "m"
            MastertinyLength = "mm"
            MasterEnergy = "Joules"
            Masterdensity = "kg/m³"
            MasterArea = "mm²"
        End If

        ' create new flow docuemnt for each page treat like new letter size paper for print output
        doc = New FlowDocument

        ' Set the paper size of the current flow document to match that of the selected printer
        doc.MaxPageWidth = printDlg.PrintableAreaWidth
        ' Making the column width equal to the printable width keeps the FlowDocument in one
        ' column across the page.
        doc.ColumnWidth = printDlg.PrintableAreaWidth 'use this to allow extra width printing

        sect = New Section
        par = New Paragraph

        ' print screeen picture
        Dim image As New System.Windows.Controls.Image
        ' The header image reuses the window logo's Source, so no image is loaded again.
        image.Source = Me.Logo.Source
        image.Width = 300

        Dim GridHeader As New System.Windows.Controls.Grid


        'Add a column
        Dim colC1 As New ColumnDefinition
        colC1.Name = "C1"
        GridHeader.ColumnDefinitions.Add(colC1)
        'Add a column
        Dim colC2 As New ColumnDefinition
        colC2.Name = "C2"
        GridHeader.ColumnDefinitions.Add(colC2)

        Grid.SetColumn(image, 0)
        Grid.SetRow(image, 0)
        GridHeader.Children.Add(image)

        Dim LogoText As New TextBlock
        LogoText.Text = "JALVIBEX Pile Capacity Guide"
        LogoText.FontSize = 26
        LogoText.FontWeight = FontWeights.Bold
        LogoText.TextAlignment = TextAlignment.Left
        LogoText.Margin = New Thickness(25, 50, 0, 0)
        Grid.SetColumn(LogoText, 1)
        Grid.SetRow(LogoText, 0)
        GridHeader.Children.Add(LogoText)
        par.Inlines.Add(GridHeader)
        sect.Blocks.Add(par)

        ' section 2 for input data
        par = New Paragraph
        bold = New Bold
        bold.Inlines.Add(New Run("Hammer Information"))
        par.Inlines.Add(bold)
        sect.Blocks.Add(par)


        par = New Paragraph
        ' SelectedValue.content is late-bound, the same way cmbHammer_SelectionChanged reads the
        ' model name.
        run = New Run("Hammer Model:  " & cmbHammer.SelectedValue.content & vbCrLf &
        "Ram Mass, " & MasterMass & ":  " & RamMass.Text & vbCrLf & _
        "Anvil Mass, " & MasterMass & ":  " & txtAnvilMass.Text & vbCrLf & _
        "Blows per Minute (design):  " & MaxBPM.Text & vbCrLf & _
        "Energy @ BPM (design), " & MasterEnergy & ":  " & MaxPotential.Text)
        par.Inlines.Add(run)
        sect.Blocks.Add(par)
        If Me.tbHileyFormula.IsSelected = True Then

            'New Section Using Hiley Calculations
            par = New Paragraph
            bold = New Bold
            bold.Inlines.Add(New Run("Using the Hiley Formula"))
            par.Inlines.Add(bold)
            sect.Blocks.Add(par)
            'Par
            par = New Paragraph
            ' With auto rebound there is no typed rebound to print, so a note saying it was
            ' computed is printed instead.
            If chkAutoRebound.IsChecked = True Then
                run = New Run("Pile Length, " & MasterLength & ":  " & txtPileLength.Text & vbCrLf &
                                "Coefficient of Restitution:  " & txtCoefficient.Text)
                par.Inlines.Add(run)
                sect.Blocks.Add(par)

                Dim DocAutoReboundNote As New Italic
                par = New Paragraph
                DocAutoReboundNote.Inlines.Add("Rebound will be automatically calculated based on an empirical formula.")
                par.Inlines.Add(DocAutoReboundNote)
            Else
                run = New Run("Pile Length, " & MasterLength & ":  " & txtPileLength.Text & vbCrLf &
                  "Coefficient of Restitution:  " & txtCoefficient.Text & vbCrLf &
                  "Rebound, " & MastertinyLength & ":  " & txtRebound.Text)
                par.Inlines.Add(run)
            End If
            sect.Blocks.Add(par)

            par = New Paragraph
            bold = New Bold
            bold.Inlines.Add(New Run("Pile Data"))
            par.Inlines.Add(bold)
            sect.Blocks.Add(par)
            par = New Paragraph
            ' Only the run for the selected pile tab is built. The tests are separate Ifs, so each
            ' one replaces run.
            If Me.tbRoundSteel.IsSelected Then
                run = New Run("Round Steel Pile" & vbCrLf &
                          "Pile OD, " & MastertinyLength & ":  " & Me.txtSteelOD.Text & vbCrLf &
                          "Wall Thickness, " & MastertinyLength & ":  " & Me.txtSteelThk.Text & vbCrLf &
                          "Cald'd Mass, " & MasterMass & ":  " & Me.txtSteelPileWeight.Text & vbCrLf)
            End If
            If Me.tbConcrete.IsSelected Then
                run = New Run("Solid Round Concrete Pile" & vbCrLf &
                            "Pile OD, " & MastertinyLength & ":  " & Me.txtConcreteOD.Text & vbCrLf &
                            "Concrete wt, " & Masterdensity & ":  " & Me.txtConcreteWeight.Text & vbCrLf &
                            "Cald'd Pile Mass, " & MasterMass & ":  " & Me.txtConcretePileWeight.Text & vbCrLf)
            End If
            If Me.tbHPile.IsSelected Then
                run = New Run("H-Pile" & vbCrLf &
                              "Designation:  " & Me.txtHPile.Text & vbCrLf &
                              "Cald'd Pile Mass, " & MasterMass & ":  " & Me.txtHPileWeight.Text & vbCrLf)
            End If
            If Me.tbOther.IsSelected Then
                run = New Run("User-Entered Pile" & vbCrLf &
                              "Pile Mass, " & MasterMass & ":  " & Me.txtPileWeight_O.Text & vbCrLf &
                              "Pile Cross-sectional Area, " & MasterArea & ":  " & Me.txtPileArea_O.Text & vbCrLf)
            End If

            par.Inlines.Add(run)
            sect.Blocks.Add(par)
            par = New Paragraph

            ' The same two range boxes print as blow counts or loads, depending on the calculation
            ' mode.
            If optCalcPileSet.IsChecked = True Then
                run = New Run("Calculate Results from Blows/" & MasterPileLength & " range" & vbCrLf &
                                      vbTab & "Min Blows/" & MasterPileLength & ":  " & txtWorkingLoad_Min.Text & vbCrLf &
                                        vbTab & "Max Blows/" & MasterPileLength & ":  " & txtWorkingLoad_Max.Text & vbCrLf)
            End If
            If optCalcWorkingLoad.IsChecked = True Then
                run = New Run("Calculate Results from Working Load range" & vbCrLf &
                        vbTab & "Min Working Load, " & MasterLoad & ":  " & txtWorkingLoad_Min.Text & vbCrLf &
                        vbTab & "Max Working Load, " & MasterLoad & ":  " & txtWorkingLoad_Max.Text & vbCrLf)
            End If
            If optCalcUltimateLoad.IsChecked = True Then
                run = New Run("Calculate Results from Ultimate Load range" & vbCrLf &
                        vbTab & "Min Ultimate Load, " & MasterLoad & ":  " & txtWorkingLoad_Min.Text & vbCrLf &
                        vbTab & "Max Ultimate Load, " & MasterLoad & ":  " & txtWorkingLoad_Max.Text & vbCrLf)
            End If
            par.Inlines.Add(run)
            run = New Run(vbTab & "Increment:  " & txtIncrement.Text)
            par.Inlines.Add(run)
            sect.Blocks.Add(par)
            par = New Paragraph
            run = New Run("Inputted Hammer Efficiency:  " & Me.txtHammerEfficiency.Text & vbCrLf &
                        vbTab & "Calculated Efficiency of Blow:  " & Format(m_Efficiency, "#############0.000"))
            par.Inlines.Add(run)
            sect.Blocks.Add(par)

            ' The input section is closed here. The results table goes into new sections, which
            ' can be split further by the page logic below.
            doc.Blocks.Add(sect)

            sect = New Section
            par = New Paragraph
            par.Margin = New Thickness(0)
            sect.Margin = New Thickness(0)


            Dim gd As New Grid
            'NOTE: Table>tablegroup>tablerow>tablecell
            SetupNewPrintGrid(gd)

            Dim i As Integer

            Dim Index As Integer = -1
            Dim j As Integer

            ' Each pass adds one grid row, and a pass that starts a new grid adds its header row
            ' first. Row 0 of each grid holds the column headers, and data rows read TheGrid at i − 1.
            For i = 0 To Me.grdResults.Items.Count - 1 'Gets the DataGrid index -1 for each row
                Index = Index + 1

                ' Index / 45 equals Index \ 45 only when Index is an exact multiple of 45. At
                ' Index 45 the current grid is closed and a new section and grid are started. Each
                ' printed grid therefore holds one header row and 44 data rows.
                If Index / 45 = Index \ 45 And Index > 0 Then
                    par.Inlines.Add(gd)
                    sect.Blocks.Add(par)
                    doc.Blocks.Add(sect)
                    gd = New Grid
                    sect = New Section
                    par = New Paragraph
                    par.Margin = New Thickness(0)
                    sect.Margin = New Thickness(0)
                    Index = 0


                    SetupNewPrintGrid(gd)

                End If

                Do
                    Dim R As RowDefinition = New RowDefinition()
                    R.Name = "R" & Index
                    R.Height = GridLength.Auto
                    gd.RowDefinitions.Add(R)

                    For j = 1 To Me.grdResults.Columns.Count

                        'cell syntax is table>tablegroup>tablerow>tablecell  OR Tabl.RowGroups(0).Rows(i).Cells(C).Blocks.Add(par)
                        Dim TB As TextBox = New TextBox
                        TB.BorderBrush = New SolidColorBrush(Color.FromArgb(0, 0, 0, 0))
                        TB.Foreground = New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
                        TB.FontSize = 14
                        ' Row 0 of each grid takes the bold header text of the matching grdResults
                        ' column.
                        If Index = 0 Then
                            TB.Text = Me.grdResults.Columns(j - 1).Header.ToString
                            TB.FontWeight = FontWeights.Bold
                            TB.Width = 150

                        Else
                            ' The five cases follow the grdResults column order: blows,
                            ' penetration, rebound, ultimate load, safe load.
                            Select Case j
                                Case 1
                                    TB.Text = TheGrid(i - 1).BPM
                                Case 2
                                    TB.Text = TheGrid(i - 1).Penetration
                                Case 3
                                    TB.Text = TheGrid(i - 1).Rebound
                                Case 4
                                    TB.Text = TheGrid(i - 1).Load_Ultimate
                                Case 5
                                    TB.Text = TheGrid(i - 1).Load_Safe
                            End Select
                        End If
                        ' "Refusal" from the grid prints as "Practical Refusal".
                        If TB.Text.ToLower = "refusal" Then TB.Text = "Practical Refusal"

                        TB.Name = "R" & Index & "C" & j


                        ' Every cell takes the width of its 150-unit column, which replaces the
                        ' header's width set above.
                        TB.Width = gd.ColumnDefinitions(j - 1).Width.Value
                        Grid.SetRow(TB, Index)
                        Grid.SetColumn(TB, j - 1)
                        Grid.SetColumnSpan(TB, 1)
                        gd.Children.Add(TB)

                    Next j

                    ' After a new grid's header row, the loop goes round once more for the data row.
                    If Not (Index = 0 And i <> 0) Then Exit Do

                    Line = New Shapes.Line
                    Grid.SetColumn(Line, j - 1)
                    Grid.SetRow(Line, i)
                    Grid.SetColumnSpan(Line, 5)
                    gd.Children.Add(Line)

                    If i <> 0 Then
                        Index = Index + 1
                    End If

                Loop While i <> 0

            Next i
            par.Inlines.Add(gd)
            sect.Blocks.Add(par)
            ' Warning and failure messages are printed under the table. The plain success message
            ' is left out.
            If InStr(Me.txtMessage.Text.ToLower, "calculation succeeded") = 0 Then
                Dim DocMessageNote As New Italic
                par = New Paragraph

                DocMessageNote.Inlines.Add(vbTab & Me.txtMessage.Text)
                par.Inlines.Add(DocMessageNote)
                sect.Blocks.Add(par)

            End If
        Else

            par = New Paragraph
            ' The Engineering News printout lists the four boxes of that tab as they stand, with
            ' no conversion.
            run = New Run("Using the Engineering News Formula:" & vbCrLf &
                  "Energy, " & MasterEnergy & ":  " & Me.txtEnergy.Text & vbCrLf &
                  "Pile Capacity, " & MasterLoad & ":  " & Me.txtCapacity.Text & vbCrLf &
                  "Blows per " & MasterPileLength & ":  " & Me.txtBlows.Text & vbCrLf &
                  MastertinyLength & " per 10 blows:  " & Me.txtInches.Text)
            par.Inlines.Add(run)
            sect.Blocks.Add(par)
        End If

        ' The note goes into whichever section is current: the last results section in the Hiley
        ' branch, or the first section otherwise.
        Dim UsageNote As String = "Note:  Telmevan foundation Solutions diclaims all liability from use of this software.  The software is provided ""as-is"".  It is the responsibility of the user to ensure that the input and output are appropriate and correct for the intended use.  In no event shall Telmevan Foundation Solutions be liable for any direct, indirect, incidental, special, examplary, or consequential damages resulting from the use of this software."
        Dim DocMesageUsageNote As Italic = New Italic
        par = New Paragraph
        DocMesageUsageNote.Inlines.Add(UsageNote)
        par.Inlines.Add(DocMesageUsageNote)
        sect.Blocks.Add(par)

        doc.Blocks.Add(sect)
        Return doc
    End Function

    ''' <summary>
    ''' Sets up a print grid 800 wide with five 150-unit columns. The print loop reads column j − 1
    ''' for each grdResults column, so grdResults must have no more than five columns.
    ''' </summary>
    Public Sub SetupNewPrintGrid(ByRef gd As Grid)
        gd.Width = 800
        gd.ShowGridLines = False
        gd.HorizontalAlignment = Windows.HorizontalAlignment.Left
        gd.VerticalAlignment = Windows.VerticalAlignment.Top

        'Add a column
        Dim colC1 As New ColumnDefinition
        colC1.Name = "C1"
        colC1.Width = New GridLength(150)
        gd.ColumnDefinitions.Add(colC1)
        'Add a column
        Dim colC2 As New ColumnDefinition
        colC2.Name = "C2"
        colC2.Width = New GridLength(150)
        gd.ColumnDefinitions.Add(colC2)
        'Add a column
        Dim colC3 As New ColumnDefinition
        colC3.Name = "C3"
        colC3.Width = New GridLength(150)
        gd.ColumnDefinitions.Add(colC3)
        Dim colC4 As New ColumnDefinition
        colC4.Name = "C4"
        colC4.Width = New GridLength(150)
        gd.ColumnDefinitions.Add(colC4)
        Dim colC5 As New ColumnDefinition
        colC5.Name = "C5"
        colC5.Width = New GridLength(150)
        gd.ColumnDefinitions.Add(colC5)

    End Sub

#Region "Change Units From Metric to English and vice versa"


    Private Sub ChangeUnits(sender As System.Object, e As System.Windows.RoutedEventArgs)

        ' Shared handler for the unit options.
        DoChangeUnits()

    End Sub

    ''' <summary>
    ''' Swaps unit suffixes in labels and converts every box in place. CalcImperial is passed as
    ''' Reverse, so switching to imperial takes values from metric back to imperial.
    ''' </summary>
    Public Sub DoChangeUnits()
        ' The unit option can raise this before optMetric is assigned or before the window has
        ' loaded, and both cases return at once.
        If optMetric Is Nothing Then Exit Sub
        Dim CalcImperial As Boolean
        If m_Loaded = False Then Exit Sub
        If optMetric.IsChecked Then
            CalcImperial = False
        Else
            CalcImperial = True
        End If
        '*** USE THIS code to convert ALL lables that need converting ****'
        '*** Fail Safe in case of addition user entry box for impending patches for revisions ***'
        If CalcImperial = True Then
            ' Replace changes a label only if it still has the old suffix, so relabelling twice in
            ' the same mode has no further effect. The value conversions further down have no such
            ' guard, so this method must run once for each switch of the unit option.
            lblPileLength.Content = Replace(lblPileLength.Content, ", m", ", ft")
            lblRebound.Content = Replace(lblRebound.Content, ", mm", ", in")
            If optCalcPileSet.IsChecked = False Then
                lblWorkingLoad_Min.Content = Replace(lblWorkingLoad_Min.Content, ", kN", ", tons")
                lblWorkingLoad_Max.Content = Replace(lblWorkingLoad_Max.Content, ", kN", ", tons")
            Else
                lblWorkingLoad_Min.Content = Replace(lblWorkingLoad_Min.Content, "/25 mm", "/in")
                lblWorkingLoad_Max.Content = Replace(lblWorkingLoad_Max.Content, "/25 mm", "/in")
            End If
            optCalcPileSet.Content = Replace(optCalcPileSet.Content, "/25 mm", "/in")
            lblSteelOD.Content = Replace(lblSteelOD.Content, ", mm", ", in")
            lblSteelThk.Content = Replace(lblSteelThk.Content, ", mm", ", in")
            lblSteelPileWeight.Content = Replace(lblSteelPileWeight.Content, ", kg", ", lbs")
            lblHPileWeight.Content = Replace(lblHPileWeight.Content, ", kg", ", lbs")
            lblPileWeight_O.Content = Replace(lblPileWeight_O.Content, ", kg", ", lbs")
            lblPileArea_H.Content = Replace(lblPileArea_H.Content, ", mm²", ", in²")
            lblConcreteOD.Content = Replace(lblConcreteOD.Content, ", mm", ", in")
            lblConcreteWeight.Content = Replace(lblConcreteWeight.Content, ", kg/m³", ", pcf")
            lblConcretePileweight.Content = Replace(lblConcretePileweight.Content, ", kg", ", lbs")
            ' The headers are edited only when the grid has at least five columns, since the code
            ' addresses columns 0 to 4.
            If grdResults.Columns.Count > 4 Then
                grdResults.Columns(0).Header = Replace(grdResults.Columns(0).Header, "/25 mm", "/in")
                grdResults.Columns(1).Header = Replace(grdResults.Columns(1).Header, "mm/blow", "in/blow")
                grdResults.Columns(2).Header = Replace(grdResults.Columns(2).Header, ", mm", ", in")
                grdResults.Columns(3).Header = Replace(grdResults.Columns(3).Header, "kN", "tons")
                grdResults.Columns(4).Header = Replace(grdResults.Columns(4).Header, "kN", "tons")
            End If
            lblEnergy.Content = Replace(lblEnergy.Content, ", Joules", ", ft-lbs")
            lblCapacity.Content = Replace(lblCapacity.Content, ", kN", ", tons")
            lblBlows.Content = Replace(lblBlows.Content, "/25 mm", "/in")
            lblInches.Content = Replace(lblInches.Content, "mm/", "In/")
            lblRamMass.Content = Replace(lblRamMass.Content, ", kg", ", lbs")
            lblAnvilMass.Content = Replace(lblAnvilMass.Content, ", kg", ", lbs")
            lblPotential.Content = Replace(lblPotential.Content, ", Joules", ", ft-lbs")
            lblPileArea_H.Content = Replace(lblPileArea_H.Content, ", mm²", ", in²")
            lblPileArea_O.Content = Replace(lblPileArea_O.Content, ", mm²", ", in²")
        Else
            lblPileLength.Content = Replace(lblPileLength.Content, ", ft", ", m")
            lblRebound.Content = Replace(lblRebound.Content, ", in", ", mm")
            If optCalcPileSet.IsChecked = False Then
                lblWorkingLoad_Min.Content = Replace(lblWorkingLoad_Min.Content, ", tons", ", kN")
                lblWorkingLoad_Max.Content = Replace(lblWorkingLoad_Max.Content, ", tons", ", kN")
            Else
                lblWorkingLoad_Min.Content = Replace(lblWorkingLoad_Min.Content, "/in", "/25 mm")
                lblWorkingLoad_Max.Content = Replace(lblWorkingLoad_Max.Content, "/in", "/25 mm")
            End If
            optCalcPileSet.Content = Replace(optCalcPileSet.Content, "/in", "/25 mm")
            lblSteelOD.Content = Replace(lblSteelOD.Content, ", in", ", mm")
            lblSteelThk.Content = Replace(lblSteelThk.Content, ", in", ", mm")
            lblSteelPileWeight.Content = Replace(lblSteelPileWeight.Content, ", lbs", ", kg")
            lblHPileWeight.Content = Replace(lblHPileWeight.Content, ", lbs", ", kg")
            lblPileWeight_O.Content = Replace(lblPileWeight_O.Content, ", lbs", ", kg")
            lblPileArea_H.Content = Replace(lblPileArea_H.Content, ", in²", ", mm²")
            lblConcreteOD.Content = Replace(lblConcreteOD.Content, ", in", ", mm")
            lblConcreteWeight.Content = Replace(lblConcreteWeight.Content, ", pcf", ", kg/m³")
            lblConcretePileweight.Content = Replace(lblConcretePileweight.Content, ", lbs", ", kg")
            If grdResults.Columns.Count > 4 Then
                grdResults.Columns(0).Header = Replace(grdResults.Columns(0).Header, "/in", "/25 mm")
                grdResults.Columns(1).Header = Replace(grdResults.Columns(1).Header, "in/blow", "mm/blow")
                grdResults.Columns(2).Header = Replace(grdResults.Columns(2).Header, ", in", ", mm")
                grdResults.Columns(3).Header = Replace(grdResults.Columns(3).Header, "tons", "kN")
                grdResults.Columns(4).Header = Replace(grdResults.Columns(4).Header, "tons", "kN")
            End If
            lblEnergy.Content = Replace(lblEnergy.Content, ", ft-lbs", ", Joules")
            lblCapacity.Content = Replace(lblCapacity.Content, ", tons", ", kN")
            lblBlows.Content = Replace(lblBlows.Content, "/in", "/25 mm")
            lblInches.Content = Replace(lblInches.Content, "In/", "mm/")
            lblRamMass.Content = Replace(lblRamMass.Content, ", lbs", ", kg")
            lblAnvilMass.Content = Replace(lblAnvilMass.Content, ", lbs", ", kg")
            lblPotential.Content = Replace(lblPotential.Content, ", ft-lbs", ", Joules")
            lblPileArea_H.Content = Replace(lblPileArea_H.Content, ", in²", ", mm²")
            lblPileArea_O.Content = Replace(lblPileArea_O.Content, ", in²", ", mm²")
        End If
        '*** End Global string changes made, individual changes ***'
        ' First the variables conversions in text boxes
        On Error Resume Next


        ' The hammer boxes are converted in place, using the same formats FillinHammerData uses.
        RamMass.Text = Format(ConvertInputs(RamMass.Text, "lb-kg", CalcImperial), "###############0.0")
        txtAnvilMass.Text = Format(ConvertInputs(txtAnvilMass.Text, "lb-kg", CalcImperial), "###############0.0")
        MaxPotential.Text = Format(ConvertInputs(MaxPotential.Text, "ft.lb-Joules", CalcImperial), "###############0")
        If CalcImperial = True Then
            ' The shared area is converted and rounded through Format: three decimals in in² for
            ' imperial, whole mm² for metric. The resulting text is assigned back to the Single.
            m_PileArea = Format(ConvertInputs(m_PileArea, "in²-mm²", CalcImperial), "###############0.000")
            ' Only numeric boxes are converted.
            If IsNumeric(txtPileArea_H.Text) Then
                txtPileArea_H.Text = Format(ConvertInputs(txtPileArea_H.Text, "in²-mm²", CalcImperial), "###############0.000")
            End If
            If IsNumeric(txtPileArea_O.Text) Then
                txtPileArea_O.Text = Format(ConvertInputs(txtPileArea_O.Text, "in²-mm²", CalcImperial), "###############0.000")
            End If
        Else
            m_PileArea = Format(ConvertInputs(m_PileArea, "in²-mm²", CalcImperial), "###############0")
            If IsNumeric(txtPileArea_H.Text) Then
                txtPileArea_H.Text = Format(ConvertInputs(txtPileArea_H.Text, "in²-mm²", CalcImperial), "###############0")
            End If
            If IsNumeric(txtPileArea_O.Text) Then
                txtPileArea_O.Text = Format(ConvertInputs(txtPileArea_O.Text, "in²-mm²", CalcImperial), "###############0")
            End If
        End If

        If Not txtPileLength.Text = "" Then
            ' The length box is converted only when it is not empty. A non-numeric entry comes
            ' back from ConvertInputs as 0.
            txtPileLength.Text = Format(ConvertInputs(txtPileLength.Text, "ft-m", CalcImperial), "###############0.0")
        End If
        If Not txtRebound.Text = "" Then
            txtRebound.Text = Format(ConvertInputs(txtRebound.Text, "in-mm", CalcImperial), "###############0.0")
        End If
        ' Load ranges are converted between tons and kN, but pile-set ranges are blow counts, so
        ' they are left alone. In load mode a non-numeric range box is blanked.
        If optCalcPileSet.IsChecked = False Then
            If IsNumeric(txtWorkingLoad_Min.Text) And Not txtWorkingLoad_Min.Text = "" Then
                txtWorkingLoad_Min.Text = Format(ConvertInputs(txtWorkingLoad_Min.Text, "ton-kN", CalcImperial), "##################0.0")
            Else
                txtWorkingLoad_Min.Text = ""
            End If
            If IsNumeric(txtWorkingLoad_Max.Text) And Not txtWorkingLoad_Max.Text = "" Then
                txtWorkingLoad_Max.Text = Format(ConvertInputs(txtWorkingLoad_Max.Text, "ton-kN", CalcImperial), "##################0.0")
            Else
                txtWorkingLoad_Max.Text = ""
            End If
            If IsNumeric(txtIncrement.Text) And Not txtIncrement.Text = "" Then
                txtIncrement.Text = Format(ConvertInputs(txtIncrement.Text, "ton-kN", CalcImperial), "##################0.0")
            Else
                txtIncrement.Text = ""
            End If
            If txtWorkingLoad_Max.Text <> "" And txtWorkingLoad_Min.Text <> "" Then
                ' After conversion the increment is widened if it would give more than 25 steps.
                ' For example, 0 to 100 with an increment of 2 is 50 steps, so the increment
                ' becomes 100 / 25 = 4.
                If Math.Abs(txtWorkingLoad_Max.Text - txtWorkingLoad_Min.Text) / txtIncrement.Text > 25 Then
                    txtIncrement.Text = Math.Abs(txtWorkingLoad_Max.Text - txtWorkingLoad_Min.Text) / 25
                End If
            End If
        ElseIf txtWorkingLoad_Max.Text <> "" And txtWorkingLoad_Min.Text <> "" Then
            ' Pile-set ranges get the same 25-step limit even though their values are not
            ' converted.
            If Math.Abs(txtWorkingLoad_Max.Text - txtWorkingLoad_Min.Text) / txtIncrement.Text > 25 Then
                txtIncrement.Text = Math.Abs(txtWorkingLoad_Max.Text - txtWorkingLoad_Min.Text) / 25
            End If
        End If
        ' Steel and concrete boxes are converted only when numeric. Anything else is blanked.
        If txtSteelOD.Text <> "" And IsNumeric(txtSteelOD.Text) Then
            txtSteelOD.Text = Format(ConvertInputs(txtSteelOD.Text, "in-mm", CalcImperial), "##############0.0")
        Else
            txtSteelOD.Text = ""
        End If
        If txtSteelThk.Text <> "" And IsNumeric(txtSteelThk.Text) Then
            txtSteelThk.Text = Format(ConvertInputs(txtSteelThk.Text, "in-mm", CalcImperial), "##############0.0")
        End If
        txtSteelPileWeight.Text = ConvertInputs(m_PileWeight, "lb-kg", CalcImperial)
        If txtSteelThk.Text <> "" And IsNumeric(txtSteelThk.Text) Then
            txtHPileWeight.Text = Format(ConvertInputs(m_PileWeight, "lb-kg", CalcImperial), "##############0.0")
        Else
            txtHPileWeight.Text = ""
        End If
        If txtConcreteOD.Text <> "" And IsNumeric(txtConcreteOD.Text) Then
            txtConcreteOD.Text = Format(ConvertInputs(txtConcreteOD.Text, "in-mm", CalcImperial), "#################0.0")
        Else
            txtConcreteOD.Text = ""
        End If
        If txtConcreteWeight.Text <> "" And IsNumeric(txtConcreteWeight.Text) Then
            txtConcreteWeight.Text = Format(ConvertInputs(txtConcreteWeight.Text, "lb/ft³-kg/m³", CalcImperial), "#################0.0")
        Else
            txtConcreteWeight.Text = ""
        End If
        txtConcretePileWeight.Text = Format(ConvertInputs(txtConcretePileWeight.Text, "lb-kg", CalcImperial), "###############0.0")
        txtPileWeight_O.Text = ConvertInputs(txtPileWeight_O.Text, "lb-kg", CalcImperial)

        If txtEnergy.Text <> "" And IsNumeric(txtEnergy.Text) Then
            txtEnergy.Text = Format(ConvertInputs(txtEnergy.Text, "ft.lb-Joules", CalcImperial), "###############0")
        Else
            txtEnergy.Text = ""
        End If
        If txtCapacity.Text <> "" And IsNumeric(txtCapacity.Text) Then
            txtCapacity.Text = Format(ConvertInputs(txtCapacity.Text, "ton-kN", CalcImperial), "###############0")
        End If
        txtInches.Text = ConvertInputs(txtInches.Text, "in-mm", CalcImperial)

        'Finally we recalculate the answers with the new values
        'This should keep the grid and all other items consistant
        If tbNewsFormula.IsSelected = True Then
            Calculate()
        ElseIf tbHileyFormula.IsSelected = True Then
            CalculateHiley()
        End If

    End Sub
#End Region

#Region "If Calculator Shown, Show it"
    ''' <summary>
    ''' WithEvents lets the Closed handler below clear the reference.
    ''' </summary>
    Private WithEvents m_fCalc As frmCalculator
    ''' <summary>
    ''' At most one calculator window is open at a time. A second click brings the open one to the
    ''' front instead of creating another.
    ''' </summary>
    Private Sub btnCalculator_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If m_fCalc Is Nothing Then
            m_fCalc = New frmCalculator
            m_fCalc.Show()
        Else
            m_fCalc.Activate()
        End If

    End Sub

    Private Sub m_fCalc_Closed(sender As System.Object, e As System.EventArgs) Handles m_fCalc.Closed
        ' Clearing the reference lets the next click create a new window.
        m_fCalc = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Switching tabs recalculates the formula that has just become visible.
    ''' </summary>
    Private Sub tabCalculator_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If m_Loaded = False Then Exit Sub
        If tbHileyFormula.IsSelected = True Then
            CalculateHiley()
        End If
        If tbNewsFormula.IsSelected = True Then
            Calculate()
        End If
    End Sub

    ''' <summary>
    ''' A coefficient picked from the list recalculates straight away.
    ''' </summary>
    Private Sub txtCoefficient_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If m_Loaded = False Then Exit Sub
        If tbHileyFormula.IsSelected = True Then
            CalculateHiley()
        End If
    End Sub
    ''' <summary>
    ''' A typed coefficient raises no selection event, so losing focus triggers the recalculation
    ''' instead.
    ''' </summary>
    Private Sub txtCoefficient_LostFocus(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If m_Loaded = False Then Exit Sub
        If tbHileyFormula.IsSelected = True Then
            CalculateHiley()
        End If
    End Sub

    Private Sub MaxPotential_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)

        DoPotentialTextChanged(sender)

    End Sub
    ''' <summary>
    ''' Keeps the design energy and the design BPM consistent for the current ram mass, using BPM =
    ''' sqrt(14490 / (E/W + 0.3)). For example, 17513 ft·lb and a 2000 lb ram give 14490 / 9.0565 =
    ''' 1600, so the BPM is 40. The sender's name picks the direction. Afterwards the visible
    ''' formula is recalculated.
    ''' </summary>
    Private Sub DoPotentialTextChanged(sender As Object)

        If m_Loaded = False Then Exit Sub

        Dim CalcImperial As Boolean = True
        If optMetric.IsChecked Then
            CalcImperial = False
        Else
            CalcImperial = True
        End If
        Dim CanCalc As Boolean = True
        Dim RamWeight As Single = 0
        If IsNumeric(RamMass.Text) Then
            RamWeight = RamMass.Text
            ' The ram mass is converted to pounds so the ratio E/W is in ft·lb per lb in both
            ' modes.
            If CalcImperial = False Then RamWeight = ConvertInputs(RamWeight, "lb-kg")
        Else
            CanCalc = False
        End If
        If CanCalc = True Then
            ' The sender is late-bound and matched by lower-cased name, so only the controls named
            ' MaxPotential and MaxBPM take part.
            If sender.name.ToString.ToLower = "maxpotential" Then
                Dim Potential As Single = 0      'ft·lb
                Dim BPM As Single
                If IsNumeric(Me.MaxPotential.Text) Then
                    Potential = Me.MaxPotential.Text
                    If CalcImperial = False Then Potential = ConvertInputs(Potential, "ft.lb-Joules")
                Else
                    CanCalc = False
                End If
                If CanCalc = True Then
                    Dim PotentialPerRamWeight As Single
                    PotentialPerRamWeight = Potential / RamWeight  'ft·lb/lb == ft² /sec²
                    ' The BPM is rounded to a whole number to match the integer entries in the BPM
                    ' list.
                    BPM = Math.Round(Math.Sqrt(14490 / (PotentialPerRamWeight + 0.3)), 0)  'bpm   ft²/sec²
                    ' m_Loaded is cleared while the BPM is written, so handlers fired by that
                    ' write return at once. This stops the energy from being recomputed from the
                    ' rounded BPM.
                    m_Loaded = False
                    Me.MaxBPM.Text = BPM
                    m_Loaded = True
                End If
            End If
            If sender.name.ToString.ToLower = "maxbpm" Then
                Dim Potential As Single      'ft·lb
                Dim BPM As Single = 0
                ' An entered BPM of 0 or anything non-numeric would make the division below
                ' meaningless, and a non-numeric one stops this branch.
                If IsNumeric(Me.MaxBPM.Text) Then
                    BPM = Me.MaxBPM.Text
                Else
                    CanCalc = False
                End If
                If CanCalc = True Then
                    Dim PotentialPerRamWeight As Single
                    'convert BPM to potential per lbs
                    PotentialPerRamWeight = 14490 / (BPM ^ 2) - 0.3
                    ' Potential = W × (14490 / BPM² − 0.3), the inverse of the BPM formula. For
                    ' example, 2000 lb at 40 bpm gives 2000 × 8.756 = 17513 ft·lb.
                    Potential = Math.Round(RamWeight * PotentialPerRamWeight, 0)
                    m_Loaded = False
                    ' Imperial takes the ft·lb value directly. Metric converts it to Joules.
                    If CalcImperial = True Then
                        Me.MaxPotential.Text = Potential
                    Else
                        ' The potential is computed in ft·lb. In metric mode Reverse False
                        ' converts it to Joules for display, rounded to a whole number.
                        Me.MaxPotential.Text = Format(ConvertInputs(Potential, "ft.lb-Joules", False), "##################0")
                    End If
                    m_Loaded = True
                End If
            End If
            ' The recalculation runs after both boxes agree, so it uses the new pair.
            If tbHileyFormula.IsSelected = True Then
                CalculateHiley()
            End If
            If tbNewsFormula.IsSelected = True Then
                Calculate()
            End If
        End If

    End Sub

    Private Sub chkAutoRebound_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' The rebound box is editable only when auto rebound is off, since CalculateHiley ignores
        ' it otherwise.
        txtRebound.IsEnabled = Not chkAutoRebound.IsChecked
        CalculateHiley()
    End Sub

    Private Sub chkAutoRebound_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txtRebound.IsEnabled = Not chkAutoRebound.IsChecked
        CalculateHiley()
    End Sub

    Private Sub MaxBPM_LostFocus(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' DoGotFocus stored the text when the box gained focus. Only a real change recomputes the
        ' energy, so tabbing through the box leaves it alone.
        If Not m_EntryValue = MaxBPM.Text Then
            DoPotentialTextChanged(sender)
        End If
    End Sub

    Private Sub MaxBPM_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not MaxBPM.SelectedItem Is Nothing Then
            ' The chosen entry's number is copied into Text first, so DoPotentialTextChanged reads
            ' the newly selected BPM.
            MaxBPM.Text = MaxBPM.SelectedItem.content
        End If
        DoPotentialTextChanged(sender)
    End Sub
    Private Sub txtHammerEfficiency_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CalculateHiley()
    End Sub
    ''' <summary>
    ''' When a box gains focus this selects all its text and records its value in m_EntryValue. The
    ''' TextBox cast is tried first and the ComboBox cast second. A failed cast is swallowed, so the
    ''' same handler can serve either kind of control.
    ''' </summary>
    Private Sub DoGotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            CType(sender, TextBox).SelectAll()
        Catch ex As Exception
        End Try
        Try
            m_EntryValue = CType(sender, TextBox).Text
        Catch ex1 As Exception
            Try
                m_EntryValue = CType(sender, ComboBox).Text
            Catch ex2 As Exception

            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Typing a new ram or anvil mass means the values no longer match a listed model. In that case
    ''' the hammer choice moves to the last item in the list. The new text is compared with the
    ''' value recorded at focus, so only a real edit does this.
    ''' </summary>
    Private Sub DoLostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If CType(sender, TextBox).Name.ToLower = "rammass" Or CType(sender, TextBox).Name.ToLower = "txtanvilmass" Then
            If CType(sender, TextBox).Text <> m_EntryValue Then
                ' m_Loaded is cleared so the "Other" entry does not refill and clear the boxes just
                ' edited.
                m_Loaded = False
                cmbHammer.SelectedIndex = cmbHammer.Items().Count - 1
                m_Loaded = True
            End If
        End If
    End Sub

End Class
