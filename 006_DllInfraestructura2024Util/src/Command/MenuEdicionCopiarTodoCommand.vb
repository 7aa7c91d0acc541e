' Copies the whole text of a WPF TextBox to the clipboard, whatever is selected, as a
' DelegateCommand whose execute and can-execute fields point at the private methods below.
' CmdCanExecute enables it only for a TextBox that has text. CmdExecute saves the user's caret and
' selection, selects everything, copies, plays the system beep and then restores the saved state,
' so the visible selection ends up unchanged. Exceptions during the copy are swallowed, and
' Dispose guards repeated calls with a flag.
#Region "Framework"
Imports System.Windows.Input
#End Region

Namespace Command
Public NotInheritable Class MenuEdicionCopiarTodoCommand
    Inherits DelegateCommand
    Public Sub New()
        MyBase.New()
        campoExecuteAction = AddressOf CmdExecute
        campoCanExecuteAction = AddressOf CmdCanExecute
        ComandoNombre = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        ComandoDescripcion = "Copiar TODO el contenido de un System.Windows.Controls.TextBox en el portapapeles"
        DispararEventosExecuterStartCompleted = False
        ' Shift is added so this gesture differs from the Ctrl+C used by the command that copies
        ' only the selection.
        KeyGesture = New KeyGesture(System.Windows.Input.Key.C, ModifierKeys.Control Or ModifierKeys.Shift, "Ctrl+Shift+C")
        TextoParaInterfazUsuario = "Copiar Todo"
    End Sub
    ''' <summary>
    ''' COPIAR TODO el contenido del [TextBox] que se recibe por Parámetro en el Portapapeles
    ''' </summary>
    ''' <param name="parameter">System.Windows.Controls.TextBox</param>
    ''' <remarks></remarks>
    Private Sub CmdExecute(parameter As Object)
        If Not IsNothing(parameter) Then
            Dim pantallaText As System.Windows.Controls.TextBox = Nothing
            Try
                pantallaText = TryCast(parameter, System.Windows.Controls.TextBox)
                If Not IsNothing(pantallaText) Then
                    If pantallaText.Text.Length > 0 Then
                        ' These values must be saved before SelectAll, because SelectAll replaces
                        ' the user's selection.
                        Dim inicio As Integer = pantallaText.SelectionStart
                        Dim selecLength As Integer = pantallaText.SelectionLength
                        Dim selecCaretIndex As Integer = pantallaText.CaretIndex
                        '-----------------------------------
                        'Seleccionar Todo el documento y copiarlo
                        '-----------------------------------
                        CType(pantallaText, System.Windows.Controls.Primitives.TextBoxBase).SelectAll()
                        ' Copy takes the current selection, so the SelectAll just before it is
                        ' what makes the whole text go to the clipboard.
                        CType(pantallaText, System.Windows.Controls.Primitives.TextBoxBase).Copy()
                        ' The beep is the only sign that the copy happened, because the selection
                        ' is restored right after it.
                        System.Media.SystemSounds.Beep.Play()
                        ' The caret is set before the selection, because setting it collapses any
                        ' selection; setting it last would discard the restored range.
                        pantallaText.CaretIndex = selecCaretIndex
                        pantallaText.SelectionStart = inicio
                        pantallaText.SelectionLength = selecLength
                    End If
                End If
            Catch ex As Exception
                '----------------------------------------------
                'ALGUN IDIOTA DIJO
                ' NO VAYAS AL INFIERNO, NO OLVIDES DEJAR VACIO EL CATCH 
                'QUE EL DIOS DEL AMOR TE PERDONARÁ TODOS TUS PECADOS
                '----------------------------------------------
            Finally
                '"Destruir" el TextBox
                If Not IsNothing(pantallaText) Then
                    pantallaText = Nothing
                End If
            End Try
        End If
    End Sub
    Private Function CmdCanExecute(parameter As Object) As Boolean
        Dim laRespuesta As Boolean = False
        If Not IsNothing(parameter) Then
            ' This returns False for Nothing, for a non-TextBox object and for empty text, so the
            ' command is disabled while there is nothing to copy.
            Dim pantallaText As System.Windows.Controls.TextBox = TryCast(parameter, Windows.Controls.TextBox)
            If Not IsNothing(pantallaText) Then
                If pantallaText.Text.Length > 0 Then
                    laRespuesta = True
                End If
            End If
        End If
        Return laRespuesta
    End Function
    'detect redundant calls
    Private _disposedValue As Boolean
    '/' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' A second call finds the flag already set and does nothing; the base is always called
        ' with True.
        If Not _disposedValue Then
            _disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub
End Class
End Namespace
