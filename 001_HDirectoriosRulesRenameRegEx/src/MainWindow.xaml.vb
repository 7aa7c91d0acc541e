' Closes the window when its main control raises its close event.
Imports System.Windows

Public Class MainWindow

   Private Sub ControlPrincipal_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipal.ZBotonClosePulsado
      Me.Close()
   End Sub
End Class
