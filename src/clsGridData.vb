' Defines one row of five text values and a collection type for many such rows.
' ObservableCollection raises change notifications when rows are added or removed, so a bound view
' can follow the list.
Imports System.Collections.ObjectModel

''' <summary>
''' Every value is kept as a String, so no parsing or checking happens here, and readers must
''' convert the values themselves.
''' </summary>
Public Class clsGridData

    Private m_BPM As String
    Public Property BPM() As String
        Get
            Return m_BPM
        End Get
        Set(ByVal value As String)
            m_BPM = value
        End Set
    End Property

    Private m_Penetration As String
    Public Property Penetration() As String
        Get
            Return m_Penetration
        End Get
        Set(ByVal value As String)
            m_Penetration = value
        End Set
    End Property

    Private m_Rebound As String
    Public Property Rebound() As String
        Get
            Return m_Rebound
        End Get
        Set(ByVal value As String)
            m_Rebound = value
        End Set
    End Property

    Private m_Load_Ultimate As String
    Public Property Load_Ultimate() As String
        Get
            Return m_Load_Ultimate
        End Get
        Set(ByVal value As String)
            m_Load_Ultimate = value
        End Set
    End Property

    Private m_Load_Safe As String
    Public Property Load_Safe() As String
        Get
            Return m_Load_Safe
        End Get
        Set(ByVal value As String)
            m_Load_Safe = value
        End Set
    End Property

End Class

''' <summary>
''' Adds no members of its own. Edits to a row's properties raise no notification, since clsGridData
''' does not implement change notification.
''' </summary>
Public Class GridData
    Inherits ObservableCollection(Of clsGridData)

End Class
