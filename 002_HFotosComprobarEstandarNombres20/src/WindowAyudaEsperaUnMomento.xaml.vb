' Keeps a waiting window's position, size, topmost flag, state and visibility between runs and
' exposes whether it has closed. On Initialized the stored layout is read from the settings file
' named after the running module, in a section named after the class, and on Closing it is written
' back and only then is the closed flag set. Callers can poll ZIsClosed to learn that the window
' has gone through Closing. Failures while reading or writing are logged as a text report and
' rethrown as InvalidOperationException wrapping the original.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection


Public Class WindowAyudaEsperaUnMomento
    ' ****************************************
    ' * Constantes privadas * 
    ' ****************************************
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Key names inside this window's section; the read and save methods rely on the same constant
    ''' for each value.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Defaults for a missing key on read and for an infinite RestoreBounds field on save.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460
    ' ****************************************
    ' * Métodos propios de la ventana
    ' ************************************************************************************

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Settings are applied during Initialized; an exception from the read escapes this
        ' handler.
        InicializacionCamposFormulario() 'Escritura de valores por defecto en los campos del formulario
        LeerDatosVentanaDeIni()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Saves the layout first; if that throws, the next line is not reached and ZIsClosed stays
        ' False.
        GuardarDatosVentanaEnIni()
        ' Set during Closing, so a poller sees True from this point on.
        _ZIsClosed = True
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub


    ''' <summary>
    ''' Applies each stored value, with a fallback for an absent key: width and height 460, topmost
    ''' False, state 0 (Normal), visibility 0 (Visible).
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Dim errorComoTexto As String
        Try
            ' Leer datos de la ventana del archivo Ini
            Dim NombreAplicacion As String = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod.Module.Name)
            ' The section is WindowAyudaEsperaUnMomento, matching what GuardarDatosVentanaEnIni
            ' writes, so this window's keys never mix with the help window's.
            Dim NombreSeccion As String = MethodInfo.GetCurrentMethod.DeclaringType.Name
            Using GestorIni As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreAplicacion)
                ' Leemos los datos del archivo Ini
                If GestorIni.GetDouble(NombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then
                    ' Stored position is used only when Left is above zero and the window is not
                    ' centred on its owner; a stored Left of 0 keeps the markup position and skips
                    ' Top as well.
                    If Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Me.Left = GestorIni.GetDouble(NombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = GestorIni.GetDouble(NombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If
                End If
                Me.Width = GestorIni.GetDouble(NombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = GestorIni.GetDouble(NombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = GestorIni.GetBoolean(NombreSeccion, CADENA_WIN_TOP_MOST, False)
                ' Cast from the stored integer: 0 Normal, 1 Minimized, 2 Maximized.
                Me.WindowState = CType(GestorIni.GetInt32(NombreSeccion, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                ' Cast from the stored integer: 0 Visible, 1 Hidden, 2 Collapsed.
                Me.Visibility = CType(GestorIni.GetInt32(NombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)
            End Using
        Catch ex As Exception
            ' Report with local time, module, class and method names, then exception type and
            ' message.
            Using flujoTexto As New StringWriter(CultureInfo.CurrentCulture)
                flujoTexto.WriteLine("----")
                flujoTexto.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                flujoTexto.WriteLine("ERROR {0} > {1} > {2}", MethodInfo.GetCurrentMethod.Module.Name, MethodInfo.GetCurrentMethod.DeclaringType.Name, MethodInfo.GetCurrentMethod.Name)
                flujoTexto.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                flujoTexto.WriteLine("----")
                flujoTexto.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    flujoTexto.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        flujoTexto.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        flujoTexto.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    flujoTexto.WriteLine("Message: [{0}]", ex.Message)
                End If
                flujoTexto.WriteLine("/ Eof")
                flujoTexto.Flush()
                errorComoTexto = flujoTexto.ToString()
            End Using

            ' Written to the application log before the rethrow so the failure is recorded either
            ' way.
            Using log As New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(MethodInfo.GetCurrentMethod.Module.Name)
                log.WriteEntryError(errorComoTexto)
            End Using

            ' Original exception kept as InnerException, report as message.
            Throw New InvalidOperationException(errorComoTexto, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes bounds, topmost flag, state and visibility, then flushes to the file.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Dim errorComoTexto As String

        Try
            ' Guardar datos de la ventana en el archivo Ini
            Dim NombreAplicacion As String = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod.Module.Name)
            Dim NombreSeccion As String = MethodInfo.GetCurrentMethod.DeclaringType.Name
            Using GestorIni As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreAplicacion)
                ' Guardamos los datos en el archivo Ini
                If Me.WindowState = WindowState.Normal Then
                    ' In Normal state the live bounds are the real ones.
                    GestorIni.WriteValue(NombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    GestorIni.WriteValue(NombreSeccion, CADENA_WIN_TOP, Me.Top)
                    GestorIni.WriteValue(NombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    GestorIni.WriteValue(NombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' Si no nos ponemos los parámetros por defecto
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' Reached when maximized or minimized, using RestoreBounds instead; if it
                        ' is Rect.Empty its fields are infinite and each is replaced by its
                        ' default, e.g. Width -∞ is saved as 460.
                        GestorIni.WriteValue(NombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        GestorIni.WriteValue(NombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        GestorIni.WriteValue(NombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        GestorIni.WriteValue(NombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        GestorIni.WriteValue(NombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        GestorIni.WriteValue(NombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        GestorIni.WriteValue(NombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        GestorIni.WriteValue(NombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If
                GestorIni.WriteValue(NombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim valuewindowState As Integer = CInt(Me.WindowState)
                ' Minimized is stored as Normal so the window does not reopen minimized; Maximized
                ' is kept.
                If Me.WindowState = WindowState.Minimized Then valuewindowState = CInt(WindowState.Normal)
                GestorIni.WriteValue(NombreSeccion, CADENA_WIN_WINDOW_STATE, valuewindowState)
                Dim valueWindowVisibility As Integer = CInt(Me.Visibility)
                GestorIni.WriteValue(NombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, valueWindowVisibility)

                ' Forzamos una escritura física en el Archivo Ini
                GestorIni.Flush()
            End Using
        Catch ex As Exception
            ' Same report layout as the read failure, labelled as a write failure.
            Using flujoTexto As New StringWriter(CultureInfo.CurrentCulture)
                flujoTexto.WriteLine("----")
                flujoTexto.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                flujoTexto.WriteLine("ERROR {0} > {1} > {2}", MethodInfo.GetCurrentMethod.Module.Name, MethodInfo.GetCurrentMethod.DeclaringType.Name, MethodInfo.GetCurrentMethod.Name)
                flujoTexto.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                flujoTexto.WriteLine("----")
                flujoTexto.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    flujoTexto.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        flujoTexto.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        flujoTexto.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    flujoTexto.WriteLine("Message: [{0}]", ex.Message)
                End If
                flujoTexto.WriteLine("/ Eof")
                flujoTexto.Flush()
                errorComoTexto = flujoTexto.ToString()
            End Using
            ' Logged and then rethrown out of the Closing handler.
            Using log As New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(MethodInfo.GetCurrentMethod.Module.Name)
                log.WriteEntryError(errorComoTexto)
            End Using

            Throw New InvalidOperationException(errorComoTexto, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Close command handler; closing runs MainWindow_Closing, which saves and sets the flag.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Codigo para cerrar la ventana
        AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' Always true, so the close command stays enabled.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Codigo para cerrar la ventana
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Single close path for the command and the right click.
    ''' </summary>
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

    ' ****************************************
    ' * Métodos públicos
    ' ************************************************************************************
    Private _ZIsClosed As Boolean = False
    ''' <summary>
    ''' Read-only to callers; only MainWindow_Closing changes the field, from False to True, and
    ''' nothing resets it.
    ''' </summary>
    Friend ReadOnly Property ZIsClosed As Boolean
        Get
            Return _ZIsClosed
        End Get
    End Property

    ''' <summary>
    ''' DragMove requires the left button held, so only that button starts a drag.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        If e.ChangedButton = Input.MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    ''' <summary>
    ''' A right click anywhere closes the window, saving the layout and setting ZIsClosed.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub

End Class
