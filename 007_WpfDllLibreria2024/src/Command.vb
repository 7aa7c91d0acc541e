''' <summary>
''' Comandos de <see cref="Uc_Wpf_SaveFileDialog2024"/>: el botón que abre el diálogo de guardar
''' y el botón que borra el texto. Sus manejadores están en el code-behind del control.
''' </summary>
Public NotInheritable Class Command

    Public Shared ReadOnly Property PulsarBotonParaCargarElObjetoSaveFileDialog2024 As New RoutedUICommand("Elegir el nombre del nuevo fichero", NameOf(PulsarBotonParaCargarElObjetoSaveFileDialog2024), GetType(Command))

    Public Shared ReadOnly Property ZDeleteCommand As New RoutedUICommand("Borrar el texto", NameOf(ZDeleteCommand), GetType(Command))

End Class
