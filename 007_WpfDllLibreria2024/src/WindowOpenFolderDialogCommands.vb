''' <summary>
''' Comandos de <see cref="WindowOpenFolderDialog"/>. Sus manejadores están en el code-behind de la ventana.
''' </summary>
Public NotInheritable Class WindowOpenFolderDialogCommands

    Public Shared ReadOnly Property BotonCrearNuevaCarpeta As New RoutedUICommand("Crear nueva carpeta", NameOf(BotonCrearNuevaCarpeta), GetType(WindowOpenFolderDialogCommands))

    Public Shared ReadOnly Property MenuCrearNuevaCarpetaVisible As New RoutedUICommand("Mostrar botón crear nueva carpeta", NameOf(MenuCrearNuevaCarpetaVisible), GetType(WindowOpenFolderDialogCommands))

    Public Shared ReadOnly Property MenuAyudaContenidos As New RoutedUICommand("Ayuda", NameOf(MenuAyudaContenidos), GetType(WindowOpenFolderDialogCommands))

End Class
