' Stand-in for the WPF Toolkit's DataGrid (WPFToolkit.dll), which cannot be had here: the
' Pile Capacity window's results grid is WPF's own DataGrid under the toolkit's type name.
Namespace Global.Microsoft.Windows.Controls

    Public Class DataGrid
        Inherits System.Windows.Controls.DataGrid

    End Class

End Namespace
