' Provides a placeholder command that is available for any parameter and, when executed, shows an
' informational message box saying the option is not implemented. The constructor routes the base
' delegates to two Shared members that ignore their parameter. Unlike the editing commands, it
' sets no key gesture or menu text.
Imports System.Windows

Namespace Command
Public NotInheritable Class OpcionNoImplementadaCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()

        MyBase.campoExecuteAction = AddressOf CmdExecute
        MyBase.campoCanExecuteAction = Function(ByVal param) CmdCanExecute(param)

        MyBase.ComandoNombre = GetType(OpcionNoImplementadaCommand).Name
        MyBase.ComandoDescripcion = "Opción No Implementada"
        MyBase.DispararEventosExecuterStartCompleted = False

    End Sub

    ''' <summary>
    ''' Muestra un MessageBox con el texto: "Esta opción no está implementada"
    ''' </summary>
    ''' <param name="parameter">Opcional</param>
    Private Shared Sub CmdExecute(ByVal parameter As Object)

        'Mostramos un MessageBox:
        MessageBox.Show("Esta opción no está implementada", "Opción no implementada", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign)

    End Sub

    ''' <summary>
    ''' Returns True for any parameter, including Nothing, so the command reports itself available
    ''' in every case.
    ''' </summary>
    Private Shared Function CmdCanExecute(Optional ByVal parameter As Object = Nothing) As Boolean
        Return True
    End Function


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me._disposedValue Then
            ' The flag is set before the base call, so a second Dispose returns at once.
            Me._disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub

End Class
End Namespace
