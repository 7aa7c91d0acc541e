Imports System.Windows.Input

''' <summary>
''' Routed command that the X button of the small windows (vm:CustomCommands.Close) binds.
''' </summary>
Public NotInheritable Class CustomCommands

    Private Sub New()
    End Sub

    Public Shared ReadOnly Close As New RoutedUICommand("Cerrar", NameOf(Close), GetType(CustomCommands))

End Class
