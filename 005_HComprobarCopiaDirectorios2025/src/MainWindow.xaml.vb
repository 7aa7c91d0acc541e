''' <summary>
''' Window code-behind: it closes the window when ControlCopias raises ZBotonTerminarPulsado, and
''' passes the two print-report menu clicks on to the matching ControlCopias actions.
''' </summary>
Class MainWindow

    Private Sub ControlCopias_ZBotonTerminarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlCopias.ZBotonTerminarPulsado
        Me.Close()
    End Sub

    Private Sub MenuArchivoImprimirInforme_Click(sender As Object, e As RoutedEventArgs)
        ControlCopias.AccionMenuArchivoImprimirInforme()
    End Sub

    Private Sub MenuArchivoImprimirInformeErrores_Click(sender As Object, e As RoutedEventArgs)
        ControlCopias.AccionMenuArchivoImprimirInformeErrores()
    End Sub

End Class
