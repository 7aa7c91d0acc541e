Imports System.Windows.Input

''' <summary>
''' Comandos enrutados (RoutedCommand) de los botones de la vista Uc_PrestamoVista
''' </summary>
Public NotInheritable Class RCCommandsBase

    ''' <summary>
    ''' These commands are created without gestures, so only a bound button or code runs them.
    ''' RCBotonDatosEjemplo is the only one here with a keyboard gesture.
    ''' </summary>
    Public Shared ReadOnly RCBotonCalcularGastos As New RoutedUICommand("Calcular gastos", NameOf(RCBotonCalcularGastos), GetType(RCCommandsBase))

    Public Shared ReadOnly RCBotonImprimirGastos As New RoutedUICommand("Ver gastos", NameOf(RCBotonImprimirGastos), GetType(RCCommandsBase))

    Public Shared ReadOnly RCBotonCalcularPrestamo As New RoutedUICommand("Calcular préstamo", NameOf(RCBotonCalcularPrestamo), GetType(RCCommandsBase))

    ''' <summary>
    ''' The shown text "Ver cuadro de amortización" differs from the field name. The command's Name
    ''' still follows the field through NameOf.
    ''' </summary>
    Public Shared ReadOnly RCBotonImprimirPrestamo As New RoutedUICommand("Ver cuadro de amortización", NameOf(RCBotonImprimirPrestamo), GetType(RCCommandsBase))

    ''' <summary>Ningún botón lo lleva: se lanza con Ctrl+E</summary>
    Public Shared ReadOnly RCBotonDatosEjemplo As New RoutedUICommand("Datos de ejemplo", NameOf(RCBotonDatosEjemplo), GetType(RCCommandsBase),
                                                                     New InputGestureCollection From {New KeyGesture(Key.E, ModifierKeys.Control)})

    ''' <summary>
    ''' This command has the same text as RCBotonCalcularPrestamo but is a separate object. Binding
    ''' one never runs the other's handler.
    ''' </summary>
    Public Shared ReadOnly RCBotonPrestamoEx As New RoutedUICommand("Calcular préstamo", NameOf(RCBotonPrestamoEx), GetType(RCCommandsBase))

    Public Shared ReadOnly RCBotonReset As New RoutedUICommand("Reset", NameOf(RCBotonReset), GetType(RCCommandsBase))

End Class
