' Copies the selected text of a WPF TextBox to the clipboard as a command built on
' DelegateCommand, with the constructor pointing the base's execute and can-execute fields at the
' two private methods below. CmdCanExecute enables the command for any TextBox with text, even
' when nothing is selected. CmdExecute copies only when a selection exists, then writes the caret
' and selection back. Any exception during the copy is swallowed, and Dispose uses a flag so
' repeated calls reach the base only once.
#Region "Framework"
Imports System.Windows.Input
#End Region

Namespace Command
Public NotInheritable Class MenuEdicionCopiarCommand
    Inherits DelegateCommand
    Public Sub New()
        MyBase.New()
        campoExecuteAction = AddressOf CmdExecute
        campoCanExecuteAction = AddressOf CmdCanExecute
        ' The name comes from the declaring type through reflection, so it is
        ' "MenuEdicionCopiarCommand" and follows any rename of the class.
        ComandoNombre = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        ComandoDescripcion = "Copiar el texto seleccionado de un System.Windows.Controls.TextBox en el portapapeles"
        DispararEventosExecuterStartCompleted = False
        KeyGesture = New KeyGesture(Key.C, ModifierKeys.Control, "Ctrl+C")
        TextoParaInterfazUsuario = "Copiar"
    End Sub

    ''' <summary>
    '''Copiar el texto seleccionado de un System.Windows.Controls.TextBox en el portapapeles
    ''' 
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
                        ' Start, length and caret are read before the copy and written back
                        ' afterwards. For example, start 4 and length 3 leave the same three
                        ' characters highlighted.
                        Dim inicio As Integer = pantallaText.SelectionStart
                        Dim selecLength As Integer = pantallaText.SelectionLength
                        Dim selecCaretIndex As Integer = pantallaText.CaretIndex
                        ' With a length of 0 nothing is copied and the clipboard keeps its earlier
                        ' content.
                        If selecLength > 0 Then
                            CType(pantallaText, System.Windows.Controls.Primitives.TextBoxBase).Copy()
                        End If
                        ' Setting the caret collapses the selection, so it is set first and the
                        ' selection values set after it are the ones that remain.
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
        ' Nothing, any non-TextBox object, or a TextBox with empty text all return False.
        If Not IsNothing(parameter) Then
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
        ' The flag is set before the base call, so a second Dispose does nothing; the base always
        ' receives True, whatever disposing is.
        If Not _disposedValue Then
            _disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub
End Class
End Namespace
