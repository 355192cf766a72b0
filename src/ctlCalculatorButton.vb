Option Explicit On
Imports System.Windows

Partial Public Class ctlCalculatorButton
    Inherits System.Windows.Controls.UserControl

#Region "Class Globals"
    ''' <summary>
    ''' Defaults to empty so the getter never returns Nothing.
    ''' </summary>
    Public Shared ButtonTextProperty As DependencyProperty = _
        DependencyProperty.Register("ButtonText", GetType(String), GetType(ctlCalculatorButton), _
        New PropertyMetadata("", AddressOf ButtonTextChanged))
#End Region


#Region "Class Properties"
    Public Property ButtonText() As String
        Get
            Return GetValue(ButtonTextProperty)
        End Get
        Set(ByVal value As String)
            SetValue(ButtonTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Markup, bindings and styles set the caption through ButtonTextProperty, so the label follows it here.
    ''' </summary>
    Private Shared Sub ButtonTextChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim CalcButton As ctlCalculatorButton = d
        ' Setting the caption also copies it to LabelText, so the label shows it at once.
        CalcButton.LabelText.Content = e.NewValue
    End Sub
#End Region

End Class
