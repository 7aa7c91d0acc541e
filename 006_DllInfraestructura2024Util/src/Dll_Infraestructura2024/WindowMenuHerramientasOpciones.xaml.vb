' Persists an options dialog's position, size, Topmost flag and window state in an INI file
' between runs, and closes the dialog with an accept or cancel result. The Initialized handler
' restores the saved values before the window is shown, and the Closing handler writes them back.
' Both use the same file, named after this module without its extension, and the same section,
' named after this class, so reading and saving must keep computing those names the same way.
Imports Dll_Infraestructura2024.Util
Imports System.ComponentModel
Imports System.IO
Imports Dll_Infraestructura2024.Util.Ini

Partial Public Class WindowMenuHerramientasOpciones

    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub

    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        LeerDatosVentanaDeIni()
    End Sub


    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub


    Private Sub LeerDatosVentanaDeIni()

        Try
            Dim lLocalNameIni As String = System.IO.Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim lLocalNameSeccion As String = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using LocalIniFile As IniFile = New IniFile(lLocalNameIni)
                Dim lLocalLeft As Double = LocalIniFile.GetDouble(lLocalNameSeccion, "Left", 0)


                ' A stored Left of 0 or less skips restoring position and size and leaves the XAML
                ' values in place. This includes a missing key, whose default is 0.
                If lLocalLeft > 0 Then

                    ' With CenterOwner the owner decides placement, so only the size is restored.
                    If Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterOwner Then
                        Me.Left = LocalIniFile.GetDouble(lLocalNameSeccion, "Left", 0)
                        Me.Top = LocalIniFile.GetDouble(lLocalNameSeccion, "Top", 0)
                    End If
                    Me.Width = LocalIniFile.GetDouble(lLocalNameSeccion, "Width", 0)
                    Me.Height = LocalIniFile.GetDouble(lLocalNameSeccion, "Height", 0)

                End If
                Me.Topmost = LocalIniFile.GetBoolean(lLocalNameSeccion, "Topmost", False)
                ' The stored integer is cast back to WindowState (Normal 0, Minimized 1, Maximized
                ' 2). Saving never writes Minimized.
                Me.WindowState = CType(LocalIniFile.GetInt32(lLocalNameSeccion, "WindowState", 0), Windows.WindowState)
            End Using
        Catch ex As Exception
            ' A read or parse failure is rethrown with a framed message and the original as inner
            ' exception, so it propagates out of initialization.
            Using lMyExcepText As New System.IO.StringWriter
                lMyExcepText.WriteLine("---")
                lMyExcepText.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                lMyExcepText.WriteLine(ex.Message)
                lMyExcepText.WriteLine(" /Eof")
                lMyExcepText.Flush()
                Throw New System.Exception(lMyExcepText.ToString(), ex)
            End Using
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim lLocalNameIni As String = Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim lLocalNameSeccion As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            Using LocalIniFile As IniFile = New IniFile(lLocalNameIni)
                ' RestoreBounds holds the normal-state rectangle while the window is maximized. A
                ' maximized window therefore saves the size it returns to when restored.
                If Me.WindowState = Windows.WindowState.Normal Then
                    LocalIniFile.WriteValue(lLocalNameSeccion, "Left", Me.Left)
                    LocalIniFile.WriteValue(lLocalNameSeccion, "Top", Me.Top)
                    LocalIniFile.WriteValue(lLocalNameSeccion, "Width", Me.Width)
                    LocalIniFile.WriteValue(lLocalNameSeccion, "Height", Me.Height)
                Else
                    LocalIniFile.WriteValue(lLocalNameSeccion, "Left", Me.RestoreBounds.Left)
                    LocalIniFile.WriteValue(lLocalNameSeccion, "Top", Me.RestoreBounds.Top)
                    LocalIniFile.WriteValue(lLocalNameSeccion, "Width", Me.RestoreBounds.Width)
                    LocalIniFile.WriteValue(lLocalNameSeccion, "Height", Me.RestoreBounds.Height)
                End If
                LocalIniFile.WriteValue(lLocalNameSeccion, "Topmost", Me.Topmost)
                ' Minimized is stored as Normal so the window never reopens minimized. Maximized
                ' and Normal are kept as they are.
                LocalIniFile.WriteValue(lLocalNameSeccion, "WindowState", CInt(If(Me.WindowState = Windows.WindowState.Minimized, Windows.WindowState.Normal, Me.WindowState)))
                LocalIniFile.Flush()
            End Using

        Catch ex As Exception
            Using lMyExcepText As New System.IO.StringWriter
                lMyExcepText.WriteLine("---")
                lMyExcepText.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                lMyExcepText.WriteLine(ex.Message)
                lMyExcepText.WriteLine(" /Eof")
                lMyExcepText.Flush()
                Throw New System.Exception(lMyExcepText.ToString, ex)
            End Using
        End Try

    End Sub

    ''' <summary>
    ''' Setting DialogResult requires the window to have been opened with ShowDialog, which then
    ''' returns True. Close raises Closing, which saves the layout.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        Me.DialogResult = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both buttons are always enabled.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Same as accept, but ShowDialog returns False. The layout is saved either way.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub
End Class
