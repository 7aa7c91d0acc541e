Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Media
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input


Imports Dll_Infraestructura2024.LayerAccesoDatos
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Lanzar


Public Class WindowMuestraMensaje


    ' ATENCION: antes de tocar nada leer el PDF que acompaña a esta solución
    ' Propiedades de configuración
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ' Valores por defecto de configuración
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

    ''' <summary>
    ''' CONSTRUCTOR
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Texto de cabecera. Lo que se imprime en el textbox de cabecera
    ''' </summary>
    ''' <value>devuelve un string ''. Vacio si el textbox esta vacio</value>
    Public Property ZCabecera As String
        Get
            'obtenemos el valor de la propiedad desde la UI
            If LocalTextBoxCabecera.Text Is Nothing Then
                ' The getters never return Nothing, so callers can use the result without a null
                ' check.
                Return String.Empty
            Else
                Return LocalTextBoxCabecera.Text
            End If
        End Get
        Set(value As String)
            LocalTextBoxCabecera.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Texto principal del mensaje. Lo que se muestra en el textbox central
    ''' </summary>
    ''' <value>devuelve un string. Vacio si el textbox esta vacio</value>
    Public Property ZMensaje As String
        Get
            'obtenemos el valor de la propiedad desde la UI
            If LocalTextBox.Text Is Nothing Then
                Return String.Empty
            Else
                Return LocalTextBox.Text
            End If
        End Get
        Set(value As String)
            LocalTextBox.Text = value
        End Set
    End Property

