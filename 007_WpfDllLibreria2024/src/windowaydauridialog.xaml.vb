' Persists a WPF dialog's placement between runs in an XML settings file named after the module,
' with one section per class name. When the window raises Initialized, LeerDatosVentanaDeIni
' restores position, size, topmost flag, window state and visibility. When it raises Closing,
' GuardarDatosVentanaEnIni writes the same keys back and flushes. Both methods share the key
' constants, file name and section, so renaming the class or module moves the settings elsewhere.
' A failure in either method is rethrown as an InvalidOperationException carrying a formatted
' trace text.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.Ini


Friend Class WindowAydaUriDialog

#Region "Declaración de constantes"

    ''' <summary>
    ''' Key names read and written under the class section; changing any of them, including the
    ''' spelling "WindowsVisibility", leaves earlier stored values unread.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallback bounds written only by GuardarDatosVentanaEnIni when a restore bound is infinite;
    ''' reading passes its own default of 450 for width and height.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

#End Region

#Region "Constructor Métodos y Funciones"

    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Initialized fires after InitializeComponent but before the window is shown, so values read
    ''' here override the XAML layout on first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the one from ButtonCerrarVentana_Click; an exception thrown
    ''' while saving leaves through this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

    ''' <summary>
    ''' Each getter receives a default as its last argument: 450 for width and height, False for
    ''' Topmost, 0 (Normal) for state and 0 (Visible) for visibility.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        Try

            ' Module.Name is the module's file name, so a module "X.dll" gives the settings name
            ' "X"; the section is the declaring class name.
            Dim DllNombre As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim ClaseNombre As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using MiIniFileXML = New IniFileXml(DllNombre)

                ' Position is restored only for a stored Left above 0 and when the window is not
                ' centred on its owner; a stored Left of 0 or -8 leaves both Left and Top at their
                ' XAML values, and Top has no check of its own.
                If MiIniFileXML.GetDouble(ClaseNombre, CADENA_WIN_LEFT, 0) > 0 AndAlso Not Me.WindowStartupLocation = WindowStartupLocation.CenterOwner Then
                    Me.Left = MiIniFileXML.GetDouble(ClaseNombre, CADENA_WIN_LEFT, 0)
                    Me.Top = MiIniFileXML.GetDouble(ClaseNombre, CADENA_WIN_TOP, 0)
                End If
                Me.Width = MiIniFileXML.GetDouble(ClaseNombre, CADENA_WIN_WIDTH, 450)
                Me.Height = MiIniFileXML.GetDouble(ClaseNombre, CADENA_WIN_HEIGHT, 450)
                Me.Topmost = MiIniFileXML.GetBoolean(ClaseNombre, CADENA_WIN_TOP_MOST, False)
                ' The stored integer maps as 0 Normal, 1 Minimized, 2 Maximized; a minimized value
                ' becomes Normal so the dialog does not open minimized.
                Me.WindowState = CType(MiIniFileXML.GetInt32(ClaseNombre, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' 0 is Visibility.Visible, 1 Hidden, 2 Collapsed.
                ' Visible is left to Show or ShowDialog, since assigning it here would already show the window.
                Dim visibilidadGuardada As Visibility = CType(MiIniFileXML.GetInt32(ClaseNombre, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)
                If visibilidadGuardada <> Visibility.Visible Then
                    Me.Visibility = visibilidadGuardada
                End If

            End Using

        Catch ex As Exception

            ' Report text holds the local time, module, class and method names, the exception type
            ' and message, ending with "/ Eof".
            Dim mensaje As String

            Using traceMensaje = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                traceMensaje.WriteLine("----")
                traceMensaje.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                traceMensaje.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                traceMensaje.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                traceMensaje.WriteLine("----")
                traceMensaje.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    traceMensaje.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        traceMensaje.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        traceMensaje.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    traceMensaje.WriteLine("Message: [{0}]", ex.Message)
                End If
                traceMensaje.WriteLine("/ Eof")
                traceMensaje.Flush()
                mensaje = traceMensaje.ToString()
            End Using

            ' The caught exception stays as InnerException of the new one.
            Throw New InvalidOperationException(mensaje, ex)

        End Try

    End Sub

    ''' <summary>
    ''' In Normal state the live bounds are saved; otherwise RestoreBounds supplies the bounds the
    ''' window returns to, so a dialog closed maximized still stores its normal size.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try

            Dim DllNombre As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim ClaseNombre As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using MiIniFileXML = New IniFileXml(DllNombre)

                If Me.WindowState = WindowState.Normal Then
                    MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_LEFT, Me.Left)
                    MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_TOP, Me.Top)
                    MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_WIDTH, Me.Width)
                    MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds can be Rect.Empty, whose X and Y are positive infinity and
                    ' Width and Height negative infinity; each such value is replaced by its
                    ' constant, for example Left 20 and Width 700.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If
                ' Written in every state; the enums are stored as integers, for example 2 for
                ' Maximized and 1 for Hidden.
                MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim windowStateInterger As Integer
                windowStateInterger = Me.WindowState
                MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_WINDOW_STATE, windowStateInterger)
                Dim windowVisibilityInterger As Integer
                windowVisibilityInterger = Me.Visibility
                MiIniFileXML.WriteValue(ClaseNombre, CADENA_WIN_WINDOW_VISIBILITY, windowVisibilityInterger)

                ' Flush runs while the settings object is still open, before the Using block
                ' disposes it.
                MiIniFileXML.Flush()

            End Using

        Catch ex As Exception

            Dim mensaje As String

            Using traceMensaje = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                traceMensaje.WriteLine("----")
                traceMensaje.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                traceMensaje.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                traceMensaje.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                traceMensaje.WriteLine("----")
                traceMensaje.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    traceMensaje.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        traceMensaje.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        traceMensaje.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    traceMensaje.WriteLine("Message: [{0}]", ex.Message)
                End If
                traceMensaje.WriteLine("/ Eof")
                traceMensaje.Flush()
                mensaje = traceMensaje.ToString()
            End Using

            Throw New InvalidOperationException(mensaje, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Close raises Closing, so this button also saves the layout.
    ''' </summary>
    Private Sub ButtonCerrarVentana_Click(sender As Object, e As RoutedEventArgs)
        Close()
    End Sub

#End Region

End Class
