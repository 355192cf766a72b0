''' <summary>
''' Code-behind for the preview form, with no members of its own.
''' </summary>
Public Class frmPreview

End Class
