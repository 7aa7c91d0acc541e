Option Explicit On
Option Strict On

Namespace Interfaces
''' <summary>
''' Parameterless counterpart of ICommand: CanExecute and ExecuteTrabajo take no argument, so
''' implementations cannot be bound where System.Windows.Input.ICommand is expected.
''' CanExecuteChanged is the signal for callers to ask CanExecute again.
''' </summary>
Public Interface ICommandSencilla
    '
    ' Resumen:
    '     Ocurre cuando cambian las circunstancias que afectan a si el comando puede ejecutarse
    '     o no.
    Event CanExecuteChanged As EventHandler

    '
    ' Resumen:
    '     Define el método que determina si el comando puede ejecutarse o no en su estado
    '     actual.

    ' Devuelve:
    '     true si este comando se puede ejecutar; en caso contrario, false.
    Function CanExecute() As Boolean
    '
    ' Resumen:
    '     Define el método que se invocará cuando se llame al comando.
    '
    ' Parámetros:
    '   parameter:
    '     Datos utilizados por el comando. Si el comando no requiere que se pasen datos,
    '     este objeto puede ponerse en nullreferencia (Visual Basic: Nothing).
    Sub ExecuteTrabajo()
End Interface
End Namespace
