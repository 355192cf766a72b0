Imports System.Windows

Partial Public Class App

End Class
