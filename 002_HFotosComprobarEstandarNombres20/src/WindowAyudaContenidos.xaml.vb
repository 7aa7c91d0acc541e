' Shows the application's description text in a help window and keeps the window's position, size,
' topmost flag, state, visibility and font-slider value between runs. On Initialized the text box
' is filled and the stored layout is applied, and on Closing the current layout is written back.
' Both settings methods open the same settings file, named after the running module, and use the
' class name as the section, so what the save writes is exactly what the next read finds. A
' failure in either is written to the application log and rethrown as InvalidOperationException
' carrying the original exception. The window can be dragged with the left button and is closed by
' the close command or a right click.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2024
Imports H_FotosComprobarEstandarNombres2024.Util.Menus


Public Class WindowAyudaContenidos
    ' ****************************************
    ' * Constantes privadas * 
    ' ****************************************
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Key names inside this window's section; the read and save methods must use the same constant
    ''' for each value, or a stored value would never be found again.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"
    ''' <summary>
    ''' Key for the font slider, whose value is stored as a whole number.
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_TAMAÑOFUENTE As String = "SliderFontSize"

    ''' <summary>
    ''' Defaults used when a key is missing on read and when a RestoreBounds field is infinite on
    ''' save.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460
    ' ****************************************
    ' * Métodos propios de la ventana
    ' ************************************************************************************

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' The description text is set before the settings are read, so it is already in place if
        ' the read throws; that exception then leaves this Initialized handler.
        InicializacionCamposFormulario() 'Escritura de valores por defecto en los campos del formulario
        LeerDatosVentanaDeIni()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Saves the layout on every close, whatever started it (close command, right click or the
        ' system close); a failure surfaces here as InvalidOperationException.
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
        ' Same source as GenerarTextoContenidos, so the text box and the property give identical
        ' text.
        textBoxContenidos.Text = TextoDescripcionAplicacion.GetDescripcion()
    End Sub


    ''' <summary>
    ''' Applies each stored value, with a fallback when the key is absent: width and height 460,
    ''' topmost False, state 0 (Normal), visibility 0 (Visible), font size 10.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Dim errorComoTexto As String
        Try
            ' Leer datos de la ventana del archivo Ini
            Dim NombreAplicacion As String = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod.Module.Name)
            ' For a module named App.exe the file name becomes App; the section is
            ' WindowAyudaContenidos, the same pair GuardarDatosVentanaEnIni writes to.
            Dim NombreSeccion As String = MethodInfo.GetCurrentMethod.DeclaringType.Name
            Using GestorIni As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreAplicacion)
                ' Leemos los datos del archivo Ini
                If GestorIni.GetDouble(NombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then
                    ' Position is restored only for a stored Left above zero and when the window
                    ' is not centred on its owner. Example: a stored Left of 0 or -300 keeps the
                    ' position from the markup, and the stored Top is then ignored as well.
                    If Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Me.Left = GestorIni.GetDouble(NombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = GestorIni.GetDouble(NombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If
                End If
                Me.Width = GestorIni.GetDouble(NombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = GestorIni.GetDouble(NombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = GestorIni.GetBoolean(NombreSeccion, CADENA_WIN_TOP_MOST, False)
                ' The stored integer is cast straight to the enum: 0 Normal, 1 Minimized, 2
                ' Maximized.
                Me.WindowState = CType(GestorIni.GetInt32(NombreSeccion, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                ' Visibility is cast the same way (0 Visible, 1 Hidden, 2 Collapsed); after it the
                ' slider size is read as an integer and widened to Double, so only whole font
                ' sizes come back.
                Me.Visibility = CType(GestorIni.GetInt32(NombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)

                ' slider
                Me.sliderFontSize.Value = CType(gestorini.GetInt32(nombreSeccion, cadena_win_window_tamañofuente, 10), Double)
            End Using
        Catch ex As Exception
            ' Builds a multi-line report with local time, module, class and method names, then the
            ' exception type and message.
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

            ' The report goes to the application log before the rethrow, so it is recorded even if
            ' a caller swallows the exception.
            Using log As New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(MethodInfo.GetCurrentMethod.Module.Name)
                log.WriteEntryError(errorComoTexto)
            End Using

            ' Keeps the original exception as InnerException and uses the report as the message.
            Throw New InvalidOperationException(errorComoTexto, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes every setting and then flushes; the WindowState check decides where the bounds come
    ''' from.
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
                    ' In Normal state the live Left, Top, Width and Height are the window's real
                    ' bounds.
                    GestorIni.WriteValue(NombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    GestorIni.WriteValue(NombreSeccion, CADENA_WIN_TOP, Me.Top)
                    GestorIni.WriteValue(NombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    GestorIni.WriteValue(NombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' Si no nos ponemos los parámetros por defecto
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' Reached when maximized or minimized, where the live values do not
                        ' describe the normal window, so RestoreBounds is used instead. It can be
                        ' Rect.Empty, whose X and Y are positive infinity and size negative
                        ' infinity; each infinite field falls back to its default, e.g. Left +∞ is
                        ' saved as 20.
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
                ' Minimized is saved as Normal so the window never reopens minimized; Maximized is
                ' kept as is.
                If Me.WindowState = WindowState.Minimized Then valuewindowState = CInt(WindowState.Normal)
                GestorIni.WriteValue(NombreSeccion, CADENA_WIN_WINDOW_STATE, valuewindowState)
                Dim valueWindowVisibility As Integer = CInt(Me.Visibility)
                GestorIni.WriteValue(NombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, valueWindowVisibility)

                ' slider
                Dim valueWindowTamañoFuente As Integer = CInt(Math.Round(Me.sliderFontSize.Value, 0))
                ' Rounded to a whole number to match the integer read: a slider at 12.6 is saved
                ' as 13.
                gestorini.WriteValue(nombreSeccion, cadena_win_window_tamañofuente, valueWindowTamañoFuente)

                ' Forzamos una escritura física en el Archivo Ini
                GestorIni.Flush()
            End Using
        Catch ex As Exception
            ' Same report layout as in LeerDatosVentanaDeIni, labelled as a write failure.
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
            ' Logged first and then rethrown from the Closing handler, wrapping the original
            ' exception.
            Using log As New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(MethodInfo.GetCurrentMethod.Module.Name)
                log.WriteEntryError(errorComoTexto)
            End Using

            Throw New InvalidOperationException(errorComoTexto, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to the close command; closing goes through MainWindow_Closing, so the layout is saved.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Codigo para cerrar la ventana
        AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' Always true, so the close command is never shown as disabled.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Codigo para cerrar la ventana
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Single close path shared by the command and the right-click handler.
    ''' </summary>
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub


    ''' <summary>
    ''' DragMove needs the left button held down, so it is called only for that button; other
    ''' buttons do nothing here.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        If e.ChangedButton = Input.MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    ''' <summary>
    ''' A right click anywhere on the window closes it, which also saves the layout.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub

    ' ****************************************
    ' * Métodos públicos  / accessors
    ' ************************************************************************************

    ''' <summary>
    ''' Retorna el literal de la descripción de la aplicacion para visualizarla en la ventana de ayuda
    ''' </summary>
    ''' <returns>literal como descripción de la aplicacion</returns>
    Protected Friend ReadOnly Property GenerarTextoContenidos As String
        Get
            ' Recomputed on each read from TextoDescripcionAplicacion rather than taken from the
            ' text box, so anything typed into the box is not returned.
            Return TextoDescripcionAplicacion.GetDescripcion()
        End Get
    End Property

End Class
