Class MainWindow

    Private Sub ControlCopiasDirectorios_ZBotonTerminarPulsado(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class
