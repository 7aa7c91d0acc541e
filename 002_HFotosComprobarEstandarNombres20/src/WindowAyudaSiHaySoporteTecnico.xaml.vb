Option Explicit On
Option Infer Off
Option Strict On

Imports System.IO
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input

Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Ini




''' <summary>
''' Borderless help window. Its size, position, topmost flag, state and visibility persist
''' between runs in a settings section named after this class, so each help window keeps its own
''' values in the shared file.
''' </summary>
Public Class WindowAyudaSiHaySoporteTecnico


    ' Constantes

    ' constantes para guardar las variables en el fichero INI
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ' constantes para valores por defecto 
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 350
    Private Const VALOR_WIN_HEIGHT As Integer = 150



    '-----------------------------------------------------------------------------------------
    ' EVENTOS
    '-----------------------------------------------------------------------------------------


    ''' <summary>
    ''' En el evento Initialized del formulario se lee el fichero INI para variables públicas
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized

        ' Inicializaciones
        InicializacionCamposFormulario()

        ' Leer datos de archivo INI
        LeerDatosVentanaDeIni()
    End Sub


    ''' <summary>
    ''' Saving runs on every close: X button, right-click or any other Close call. An exception
    ''' thrown while saving propagates out of Closing.
    ''' </summary>
    Private Sub MainWindow_Closing(ByVal sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Escribir en para variables públicas en archivo "ini"
        GuardarDatosVentanaEnIni()
    End Sub


    Private Sub InicializacionCamposFormulario()

    End Sub

    ''' <summary>
    ''' Lee los datos del fichero XML de la ventana para tamaño, posición y más
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        '
        Try
            ' Lectura de variables de ventana desde IniFichero


            Dim nombreFichero As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            ' The file name is the module name without extension, so a module "App.dll" gives
            ' "App". The section is the class name, here "WindowAyudaSiHaySoporteTecnico".
            ' Reading and saving must compute both the same way, or saved values are never
            ' found again.
            Dim nombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name

            Using iniFichero As IIniFile = New IniFileXml(nombreFichero)

                ' Controlar que XML pueda tener configuraciones previas o no 
                If iniFichero.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then
                    ' Si había grabado una posicion  con "Left" superior a cero, es que tiene datos correctos
                    ' Solo recuperoa los datos de posicion s cuando es necesario, es decir la windows no tiene centrado el startUpLocation
                    ' En caso de windows con centrado, se quedaran con el valor defecto en el diseñador (es más limpio)

                    If Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterScreen Then
                        ' Left and Top are restored only when the stored Left is above zero
                        ' and the window does not start centred. With no stored value the
                        ' default 20 passes the test. A stored Left of 0, or a negative one
                        ' such as -1200 on a monitor left of the primary, keeps the designer
                        ' position.
                        Me.Left = iniFichero.GetDouble(nombreSeccion, CADENA_WIN_LEFT, CType(VALOR_WIN_LEFT, Double))
                        Me.Top = iniFichero.GetDouble(nombreSeccion, CADENA_WIN_TOP, CType(VALOR_WIN_TOP, Double))
                    End If

                End If

                ' This runs from Initialized, after the XAML attributes are applied, so these
                ' values replace the XAML Width and Height. Missing keys fall back to 350 x
                ' 150.
                Me.Width = iniFichero.GetDouble(nombreSeccion, CADENA_WIN_WIDTH, CType(VALOR_WIN_WIDTH, Double))
                Me.Height = iniFichero.GetDouble(nombreSeccion, CADENA_WIN_HEIGHT, CType(VALOR_WIN_HEIGHT, Double))
                Me.Topmost = iniFichero.GetBoolean(nombreSeccion, CADENA_WIN_TOP_MOST, False)
                ' Stored as the enum's integer: 0 Normal, 1 Minimized, 2 Maximized.
                Me.WindowState = CType(iniFichero.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_STATE, System.Windows.WindowState.Normal), Windows.WindowState)

                ' Visibility has a Byte base type, so the stored integer goes through CByte. A
                ' value outside 0 to 255 overflows and lands in the Catch below. 0 Visible, 1
                ' Hidden, 2 Collapsed.
                Me.Visibility = CType(CByte(iniFichero.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)), Visibility)

            End Using
        Catch ex As Exception

            ' W I N D O W S   M E S S A G E B O X
            ' No se puede usar el WINDOWS MESSAGE BOX de Windows Forms porque no sigue el estilo de la aplicacion


            '' S A V E   E N   L O G  en caso de error 
            Dim resultadoError As String
            ' The report is built once and used both for the log entry and as the message of
            ' the rethrown exception.
            Using resultadoErrorWriter As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                resultadoErrorWriter.WriteLine("----")
                resultadoErrorWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                ' GetCurrentMethod here names this method, because the Catch belongs to it.
                resultadoErrorWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
                                                                        System.Reflection.MethodInfo.GetCurrentMethod.Name)
                resultadoErrorWriter.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                resultadoErrorWriter.WriteLine("----")
                resultadoErrorWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    resultadoErrorWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        resultadoErrorWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        resultadoErrorWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    resultadoErrorWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                resultadoErrorWriter.WriteLine("/ Eof")
                resultadoErrorWriter.Flush()
                resultadoError = resultadoErrorWriter.ToString
            End Using

            ' Escribir en Log
            Using Log As New LogAplicacion2020(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                ' The log is written before the rethrow, so the failure is recorded whatever
                ' the caller does. If logging itself throws, that exception leaves instead of
                ' the wrapped one.
                Log.WriteEntryError(resultadoError)
            End Using

            '' R E - T H R O W   to up level
            Throw New InvalidOperationException(resultadoError, ex)

        End Try


    End Sub

    ''' <summary>
    ''' Guarda los datos del formulario en el Fichero INI
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        '
        Try
            ' Escrituras de Variables de ventana 

            Dim nombreFichero As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            Dim nombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name

            Using iniFichero As IIniFile = New IniFileXml(nombreFichero)
                'Escribimos y guardamos los settings
                'COMPROBAR SI LA VENTANA ESTA MINIMIZADA
                If Me.WindowState = Windows.WindowState.Normal Then
                    ' W I N D O W S ====== S T A T E  =====  N O R M A L 
                    'Grabamos la posición y tamaño.
                    Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    ' In Normal state the live Left, Top, Width and Height are the window's
                    ' own bounds and are saved as they are.
                    Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.Top)
                    Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.Height)

                Else
                    ' W I N D O W S ====== S T A T E   D I A F E R E N T   A   N O R M A L 

                    ' Manejo especial en caso de que windows esté minimizado o maximizado, necesita un guardado de varibles detinto

                    ' Comprobacion antes de guardar el boundRestore, esta inicializado o quedaría valor cero y error
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' When minimised or maximised, the live bounds are not the ones to
                        ' restore, so RestoreBounds is saved. If no restore bounds exist,
                        ' RestoreBounds is Rect.Empty: Left and Top are positive infinity,
                        ' Width and Height negative infinity. Each such value is replaced by
                        ' its default (20, 20, 350, 150), so no infinity reaches the file.
                        Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' Computar windowState a entero 
                Dim contenidoInterger As Int32 = CInt(Me.WindowState)
                If Me.WindowState = Windows.WindowState.Minimized Then contenidoInterger = CInt(Windows.WindowState.Normal)
                ' Saved as an integer so that the GetInt32 read and the enum cast can take it
                ' back.
                Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, contenidoInterger)

                Dim contenidoVisibility As Int32 = CInt(Me.Visibility)
                ' Same integer form as WindowState; read back through CByte.
                Call iniFichero.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, contenidoVisibility)

                iniFichero.Flush()
            End Using

        Catch ex As Exception

            ' W I N D O W S   M E S S A G E   B O X
            ' No se puede usar el WINDOWS MESSAGE BOX de Windows Forms porque no sigue el estilo de la aplicacion


            '' S A V E   E N   L O G  en caso de error 
            Dim resultadoError As String
            Using resultadoErrorWriter As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                resultadoErrorWriter.WriteLine("----")
                resultadoErrorWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                resultadoErrorWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
                                                                        System.Reflection.MethodInfo.GetCurrentMethod.Name)
                resultadoErrorWriter.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                resultadoErrorWriter.WriteLine("----")
                resultadoErrorWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    resultadoErrorWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        resultadoErrorWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        resultadoErrorWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    resultadoErrorWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                resultadoErrorWriter.WriteLine("/ Eof")
                resultadoErrorWriter.Flush()
                resultadoError = resultadoErrorWriter.ToString
            End Using

            ' Escribir en Log
            Using Log As New LogAplicacion2020(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                Log.WriteEntryError(resultadoError)
            End Using

            '' R E - T H R O W   to up level
            Throw New InvalidOperationException(resultadoError, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Para ejecutar la salida de la aplicación de escritorio.
    ''' No se puede usar el comando de aplicacion Quit, Porque puede estar la ventana inutilizada (progress bar, pare el proceso)
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Closing goes through Close so that the Closing handler saves the settings.
        AccionCerrarVentana()
    End Sub


    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Keeps the close command, and so the X button bound to it, always enabled.
        e.CanExecute = True
    End Sub

    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Para capturar cuando se hace click en cualquier zona libre de la ventana, permite moverla
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)

        ' WindowStyle None leaves no title bar, so dragging a free area is the way to move the
        ' window. Clicks handled by the close button do not reach here.
        If e.ChangedButton = MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    ''' <summary>
    ''' El botón derecho hace que se cierre la ventana
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' Right-click closes the window and, through Closing, saves its settings.
        AccionCerrarVentana()
    End Sub

End Class
