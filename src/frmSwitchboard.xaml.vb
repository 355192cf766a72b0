''' <summary>
''' Serves as a start menu: the user can drag this window, quit, open a web page, or launch the
''' capacity or calculator window. Each launched window runs modally while this one is hidden, and
''' the version label is filled in on load.
''' </summary>
Public Class frmSwitchboard

    Private Sub Label_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' Window is this form's x:Name, not the WPF type. DragMove needs the left button down.
        If e.ChangedButton = MouseButton.Left Then Call Window.DragMove()
    End Sub

    ''' <summary>
    ''' End stops the whole process at once, not just this form.
    ''' </summary>
    Private Sub CloseButton_MouseDown(sender As Object, e As MouseButtonEventArgs)
        End
    End Sub

    Private Sub Rectangle_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Call Window.DragMove()
    End Sub

    Private Sub image_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Call System.Diagnostics.Process.Start("http://www.pilefoundations.example")
    End Sub

    Private Sub imgCapacity_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Dim MW As New MainWindow
        Me.Hide()
        ' ShowDialog blocks until that window closes, so Show runs only afterwards.
        MW.ShowDialog()
        Me.Show()
    End Sub

    Private Sub imgCalculator_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Dim CALC As New frmCalculator
        Me.Hide()
        CALC.ShowDialog()
        Me.Show()
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Me.lblVersion.Content = "Version " & Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
    End Sub
End Class
