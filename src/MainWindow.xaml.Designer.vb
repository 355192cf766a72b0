'''<summary>
'''MainWindow
'''</summary>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainWindow
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector

    Friend WithEvents Window As ValbeDor.MainWindow

    Friend WithEvents CloseButtonMouseEnter_BeginStoryboard As System.Windows.Media.Animation.BeginStoryboard

    Friend WithEvents CloseButtonMouseLeave_BeginStoryboard As System.Windows.Media.Animation.BeginStoryboard

    Friend WithEvents OnLogoMouseEnter_BeginStoryboard As System.Windows.Media.Animation.BeginStoryboard

    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid

    Friend WithEvents Logo As System.Windows.Controls.Image

    Friend WithEvents HammerCanvas As System.Windows.Controls.Canvas

    Friend WithEvents lblRamMass As System.Windows.Controls.Label

    Friend WithEvents lblPotential As System.Windows.Controls.Label

    Friend WithEvents lblHammer_Model As System.Windows.Controls.Label

    Friend WithEvents cmbHammer As System.Windows.Controls.ComboBox

    Friend WithEvents lblAnvilMass As System.Windows.Controls.Label

    Friend WithEvents MaxPotential As System.Windows.Controls.TextBox

    Friend WithEvents txtAnvilMass As System.Windows.Controls.TextBox

    Friend WithEvents RamMass As System.Windows.Controls.TextBox

    Friend WithEvents MaxBPM As System.Windows.Controls.ComboBox

    Friend WithEvents TitleBarRectangle As System.Windows.Shapes.Rectangle

    Friend WithEvents CloseButton As System.Windows.Controls.Image

    Friend WithEvents TitleBarLabel As System.Windows.Controls.Label

    Friend WithEvents InternalTitle As System.Windows.Controls.Label

    Friend WithEvents tabCalculator As System.Windows.Controls.TabControl

    Friend WithEvents tbHileyFormula As System.Windows.Controls.TabItem

    Friend WithEvents lblCoefficient As System.Windows.Controls.Label

    Friend WithEvents tabPile As System.Windows.Controls.TabControl

    Friend WithEvents tbRoundSteel As System.Windows.Controls.TabItem

    Friend WithEvents lblSteelOD As System.Windows.Controls.Label

    Friend WithEvents txtSteelOD As System.Windows.Controls.TextBox

    Friend WithEvents lblSteelThk As System.Windows.Controls.Label

    Friend WithEvents txtSteelThk As System.Windows.Controls.TextBox

    Friend WithEvents lblSteelPileWeight As System.Windows.Controls.Label

    Friend WithEvents txtSteelPileWeight As System.Windows.Controls.TextBlock

    Friend WithEvents tbHPile As System.Windows.Controls.TabItem

    Friend WithEvents lblHPile As System.Windows.Controls.Label

    Friend WithEvents txtHPile As System.Windows.Controls.TextBox

    Friend WithEvents lblHPileWeight As System.Windows.Controls.Label

    Friend WithEvents txtHPileWeight As System.Windows.Controls.TextBlock

    Friend WithEvents lblPileArea_H As System.Windows.Controls.Label

    Friend WithEvents txtPileArea_H As System.Windows.Controls.TextBox

    Friend WithEvents tbConcrete As System.Windows.Controls.TabItem

    Friend WithEvents lblConcreteOD As System.Windows.Controls.Label

    Friend WithEvents lblConcreteWeight As System.Windows.Controls.Label

    Friend WithEvents txtConcreteWeight As System.Windows.Controls.TextBox

    Friend WithEvents lblConcretePileweight As System.Windows.Controls.Label

    Friend WithEvents txtConcretePileWeight As System.Windows.Controls.TextBlock

    Friend WithEvents txtConcreteOD As System.Windows.Controls.TextBox

    Friend WithEvents tbOther As System.Windows.Controls.TabItem

    Friend WithEvents lblPileArea_O As System.Windows.Controls.Label

    Friend WithEvents lblPileWeight_O As System.Windows.Controls.Label

    Friend WithEvents txtPileWeight_O As System.Windows.Controls.TextBox

    Friend WithEvents txtPileArea_O As System.Windows.Controls.TextBox

    Friend WithEvents lblPileLength As System.Windows.Controls.Label

    Friend WithEvents txtPileLength As System.Windows.Controls.TextBox

    Friend WithEvents lblWorkingLoad_Min As System.Windows.Controls.Label

    Friend WithEvents txtWorkingLoad_Min As System.Windows.Controls.TextBox

    Friend WithEvents lblRebound As System.Windows.Controls.Label

    Friend WithEvents txtRebound As System.Windows.Controls.TextBox

    Friend WithEvents grpResults As System.Windows.Controls.GroupBox

    Friend WithEvents canCanvas As System.Windows.Controls.Canvas

    Friend WithEvents grdResults As Microsoft.Windows.Controls.DataGrid

    Friend WithEvents optCalcWorkingLoad As System.Windows.Controls.RadioButton

    Friend WithEvents optCalcPileSet As System.Windows.Controls.RadioButton

    Friend WithEvents lblWorkingLoad_Max As System.Windows.Controls.Label

    Friend WithEvents txtWorkingLoad_Max As System.Windows.Controls.TextBox

    Friend WithEvents optCalcUltimateLoad As System.Windows.Controls.RadioButton

    Friend WithEvents lblWorkingLoad_Max_Copy As System.Windows.Controls.Label

    Friend WithEvents txtIncrement As System.Windows.Controls.TextBox

    Friend WithEvents txtCoefficient As System.Windows.Controls.ComboBox

    Friend WithEvents chkAutoRebound As System.Windows.Controls.CheckBox

    Friend WithEvents lblHammerEfficiency As System.Windows.Controls.Label

    Friend WithEvents txtHammerEfficiency As System.Windows.Controls.TextBox

    Friend WithEvents tbNewsFormula As System.Windows.Controls.TabItem

    Friend WithEvents lblEnergy As System.Windows.Controls.Label

    Friend WithEvents txtEnergy As System.Windows.Controls.TextBox

    Friend WithEvents lblCapacity As System.Windows.Controls.Label

    Friend WithEvents txtCapacity As System.Windows.Controls.TextBox

    Friend WithEvents lblBlows As System.Windows.Controls.Label

    Friend WithEvents txtBlows As System.Windows.Controls.TextBlock

    Friend WithEvents lblInches As System.Windows.Controls.Label

    Friend WithEvents txtInches As System.Windows.Controls.TextBlock

    Friend WithEvents txtMessage As System.Windows.Controls.TextBlock

    Friend WithEvents btnPrint As System.Windows.Controls.Button

    Friend WithEvents optMetric As System.Windows.Controls.RadioButton

    Friend WithEvents optImperial As System.Windows.Controls.RadioButton

    Friend WithEvents btnCalculator As System.Windows.Controls.Button

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As System.Uri = New System.Uri("/ValbeDor;component/mainwindow.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.Window = CType(target, ValbeDor.MainWindow)
            Return
        End If
        If (connectionId = 2) Then
            Me.CloseButtonMouseEnter_BeginStoryboard = CType(target, System.Windows.Media.Animation.BeginStoryboard)
            Return
        End If
        If (connectionId = 3) Then
            Me.CloseButtonMouseLeave_BeginStoryboard = CType(target, System.Windows.Media.Animation.BeginStoryboard)
            Return
        End If
        If (connectionId = 4) Then
            Me.OnLogoMouseEnter_BeginStoryboard = CType(target, System.Windows.Media.Animation.BeginStoryboard)
            Return
        End If
        If (connectionId = 5) Then
            Me.LayoutRoot = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 6) Then
            Me.Logo = CType(target, System.Windows.Controls.Image)
            AddHandler Me.Logo.MouseDown, AddressOf Me.image_MouseDown
            Return
        End If
        If (connectionId = 7) Then
            Me.HammerCanvas = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 8) Then
            Me.lblRamMass = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 9) Then
            Me.lblPotential = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 10) Then
            Me.lblHammer_Model = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 11) Then
            Me.cmbHammer = CType(target, System.Windows.Controls.ComboBox)
            AddHandler Me.cmbHammer.SelectionChanged, AddressOf Me.cmbHammer_SelectionChanged
            Return
        End If
        If (connectionId = 12) Then
            Me.lblAnvilMass = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 13) Then
            Me.MaxPotential = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.MaxPotential.TextChanged, AddressOf Me.MaxPotential_TextChanged
            AddHandler Me.MaxPotential.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 14) Then
            Me.txtAnvilMass = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtAnvilMass.TextChanged, AddressOf Me.MaxPotential_TextChanged
            AddHandler Me.txtAnvilMass.GotFocus, AddressOf Me.DoGotFocus
            AddHandler Me.txtAnvilMass.LostFocus, AddressOf Me.DoLostFocus
            Return
        End If
        If (connectionId = 15) Then
            Me.RamMass = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.RamMass.TextChanged, AddressOf Me.MaxPotential_TextChanged
            AddHandler Me.RamMass.GotFocus, AddressOf Me.DoGotFocus
            AddHandler Me.RamMass.LostFocus, AddressOf Me.DoLostFocus
            Return
        End If
        If (connectionId = 16) Then
            Me.MaxBPM = CType(target, System.Windows.Controls.ComboBox)
            AddHandler Me.MaxBPM.LostFocus, AddressOf Me.MaxBPM_LostFocus
            AddHandler Me.MaxBPM.SelectionChanged, AddressOf Me.MaxBPM_SelectionChanged
            AddHandler Me.MaxBPM.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 17) Then
            Me.TitleBarRectangle = CType(target, System.Windows.Shapes.Rectangle)
            AddHandler Me.TitleBarRectangle.MouseLeftButtonDown, AddressOf Me.Rectangle_MouseLeftButtonDown
            Return
        End If
        If (connectionId = 18) Then
            Me.CloseButton = CType(target, System.Windows.Controls.Image)
            AddHandler Me.CloseButton.MouseDown, AddressOf Me.CloseButton_MouseDown
            Return
        End If
        If (connectionId = 19) Then
            Me.TitleBarLabel = CType(target, System.Windows.Controls.Label)
            AddHandler Me.TitleBarLabel.MouseDown, AddressOf Me.Label_MouseDown
            Return
        End If
        If (connectionId = 20) Then
            Me.InternalTitle = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 21) Then
            Me.tabCalculator = CType(target, System.Windows.Controls.TabControl)
            AddHandler Me.tabCalculator.SelectionChanged, AddressOf Me.tabCalculator_SelectionChanged
            Return
        End If
        If (connectionId = 22) Then
            Me.tbHileyFormula = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 23) Then
            Me.lblCoefficient = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 24) Then
            Me.tabPile = CType(target, System.Windows.Controls.TabControl)
            Return
        End If
        If (connectionId = 25) Then
            Me.tbRoundSteel = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 26) Then
            Me.lblSteelOD = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 27) Then
            Me.txtSteelOD = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtSteelOD.TextChanged, AddressOf Me.txtSteelOD_TextChanged
            AddHandler Me.txtSteelOD.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 28) Then
            Me.lblSteelThk = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 29) Then
            Me.txtSteelThk = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtSteelThk.TextChanged, AddressOf Me.txtSteelThk_TextChanged
            AddHandler Me.txtSteelThk.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 30) Then
            Me.lblSteelPileWeight = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 31) Then
            Me.txtSteelPileWeight = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 32) Then
            Me.tbHPile = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 33) Then
            Me.lblHPile = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 34) Then
            Me.txtHPile = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtHPile.TextChanged, AddressOf Me.txtHPile_TextChanged
            AddHandler Me.txtHPile.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 35) Then
            Me.lblHPileWeight = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 36) Then
            Me.txtHPileWeight = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 37) Then
            Me.lblPileArea_H = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 38) Then
            Me.txtPileArea_H = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtPileArea_H.TextChanged, AddressOf Me.txtHPile_TextChanged
            AddHandler Me.txtPileArea_H.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 39) Then
            Me.tbConcrete = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 40) Then
            Me.lblConcreteOD = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 41) Then
            Me.lblConcreteWeight = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 42) Then
            Me.txtConcreteWeight = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtConcreteWeight.TextChanged, AddressOf Me.txtConcreteOD_TextChanged
            AddHandler Me.txtConcreteWeight.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 43) Then
            Me.lblConcretePileweight = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 44) Then
            Me.txtConcretePileWeight = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 45) Then
            Me.txtConcreteOD = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtConcreteOD.TextChanged, AddressOf Me.txtConcreteOD_TextChanged
            AddHandler Me.txtConcreteOD.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 46) Then
            Me.tbOther = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 47) Then
            Me.lblPileArea_O = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 48) Then
            Me.lblPileWeight_O = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 49) Then
            Me.txtPileWeight_O = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtPileWeight_O.TextChanged, AddressOf Me.txtOther_TextChanged
            AddHandler Me.txtPileWeight_O.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 50) Then
            Me.txtPileArea_O = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtPileArea_O.TextChanged, AddressOf Me.txtOther_TextChanged
            AddHandler Me.txtPileArea_O.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 51) Then
            Me.lblPileLength = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 52) Then
            Me.txtPileLength = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtPileLength.TextChanged, AddressOf Me.txtPileLength_TextChanged
            AddHandler Me.txtPileLength.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 53) Then
            Me.lblWorkingLoad_Min = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 54) Then
            Me.txtWorkingLoad_Min = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtWorkingLoad_Min.TextChanged, AddressOf Me.CalculateHileyEvent
            AddHandler Me.txtWorkingLoad_Min.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 55) Then
            Me.lblRebound = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 56) Then
            Me.txtRebound = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtRebound.TextChanged, AddressOf Me.CalculateHileyEvent
            AddHandler Me.txtRebound.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 57) Then
            Me.grpResults = CType(target, System.Windows.Controls.GroupBox)
            Return
        End If
        If (connectionId = 58) Then
            Me.canCanvas = CType(target, System.Windows.Controls.Canvas)
            Return
        End If
        If (connectionId = 59) Then
            Me.grdResults = CType(target, Microsoft.Windows.Controls.DataGrid)
            Return
        End If
        If (connectionId = 60) Then
            Me.optCalcWorkingLoad = CType(target, System.Windows.Controls.RadioButton)
            AddHandler Me.optCalcWorkingLoad.Checked, AddressOf Me.optCalcWorkingLoad_Checked
            Return
        End If
        If (connectionId = 61) Then
            Me.optCalcPileSet = CType(target, System.Windows.Controls.RadioButton)
            AddHandler Me.optCalcPileSet.Checked, AddressOf Me.optCalcPileSet_Checked
            Return
        End If
        If (connectionId = 62) Then
            Me.lblWorkingLoad_Max = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 63) Then
            Me.txtWorkingLoad_Max = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtWorkingLoad_Max.TextChanged, AddressOf Me.CalculateHileyEvent
            AddHandler Me.txtWorkingLoad_Max.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 64) Then
            Me.optCalcUltimateLoad = CType(target, System.Windows.Controls.RadioButton)
            AddHandler Me.optCalcUltimateLoad.Checked, AddressOf Me.optCalcWorkingLoad_Checked
            Return
        End If
        If (connectionId = 65) Then
            Me.lblWorkingLoad_Max_Copy = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 66) Then
            Me.txtIncrement = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtIncrement.TextChanged, AddressOf Me.CalculateHileyEvent
            AddHandler Me.txtIncrement.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 67) Then
            Me.txtCoefficient = CType(target, System.Windows.Controls.ComboBox)
            AddHandler Me.txtCoefficient.SelectionChanged, AddressOf Me.txtCoefficient_SelectionChanged
            AddHandler Me.txtCoefficient.LostFocus, AddressOf Me.txtCoefficient_LostFocus
            Return
        End If
        If (connectionId = 68) Then
            Me.chkAutoRebound = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.chkAutoRebound.Checked, AddressOf Me.chkAutoRebound_Checked
            AddHandler Me.chkAutoRebound.Unchecked, AddressOf Me.chkAutoRebound_Unchecked
            Return
        End If
        If (connectionId = 69) Then
            Me.lblHammerEfficiency = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 70) Then
            Me.txtHammerEfficiency = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtHammerEfficiency.TextChanged, AddressOf Me.txtHammerEfficiency_TextChanged
            AddHandler Me.txtHammerEfficiency.GotFocus, AddressOf Me.DoGotFocus
            Return
        End If
        If (connectionId = 71) Then
            Me.tbNewsFormula = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 72) Then
            Me.lblEnergy = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 73) Then
            Me.txtEnergy = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtEnergy.TextChanged, AddressOf Me.txtEnergy_TextChanged
            Return
        End If
        If (connectionId = 74) Then
            Me.lblCapacity = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 75) Then
            Me.txtCapacity = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.txtCapacity.TextChanged, AddressOf Me.txtCapacity_TextChanged
            Return
        End If
        If (connectionId = 76) Then
            Me.lblBlows = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 77) Then
            Me.txtBlows = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 78) Then
            Me.lblInches = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 79) Then
            Me.txtInches = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 80) Then
            Me.txtMessage = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 81) Then
            Me.btnPrint = CType(target, System.Windows.Controls.Button)
            AddHandler Me.btnPrint.Click, AddressOf Me.btnPrint_Click
            Return
        End If
        If (connectionId = 82) Then
            Me.optMetric = CType(target, System.Windows.Controls.RadioButton)
            AddHandler Me.optMetric.Checked, AddressOf Me.ChangeUnits
            Return
        End If
        If (connectionId = 83) Then
            Me.optImperial = CType(target, System.Windows.Controls.RadioButton)
            AddHandler Me.optImperial.Checked, AddressOf Me.ChangeUnits
            Return
        End If
        If (connectionId = 84) Then
            Me.btnCalculator = CType(target, System.Windows.Controls.Button)
            AddHandler Me.btnCalculator.Click, AddressOf Me.btnCalculator_Click
            Return
        End If
        Me._contentLoaded = True
    End Sub
End Class
