''' <summary>
''' One printed page of the results table for clsGridPaginator. It draws its rows of
''' TheWindow.TheGrid, one line a row at a fixed height, in the order of grdResults' columns.
''' </summary>
Public Class PageElement
    Inherits FrameworkElement

    Private Const RowHeight As Double = 20
    Private Const ColumnWidth As Double = 150
    Private m_FirstRow As Integer
    Private m_Rows As Integer

    Public TheWindow As MainWindow

    Public Sub New(ByVal FirstRow As Integer, ByVal Rows As Integer)
        m_FirstRow = FirstRow
        m_Rows = Rows
    End Sub

    ''' <summary>
    ''' Whole rows only, so a page 400 high holds 20 rows.
    ''' </summary>
    Public Shared Function RowsPerPage(ByVal Height As Double) As Integer
        Return CInt(Math.Floor(Height / RowHeight))
    End Function

    Protected Overrides Sub OnRender(ByVal dc As Media.DrawingContext)
        Dim i As Integer
        Dim j As Integer
        For i = 0 To m_Rows - 1
            Dim Row As clsGridData = TheWindow.TheGrid(m_FirstRow + i)
            ' BPM, penetration, rebound, ultimate load and safe load, as in grdResults.
            Dim Values() As String = {Row.BPM, Row.Penetration, Row.Rebound, Row.Load_Ultimate, Row.Load_Safe}
            For j = 0 To Values.Length - 1
                Dim Text As New Media.FormattedText(Values(j), Globalization.CultureInfo.CurrentCulture, FlowDirection.LeftToRight, _
                    New Media.Typeface("Arial"), 14, Media.Brushes.Black, 1.0)
                dc.DrawText(Text, New Point(j * ColumnWidth, i * RowHeight))
            Next j
        Next i
    End Sub

End Class
