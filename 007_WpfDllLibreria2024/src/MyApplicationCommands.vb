''' <summary>
''' Comandos propios del menú contextual de <see cref="UC_OpenFolder2024"/>.
''' Sus manejadores están en el code-behind del control; el texto es el que muestran los menús.
''' </summary>
Public NotInheritable Class MyApplicationCommands

    Public Shared ReadOnly Property CopyAll As New RoutedUICommand("Copiar todo", NameOf(CopyAll), GetType(MyApplicationCommands))

    Public Shared ReadOnly Property SearchOnGoogle As New RoutedUICommand("Buscar en internet", NameOf(SearchOnGoogle), GetType(MyApplicationCommands))

    Public Shared ReadOnly Property QuitarSeleccion As New RoutedUICommand("Quitar la selección", NameOf(QuitarSeleccion), GetType(MyApplicationCommands))

    Public Shared ReadOnly Property BorrarEnTextbox2024 As New RoutedUICommand("Borrar el texto", NameOf(BorrarEnTextbox2024), GetType(MyApplicationCommands))

End Class
