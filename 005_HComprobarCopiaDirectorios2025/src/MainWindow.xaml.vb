Class MainWindow

    Private Sub ControlCopias_ZBotonTerminarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlCopias.ZBotonTerminarPulsado
        Me.Close()
    End Sub

End Class
