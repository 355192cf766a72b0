Option Explicit On
Imports System.Windows

Partial Public Class ctlCalculatorButton
    Inherits System.Windows.Controls.UserControl

#Region "Class Globals"
    ''' <summary>
    ''' Starts empty so the getter never returns Nothing.
    ''' </summary>
    Private m_ButtonText As String = ""
    Public Shared ButtonTextProperty As DependencyProperty = _
        DependencyProperty.Register("Text", GetType(String), GetType(ctlCalculatorButton))
#End Region


#Region "Class Properties"
    Public Property ButtonText() As String
        Get
            Return m_ButtonText
        End Get
        Set(ByVal value As String)
            m_ButtonText = value
            ' Setting the caption also copies it to LabelText, so the label shows it at once.
            LabelText.Content = value
        End Set
    End Property
#End Region

End Class