#Region "INICO Y FINAL DE LAS VENTANAS"

    ''' <summary>
    ''' REGION: CODIGO PARA LA CARGA/DESCARGA. CODIGO DE ARRANQUE Y CIERRE DE ESTE FORMULARIO
    ''' en esta se region se recogen los eventos de comienzo y final de la ventana, es decir lo referentes
    ''' al arranque y cierre de la ventana.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        'Accion 01: rellenar los controles del formulario
        InicializacionCamposFormulario()

        'Accion 02 capturar evento de posicoin de la ventana y recuperar posicion de fichero Ini de recursos
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Inicializacion de los campos del formulario
    ''' </summary>
    Private Sub InicializacionCamposFormulario()
        'no se precisa nada en esta ventana
    End Sub


    ''' <summary>
    ''' Se producira cuando se cierre la ventana
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Every close path ends here: the button, the menu, Escape and right-click. The state is
        ' therefore saved once per close, whichever path was used.
        GuardarDatosVentanaEnIni()
    End Sub

#End Region ' INICO Y FINAL DE LAS VENTANAS

#Region "POSICION DE LA VENTANA"

    ''' <summary>
    ''' REGION: posicion de la ventana.
    ''' en esta región se guardan los datos de posición y tamaño de la ventana para que el usuario no tenga que volver a tocar
    ''' la ventana y su posicion, tamaño...o estado (maximizada...)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LeerDatosVentanaDeIni()
        Try

            'El archivo INI ya tiene una sección 'relativa a este formulario'.
            'de modo que sólo precisaremos los valores de variables internas
            Dim localFuncion As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' The section is the class name, WindowMuestraMensaje, and it must match the one
            ' computed in GuardarDatosVentanaEnIni or the saved values are never read back.
            Dim localSeccion As String = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name


            ' The file name is the module name without its extension, so a module named X.dll uses
            ' X. Every window in the same module shares that file and is kept apart only by its
            ' section.
            Using MyFicheroIniRecursos As New IniFileXml(localFuncion)
                ' This runs from the Initialized event, which fires inside InitializeComponent, so
                ' WindowStartupLocation here is only what the XAML sets. A CenterScreen assigned
                ' by the caller after New comes too late to skip the saved position. A stored Left
                ' of 0 or less, including the 0 default when nothing is stored, leaves both Left
                ' and Top at their startup values.
                If MyFicheroIniRecursos.GetDouble(localSeccion, CADENA_WIN_LEFT, 0) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen Then
                    Me.Left = MyFicheroIniRecursos.GetDouble(localSeccion, CADENA_WIN_LEFT, 0)
                    Me.Top = MyFicheroIniRecursos.GetDouble(localSeccion, CADENA_WIN_TOP, 0)
                End If

                ' The 450 fallback replaces the XAML size of 700 by 400 whenever no width or
                ' height is stored yet, so a first run opens at 450 by 450.
                Me.Width = MyFicheroIniRecursos.GetDouble(localSeccion, CADENA_WIN_WIDTH, 450)
                Me.Height = MyFicheroIniRecursos.GetDouble(localSeccion, CADENA_WIN_HEIGHT, 450)

                ' When TopMost is missing, the window is not kept above others.
                Me.Topmost = MyFicheroIniRecursos.GetBoolean(localSeccion, CADENA_WIN_TOP_MOST, False)

                ' Size is applied before the state, so a window restored as maximized keeps the
                ' saved normal size as the bounds it returns to.
                Dim localEstado As WindowState = CType(MyFicheroIniRecursos.GetInt32(localSeccion, CADENA_WIN_WINDOW_STATE, WindowState.Normal), WindowState)
                If localEstado = WindowState.Minimized Then localEstado = WindowState.Normal
                Me.WindowState = localEstado
                ' Visibility is not restored here; the caller decides when to show the window.
            End Using
        Catch ex As Exception
            'guardamos log de error.
            Dim cadenaErrores As String = String.Empty
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                ' The timestamp uses the current culture's full date and time pattern, so the log
                ' text differs between locales.
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                cadenaErrores = sw.ToString()
            End Using
            ' The wrapped exception escapes the Initialized handler, so a failure reading the file
            ' makes the window constructor fail. The first exception stays as InnerException.
            Throw New InvalidOperationException(cadenaErrores, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Guardar las coordenadas de ésta ventana en un fichero externo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GuardarDatosVentanaEnIni()
        Try

            'El archivo INI ya tiene una sección 'relativa a este formulario'.
            'de modo que sólo precisaremos los valores de variables internas
            Dim localFuncion As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim localSeccion As String = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name


            Using MyFicheroIniRecursos As New IniFileXml(localFuncion)
                ' Outside the Normal state the saved values come from RestoreBounds, so a
                ' maximized or minimized window stores the size it will return to, not the
                ' full-screen one.
                If Me.WindowState = WindowState.Normal Then
                    MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_LEFT, Me.Left)
                    MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_TOP, Me.Top)
                    MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_WIDTH, Me.Width)
                    MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds is Rect.Empty, with infinite coordinates and sizes, when the
                    ' window has no normal bounds to report. Each field then falls back to its own
                    ' default: 20, 20, 700 and 400.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' State and visibility are stored as their enum integer values, and reading casts
                ' them back from GetInt32, so both sides must keep using the integer form.
                Dim localMyWinEstado As Integer = CInt(Me.WindowState)
                MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_WINDOW_STATE, localMyWinEstado)

                Dim localMyWinVisibilidad As Integer = CInt(Me.Visibility)
                MyFicheroIniRecursos.WriteValue(localSeccion, CADENA_WIN_WINDOW_VISIBILITY, localMyWinVisibilidad)

                MyFicheroIniRecursos.Flush()
            End Using
        Catch ex As Exception
            'guardamos log de error.
            Dim cadenaErrores As String = String.Empty
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                cadenaErrores = sw.ToString()
            End Using
            ' Here the exception leaves the Closing handler, so the call that closed the window
            ' receives it.
            Throw New InvalidOperationException(cadenaErrores, ex)
        End Try
    End Sub

#End Region '/POSICION DE LA VENTANA

#Region "MENUS PRINCIPALES COMBOSBINDING"


    'botón cancelar. cerrar la ventana
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.AccionCerrarVentana()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Closing goes through this single method, so the saving done in Closing applies to the
    ''' button, the menu and right-click alike.
    ''' </summary>
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

    Private Sub Window_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        Me.AccionCerrarVentana()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Mover la ventana con el botón izquierdo del ratón
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Window_MouseDown(sender As Object, e As MouseButtonEventArgs)
        'mover la ventana con el botón izquierdo del ratón
        ' DragMove throws unless the left button is down, so other buttons do not drag.
        If e.ChangedButton = MouseButton.Left AndAlso e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
        ' The same handler is attached to both text boxes and the window. Marking the event
        ' handled keeps the window handler from running again for a click that began in a text
        ' box.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Abrir la web propuesta con doble clic
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Window_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        'no cambiamos nada, pero llamamos a la web que se propone
        Try
            ' Opening the page is best effort. Any failure is swallowed so a double-click never
            ' interrupts the window.
            Using myLanzar As New LanzarLinkProcessStartGalvarel("https://es.wikipedia.org/wiki/Bandera_de_Espa%C3%B1a")
                myLanzar.Execute()
            End Using
        Catch ex As Exception
            'nada. no tratable. No bloqueante
        End Try
        e.Handled = True
    End Sub

#Region "MENUS"

    'botones y acciones recogidos directamente en la ventana. menus controles
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        'sonido de ayuda
        Using myObject As New ReproducirSonidoHelp
            ' The help sound plays before the message box, which then blocks until the user closes
            ' it.
            myObject.ExecuteTrabajo()
        End Using

        'ponemos un mensaje con el texto
        Dim caption As String = "Ayuda"
        Dim messageBoxText As String = "Este control se comporta como un [MessageBox]"
        Dim button As MessageBoxButton = MessageBoxButton.OK
        Dim icon As MessageBoxImage = MessageBoxImage.Information
        Dim defaultResult As MessageBoxResult = MessageBoxResult.OK
        Dim options As MessageBoxOptions = MessageBoxOptions.None
        MessageBox.Show(messageBoxText, caption, button, icon, defaultResult, options)

        e.Handled = True
    End Sub

    'menu no tratados

    ''' <summary>
    ''' Menu no tratado
    ''' </summary>
    ''' <returns></returns>
    Private Function MontarTexto() As String
        'no mensaje
        SystemSounds.Beep.Play()
        Return String.Empty
    End Function

    ''' <summary>
    ''' Guardar documento
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FileSaveCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        SystemSounds.Beep.Play()
    End Sub

    ''' <summary>
    ''' Imprimir documento
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FilePrintCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        SystemSounds.Beep.Play()
    End Sub

    ''' <summary>
    ''' Enviar documento por email
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FileEnviarEmailCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        SystemSounds.Beep.Play()
    End Sub

    ''' <summary>
    ''' Menu cerrar ventana
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FileClose_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Also reached by the Cerrar button, which uses the same command, and by Escape through
        ' its IsCancel setting.
        Me.AccionCerrarVentana()
    End Sub

#End Region '/MENUS

#End Region '/MENUS PRINCIPALES COMBOSBINDING


End Class
