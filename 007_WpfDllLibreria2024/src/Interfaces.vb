Imports System.Windows
Imports System.Windows.Media


''' <summary>
''' Contract over a text box whose members carry a Z prefix and mirror the usual TextBox members.
''' ZValueChanged uses RoutedEventHandler, so listeners receive the sender and RoutedEventArgs.
''' </summary>
Public Interface IMyTextBox
    ' Delegado asociado a la Propiedad Zvalue
    Event ZValueChanged As RoutedEventHandler


    Property ZSpellCheck As Boolean
    Property ZText As String
    Property ZIsReadOnly As Boolean

    Property ZBackground As Brush
    Property ZForeground As Brush

    ''' <summary>
    ''' Obtiene o establece el texto seleccionado.
    ''' </summary>
    Property ZSelectedText As String

    ''' <summary>
    ''' Obtiene o establece el índice de carácter de la primera posición del texto seleccionado
    ''' en la entrada de texto proporcionada por el control TextBox.
    ''' </summary>
    Property ZSelectionStart As Integer

    ''' <summary>
    ''' "Obtiene o establece la longitud de la cadena que se va a seleccionar."
    ''' </summary>
    Property ZSelectionLength As Integer

    ''' <summary>
    ''' Gets or sets a value that indicates how to wrap the text in a TextBox.
    ''' </summary>
    Property ZTextWrapping As TextWrapping

    ''' <summary>
    ''' Hace desplazar el control hasta el final de la última
    ''' línea del contenido del control de texto.
    ''' </summary>
    Sub ZScrollToEnd()

    Sub ZClear()
    Sub ZCopyAll()
    Sub ZSelectAll()

End Interface

''' <summary>
''' Writes a line at one of three levels: info, warning or error. ZClearErrror is named as it
''' stands.
''' </summary>
Public Interface IMyTextBoxWriteLine
    Sub ZWriteEntryInfo(paramTextoQueSeAñade As String)
    Sub ZWriteEntryWarning(paramTextoQueSeAñade As String)
    Sub ZWriteEntryError(paramTextoQueSeAñade As String)

    Sub ZClearErrror()

End Interface
