Imports System.IO

''' <summary>
''' About dialog; it saves and restores its own position, size, topmost, state and visibility under
''' a section named after this class.
''' </summary>
Public Class WindowAyudaAcercaDe

#Region "CONSTANTES de ventana (leyendo y guardando datos de 'INI' de la ventana"

    ''' <summary>
    ''' Setting keys shared by the read and the save; renaming one makes earlier saved values
    ''' unreachable.
    ''' </summary>
    Private Const CADENA_WIN_LEFT = "Left"
    Private Const CADENA_WIN_TOP = "Top"
    Private Const CADENA_WIN_WIDTH = "Width"
    Private Const CADENA_WIN_HEIGHT = "Height"
    Private Const CADENA_WIN_TOP_MOST = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY = "WindowsVisibility"

    ''' <summary>
    ''' Defaults when a key is missing; width and height match the 550 x 410 in the XAML.
    ''' </summary>
    Private Const VALOR_WIN_LEFT = 20
    Private Const VALOR_WIN_TOP = 20
    Private Const VALOR_WIN_WIDTH = 550
    Private Const VALOR_WIN_HEIGHT = 410

#End Region

    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    Public Sub New()
        ' Llamada necesaria para inicializar los componentes del diseñador.
        InitializeComponent()
    End Sub


#Region "EVENTOS de la Ventana"

    ''' <summary>
    ''' Gestiona la inicialización completa de la ventana
    ''' </summary>
    ''' <param name="sender">Parámetro sender del evento</param>
    ''' <param name="e">Parámetro "e" del evento</param>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized

        'Inicializar campos
        Call InicializacionCamposFormulario()

        'Leer datos de configuración de la ventana, leyendo datos del archivo de configuración
        Call LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Gestiona el cierre de la ventana, guardando los datos de la ventana
    ''' </summary>
    ''' <param name="sender">Parámetro sender del evento</param>
    ''' <param name="e">Parámetro "e" del evento</param>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        'Escribir datos de la ventana en el archivo de configuración.
        Call GuardarDatosVentanaEnIni()

    End Sub

#End Region

#Region "Métodos propios"

    ''' <summary>
    ''' Se encarga de la inicialización de todos los campos del interface
    ''' de visualización de datos
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

        'Leer los componentes del ensamblado Assembly
        textBoxName.Text = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
        ' The helper is disposable, so the Using releases it once the version text is copied.
        Using vbAplicacionInfo_GetVersionInfo As Util.Menus.GetVersionInfo = New Util.Menus.GetVersionInfo(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
            'Mostrar en pantalla la información de Versión con formato
            'http://msdn.microsoft.com/es-es/library/8kb3ddd4.aspx
            textBoxVersion.Text = vbAplicacionInfo_GetVersionInfo.GetVersionFechaCompilacion
        End Using
        'TEXTO COPYRIGHT
        Dim vCopyRight As String = String.Empty
        Using ICopyRight As New Util.Menus.StatusBarTextoCopyrightGALVAREL()
            ' ExecuteTrabajo must run before GetTextoCopyright, which reads its result.
            ICopyRight.ExecuteTrabajo()
            vCopyRight = ICopyRight.GetTextoCopyright
        End Using
        textBoxCopyRight.Text = vCopyRight
        textBoxDescripcion.Text = Util.Menus.TextoDescripcionAplicacion.GetDescripcionSencilla

        ' The image loads last; if it cannot be found, the button is left empty and no error is
        ' raised.
        Call AccionCargaImagen()

    End Sub

    ''' <summary>
    ''' Muestra los valores del fichero de configuración en el interface
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        Try

            ' The file name and section must be derived exactly as in GuardarDatosVentanaEnIni, or
            ' read and save use different entries. For example, a module "App.dll" gives file
            ' "App" and section "WindowAyudaAcercaDe".
            Dim vNombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim vNombreSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using vIniFile_Generic As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(vNombreFichero)

                ' A centred start ignores the saved position.
                If WindowStartupLocation <> Windows.WindowStartupLocation.CenterScreen Then
                    ' A stored Left of 0 or less keeps the default placement, and then Top is not
                    ' applied either.
                    If vIniFile_Generic.GetDouble(vNombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then
                        Me.Left = vIniFile_Generic.GetDouble(vNombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = vIniFile_Generic.GetDouble(vNombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If
                End If
                ' Size is applied even though ResizeMode is NoResize, so it is only what was saved
                ' last time.
                Me.Width = vIniFile_Generic.GetDouble(vNombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = vIniFile_Generic.GetDouble(vNombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                Me.Topmost = vIniFile_Generic.GetBoolean(vNombreSeccion, CADENA_WIN_TOP_MOST, False)
                ' The state is stored as the integer of the WindowState enum (Normal 0, Minimized
                ' 1, Maximized 2).
                Me.WindowState = CType(vIniFile_Generic.GetInt32(vNombreSeccion, CADENA_WIN_WINDOW_STATE, WindowState.Normal), WindowState)
                ' Visibility is stored as the integer of the Visibility enum (Visible 0, Hidden 1,
                ' Collapsed 2), as written on save.
                Me.Visibility = vIniFile_Generic.GetInt32(vNombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, System.Windows.Visibility.Visible)

            End Using

        Catch ex As Exception
            Dim vMensajeError As String
            Using vSW As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                vSW.WriteLine("----")
                ' {0,-16} pads the label to 16 characters, left aligned. "Fecha local " has 12, so
                ' 4 spaces follow it.
                vSW.WriteLine("{0,-16} [{1}]",
                              "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                vSW.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                vSW.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                vSW.WriteLine("----")
                vSW.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    vSW.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        vSW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        vSW.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    vSW.WriteLine("Message: [{0}]", ex.Message)
                End If

                vSW.WriteLine("/ Eof")
                vSW.Flush()
                vMensajeError = vSW.ToString()
            End Using
            ' The error is logged before it is rethrown, so it is recorded even if the caller does
            ' not handle it.
            Using vLogAplicacion As New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                vLogAplicacion.WriteEntryError(vMensajeError)
            End Using
            ' The wrapped exception leaves the Initialized handler with the formatted text as
            ' message and the original as inner exception.
            Throw New InvalidOperationException(vMensajeError, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Guarda los valores de la ventana en el archivo de configuración
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try

            ' Must match the file and section built in LeerDatosVentanaDeIni.
            Dim vNombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim vNombreSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using vIniFile_Generic As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(vNombreFichero)

                'Si la ventana está maximizada, no almaceno su posición, pero almaceno el dato de que está maximizada.
                If WindowState = Windows.WindowState.Normal Then
                    vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_TOP, Me.Top)
                    vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' When the window was never in the normal state, RestoreBounds is Rect.Empty.
                    ' Its Left and Top are +Infinity and its Width and Height are -Infinity, so
                    ' each value falls back to its default instead of being saved as infinity.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If
                vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' Saved as integers so the GetInt32 reads on load match.
                Dim vWindowStateValue As Int32 = CInt(Me.WindowState)
                vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_WINDOW_STATE, vWindowStateValue)
                Dim vWindowsVisibility As Int32 = CInt(Me.Visibility)
                vIniFile_Generic.WriteValue(vNombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, vWindowsVisibility)

                ' Flush runs after every value has been written.
                vIniFile_Generic.Flush()

            End Using

        Catch ex As Exception
            Dim vMensajeError As String
            Using vSW As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                vSW.WriteLine("----")
                vSW.WriteLine("{0,-16} [{1}]",
                              "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                vSW.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                vSW.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                vSW.WriteLine("----")
                vSW.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    vSW.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        vSW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        vSW.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    vSW.WriteLine("Message: [{0}]", ex.Message)
                End If

                vSW.WriteLine("/ Eof")
                vSW.Flush()
                vMensajeError = vSW.ToString()
            End Using
            Using vLogAplicacion As New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                vLogAplicacion.WriteEntryError(vMensajeError)
            End Using
            ' A failed save is logged and then raised from the Closing handler.
            Throw New InvalidOperationException(vMensajeError, ex)
        End Try

    End Sub

#End Region

#Region "COMANDOS"

    ''' <summary>
    ''' Gestiona el cierre mediante comandos de Windows
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Call AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' Define el comando de cierre mediante comandos de Windows
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Closing is always allowed, so the Close button is never disabled.
        e.CanExecute = True
    End Sub

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Implementa el mecanismo de cerrar la ventana
    ''' </summary>
    Private Sub AccionCerrarVentana()
        ' Close raises Closing, and that is where the window settings are saved.
        Me.Close()
    End Sub

#End Region

#Region "Control ratón"

    ''' <summary>
    ''' Hace posible el mecanismo de arrastrar la ventana
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' With WindowStyle None there is no title bar, so pressing the left button anywhere on
        ' the window drags it.
        If e.ChangedButton = Input.MouseButton.Left AndAlso e.LeftButton = Input.MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    ''' <summary>
    ''' Permite utilizar el click derecha para cerrar ventanas secundarias
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' A right click anywhere closes the dialog and saves its settings.
        Call AccionCerrarVentana()
    End Sub

#End Region

#Region "Implementación de métodos"

    ''' <summary>
    ''' Gestiona la carga de la imagen y su conversión
    ''' </summary>
    Private Sub AccionCargaImagen()

        ' Fixed file name, resolved to a full path in the resources folder by the helper.
        Dim vNombreFichero As String = "2021-07-20_02-reducida.jpg"
        Using vGeneradorNombreCompletoEnCarpetaRecursos2020 As New Dll_Infraestructura2024.Util.Ensamblado.GeneradorNombreCompletoEnCarpetaRecursos2024(vNombreFichero)
            vGeneradorNombreCompletoEnCarpetaRecursos2020.ExecuteTrabajo()
            ' Checking that the file exists avoids a load failure when the image is missing.
            If File.Exists(vGeneradorNombreCompletoEnCarpetaRecursos2020.ValorSalidaNombreCompletoFicheroString) Then
                Me.ImageYoElProgramadorCarnet.Source = Dll_Infraestructura2024.Util.Converter.FileInfoToBitmapImageConverter.ConvertFileInfoToBitmapImage(vGeneradorNombreCompletoEnCarpetaRecursos2020.ValorSalidaNombreCompletoFicheroString)
            End If
        End Using

    End Sub

#End Region

#Region "COMANDOS de INTERFACE"

    ''' <summary>
    ''' Gestiona la apertura de la ventana que dá información sobre la aplicación
    ''' </summary>
    ''' <param name="sender">Parámetro sender del evento</param>
    ''' <param name="e">Parámetro "e" del evento</param>
    Private Sub HiperlinkDescripcionAmpliada_Click(sender As Object, e As RoutedEventArgs)
        ' CenterOwner only works when Owner is set, so the help window centres over this dialog.
        Dim vWindowAyudaContenidos As New WindowAyudaContenidos() With {.Owner = Me, .WindowStartupLocation = WindowStartupLocation.CenterOwner}
        vWindowAyudaContenidos.ShowDialog()
        vWindowAyudaContenidos.Close()
    End Sub

    ''' <summary>
    ''' Both "Hacer una sugerencia" and "Informar de un error" are wired to this handler in the
    ''' XAML.
    ''' </summary>
    Private Sub HiperlinkHacerSugerencia_Click(sender As Object, e As RoutedEventArgs)
        Dll_Infraestructura2024.Util.Lanzar.WpfLanzarCorreoInformarDeUnBug.InformarDeUnBug()
    End Sub

    Private Sub ButtonImagenAutor_Click(sender As Object, e As RoutedEventArgs)
        ' Modal and without Owner, so this dialog stays blocked until the photo window closes.
        Call New WindowMuestraFotoJalvavel().ShowDialog()
    End Sub

#End Region


End Class
