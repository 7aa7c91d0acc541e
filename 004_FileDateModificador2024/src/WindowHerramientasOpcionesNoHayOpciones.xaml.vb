' Keeps a small window's placement between runs. At Initialized it reads position, size, topmost
' flag, window state and visibility from an XML-backed INI store. The store file is named after
' the module without its extension, and the section is the class name. At Closing it writes the
' same values back and flushes them. If either store method fails, it logs a formatted error
' report and rethrows it inside an InvalidOperationException. The window is dragged with the left
' button and closed by a right click or the close command; every close path ends in Close, which
' raises Closing and so triggers the save.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Windows.Automation.Peers
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Log


Public Class WindowHerramientasOpcionesNoHayOpciones


#Region "propiedades privadas de Posición de la Ventana "

    ''' <summary>
    ''' Key names inside the class section. Reads and writes share these constants, so renaming one
    ''' leaves the value stored under the old key unread and the default is used instead.
    ''' </summary>
    Const CADENA_WIN_LEFT As String = "Left"
    Const CADENA_WIN_TOP As String = "Top"
    Const CADENA_WIN_WIDTH As String = "Width"
    Const CADENA_WIN_HEIGHT As String = "Height"
    Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Defaults passed to the INI getters on read. On save they replace any RestoreBounds
    ''' coordinate that is infinite.
    ''' </summary>
    Const VALOR_WIN_LEFT As Integer = 20
    Const VALOR_WIN_TOP As Integer = 20
    Const VALOR_WIN_WIDTH As Integer = 350
    Const VALOR_WIN_HEIGHT As Integer = 150
#End Region

    ''' <summary>
    ''' Field setup runs first and the stored placement is applied afterwards, both at Initialized,
    ''' which comes before the window is first shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Saves on every close, whatever caused it. An exception from the save is rethrown, so it
    ''' escapes this Closing handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    ''' <summary>
    ''' Empty in this window, so Initialized in practice only restores the stored placement.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()
    End Sub


