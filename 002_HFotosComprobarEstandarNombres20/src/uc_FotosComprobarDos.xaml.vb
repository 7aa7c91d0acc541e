' Receives ControlDirectorioDeBusqueda's ZValueChanged routed event and takes no action on it.
Imports Wpf_Dll_Libreria_2024


Public Class Uc_FotosComprobarDos

    Private Sub ControlDirectorioDeBusqueda_ZValueChanged(sender As Object, e As RoutedEventArgs)

    End Sub
End Class
