' Splits a fixed number of rows into pages of a given size. Setting PageSize asks PageElement how
' many rows fit its height, and PageCount and GetPage both derive from that figure. GetPage builds
' one PageElement per page, passes TheWindow along, then measures and arranges it at full page
' size.
Imports System.Windows
Imports System.Windows.Documents

Public Class clsGridPaginator
    Inherits DocumentPaginator
    Private m_RowsPerPage As Integer
    Private m_PageSize As Size
    Private m_Rows As Integer

    Public Sub New(ByVal Rows As Integer, ByVal PageSize As Size)
        m_Rows = Rows
        Me.PageSize = PageSize
    End Sub

    Public TheWindow As MainWindow

    Public Overrides Function GetPage(ByVal pageNumber As Integer) As System.Windows.Documents.DocumentPage
        Dim NewRow As Integer

        NewRow = m_RowsPerPage * pageNumber

        ' Pages are zero-based, and the last page takes only the rows left: 90 rows at 40 per page
        ' gives 10 rows on page 2.
        Dim Element As New PageElement(NewRow, Math.Min(m_RowsPerPage, (m_Rows - NewRow)))

        Element.TheWindow = TheWindow

        Element.Width = PageSize.Width
        Element.Height = PageSize.Height

        Element.Measure(PageSize)
        Element.Arrange(New Rect(New Point(0, 0), PageSize))

        Return New DocumentPage(Element)

    End Function

    Public Overrides ReadOnly Property IsPageCountValid() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property PageCount() As Integer
        Get
            If m_RowsPerPage > 0 Then
                ' 90 rows at 40 per page gives Ceiling(2.25) = 3 pages.
                Return CInt(Math.Ceiling(m_Rows / m_RowsPerPage))
            Else
                Return 0
            End If
        End Get
    End Property

    Public Overrides Property PageSize() As System.Windows.Size
        Get
            Return m_PageSize
        End Get
        Set(ByVal value As System.Windows.Size)
            m_PageSize = value
            ' This also runs from the constructor, so rows per page always match the current
            ' height.
            m_RowsPerPage = PageElement.RowsPerPage(PageSize.Height)
        End Set
    End Property

    Public Overrides ReadOnly Property Source() As System.Windows.Documents.IDocumentPaginatorSource
        Get
            Return Nothing
        End Get
    End Property

End Class