#Region "Código de Lectura y escritura de Parámetros Persistentes en fichero de 'INI'"
    ''' <summary>
    ''' Reads each stored value with its default and applies it to the window. Any failure is logged
    ''' and rethrown, so it escapes the Initialized handler.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            '// El nombre del fichero 'INI' será el mismo que el del proyecto
            Dim NombreFicheroIniSinExtension = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            '// La sección es el nombre de la clase
            Dim Seccion = MethodBase.GetCurrentMethod().DeclaringType.Name


            ' The store is opened for this read only and disposed when the Using block ends;
            ' nothing is written back here.
            Using FicheroIni As IIniFile = New IniFileXml(NombreFicheroIniSinExtension)
                '// Calculamos el valor de Left, Top y el resto!
                If FicheroIni.GetDouble(Seccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterScreen Then
                    Me.Left = FicheroIni.GetDouble(Seccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = FicheroIni.GetDouble(Seccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If

                Me.Width = FicheroIni.GetDouble(Seccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = FicheroIni.GetDouble(Seccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = FicheroIni.GetBoolean(Seccion, CADENA_WIN_TOP_MOST, False)
                ' The Integer from GetInt32 is converted implicitly to the WindowState enum: 0
                ' Normal, 1 Minimized, 2 Maximized. A stored 2 reopens the window maximized.
                Me.WindowState = FicheroIni.GetInt32(Seccion, CADENA_WIN_WINDOW_STATE, Windows.WindowState.Normal)

                ' Visibility is stored as its enum integer: 0 Visible, 1 Hidden, 2 Collapsed. A
                ' stored 1 brings the window back hidden.
                Me.Visibility = FicheroIni.GetInt32(Seccion, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)
            End Using

        Catch ex As Exception
            ' Builds a multi-line report: separator, local time, module > class > method, the
            ' exception type and message, then an end marker. It writes the report to the
            ' application log and rethrows it with the original exception as InnerException.
            Dim cadenaMsgErr As String
            Using writer = New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                ' The format {0,-16} left-aligns the label and pads it to 16 characters so the
                ' date column lines up.
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                cadenaMsgErr = writer.ToString()
            End Using
            Using log As LogAplicacion2020 = New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                log.WriteEntryError(cadenaMsgErr)
            End Using
            Throw New InvalidOperationException(cadenaMsgErr, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the placement the window would have in Normal state, plus topmost, state and
    ''' visibility, then flushes. Errors follow the same log-and-rethrow pattern as the read.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            '// El nombre del fichero 'INI' será el mismo que el del proyecto
            Dim NombreFicheroIniSinExtension = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            '// La sección es el nombre de la clase
            Dim Seccion = MethodBase.GetCurrentMethod().DeclaringType.Name


            Using FicheroIni As IIniFile = New IniFileXml(NombreFicheroIniSinExtension)
                '// Controlamos el estado de la ventana para grabar en ' Top, Left, Width, Height' el valor real restaurado a 'Normal'
                '// independientemente de que la ventana persistente sea maximizada o minimizada
                If (Me.WindowState = Windows.WindowState.Normal) Then
                    '// Guardamos los datos en 'INI' directamente
                    FicheroIni.WriteValue(Seccion, CADENA_WIN_LEFT, Me.Left)
                    FicheroIni.WriteValue(Seccion, CADENA_WIN_TOP, Me.Top)
                    FicheroIni.WriteValue(Seccion, CADENA_WIN_WIDTH, Me.Width)
                    FicheroIni.WriteValue(Seccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    '// Uso 'Me.RestoreBounds' que contiene los valores  de posición de la ventana para el estado 'Normal/Restaurada', independientemente
                    '// de que la ventana se haya cerrado en estado maximizado o minimizado. También contempla si se ha cambiado de monitor.
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left)) Then
                        FicheroIni.WriteValue(Seccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        FicheroIni.WriteValue(Seccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top)) Then
                        FicheroIni.WriteValue(Seccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        FicheroIni.WriteValue(Seccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width)) Then
                        FicheroIni.WriteValue(Seccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        FicheroIni.WriteValue(Seccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height)) Then
                        FicheroIni.WriteValue(Seccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        FicheroIni.WriteValue(Seccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                ' Topmost is saved as a Boolean and read back with GetBoolean, default False.
                FicheroIni.WriteValue(Seccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                '// Almacenamos el entero correspondiente al estado de ventana
                Dim valorEstadoVentana = CInt(Me.WindowState)
                FicheroIni.WriteValue(Seccion, CADENA_WIN_WINDOW_STATE, valorEstadoVentana)

                '// Añado Visibilidad
                Dim valorVisibilidad As Integer = CInt(Me.Visibility)
                FicheroIni.WriteValue(Seccion, CADENA_WIN_WINDOW_VISIBILITY, valorVisibilidad)

                '// Persistimos en el disco duro
                FicheroIni.Flush()
            End Using

        Catch ex As Exception
            Dim cadenaMsgErr As String
            Using writer = New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                cadenaMsgErr = writer.ToString()
            End Using
            Using log As LogAplicacion2020 = New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                log.WriteEntryError(cadenaMsgErr)
            End Using
            Throw New InvalidOperationException(cadenaMsgErr, ex)
        End Try
    End Sub
#End Region


#Region "Métodos para el cierre de la ventana"

    ''' <summary>
    ''' Runs when the close command executes and uses the single close path. The routed event is not
    ''' marked handled here.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        '// El usuario a ejecutado algo que lleva consigo el cierre de la ventana
        AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' CanExecute is always true, so controls bound to the close command are never disabled.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        '// Control que indica que el 'Close Command' se puede ejecutar siempre
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Close raises Closing, so every path through here saves the placement.
    ''' </summary>
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

#End Region

#Region "Métodos de Trabajo"

    ''' <summary>
    ''' DragMove throws InvalidOperationException when the left button is not pressed. This check
    ''' limits it to left-button presses, and other buttons pass through untouched.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        '// El usuario presiona el botton izquierdo, aprovechamos para permitir que se mueva la ventana
        If e.ChangedButton = Windows.Input.MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub


    ''' <summary>
    ''' A right click closes the window, which saves its placement through Closing. The event is
    ''' left unhandled.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        '// Pulsando sobre el botón derecho, cierro la ventana
        AccionCerrarVentana()
    End Sub

#End Region


End Class
