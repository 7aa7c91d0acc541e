' A WPF window that hosts a web browser control and keeps its own size, position, topmost flag,
' state and visibility in an IniFileXml store between runs. The saved values are read when the
' window fires Initialized and written when it fires Closing. Both steps use the same store name
' (this module's file name without extension) and the same group (this class's name), so each
' value written on close is found on the next open. Failures in either step are rewrapped as an
' InvalidOperationException carrying a formatted report. Menu commands close the window or show
' help, a Text property reads or loads HTML, and a button navigates to an absolute address.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.LayerAccesoDatos

Namespace LayerVistas
Class WindowMostarEnNavegador

    ''' <summary>
    ''' Key names for each stored setting. The reader and the writer share these constants, so
    ''' renaming one leaves the old saved value unread.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"
    '--
    Private Const VALOR_WIN_LEFT As Integer = 20
    ''' <summary>
    ''' Fallbacks written only when RestoreBounds holds an infinite coordinate or size.
    ''' VALOR_WIN_LEFT above plays the same role for Left.
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

    ''' <summary>
    ''' Constructor de la clase "WindowMostarEnNavegador"
    ''' </summary>
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        '-Eof
    End Sub
    ''' <summary>
    ''' Initialized is raised before the window is first shown, so the restored bounds and state
    ''' apply from its first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Call InicializacionCamposFormulario()
        Call LeerDatosVentanaDeIni()
    End Sub
    ''' <summary>
    ''' The window still has its final bounds here, so they can be saved. Any exception raised while
    ''' saving leaves this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Call GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub

    ''' <summary>
    ''' Restores the saved settings. Missing keys fall back to the defaults given in each Get call,
    ''' so on a first run the size is 450 by 450.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim Fichero As String
            ' The store name comes from the module that contains this method. For example, a
            ' module named Lib.dll gives the store name Lib.
            Fichero = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod().Module.Name)
            Dim Grupo As String
            ' The group is the declaring class name, which matches the group
            ' GuardarDatosVentanaEnIni writes to.
            Grupo = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name
            Using Ini As New IniFileXml(Fichero)
                ' Left and Top are applied together and only when the saved Left is above 0 and
                ' the window is not centred on its owner. A saved Left of 0, or no saved value,
                ' keeps the startup placement, and Top is then ignored as well.
                If (Ini.GetDouble(Grupo, Me.CADENA_WIN_LEFT, 0) > 0) AndAlso (Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterOwner) Then
                    Me.Left = Ini.GetDouble(Grupo, Me.CADENA_WIN_LEFT, 0)
                    Me.Top = Ini.GetDouble(Grupo, Me.CADENA_WIN_TOP, 0)
                End If
                Me.Width = Ini.GetDouble(Grupo, Me.CADENA_WIN_WIDTH, 450)
                Me.Height = Ini.GetDouble(Grupo, Me.CADENA_WIN_HEIGHT, 450)
                Me.Topmost = Ini.GetBoolean(Grupo, Me.CADENA_WIN_TOP_MOST, False)
                ' The stored integer is converted to the WindowState enum, so the default 0 means
                ' Normal.
                Me.WindowState = Ini.GetInt32(Grupo, Me.CADENA_WIN_WINDOW_STATE, 0)
                ' A window that was closed while minimized reopens in the Normal state.
                If Me.WindowState = Windows.WindowState.Minimized Then Me.WindowState = Windows.WindowState.Normal
                ' The stored integer becomes a Visibility value, so the default 0 means Visible.
                Me.Visibility = Ini.GetInt32(Grupo, Me.CADENA_WIN_WINDOW_VISIBILITY, 0)
            End Using
        Catch ex As Exception
            ' Builds a report with the local time, module > type > method, and the exception's
            ' type and message. It then throws a new exception that keeps the original as its
            ' inner exception, so the Initialized handler receives it.
            Dim Mensaje As String
            Using Sw As New StringWriter(CultureInfo.CurrentCulture)
                Sw.WriteLine("----")
                Sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                Sw.WriteLine("ERROR {0} > {1} > {2}", MethodInfo.GetCurrentMethod().Module.Name, MethodInfo.GetCurrentMethod().DeclaringType.Name, MethodInfo.GetCurrentMethod().Name)
                Sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                Sw.WriteLine("----")
                Sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    Sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        Sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        Sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    Sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                Sw.WriteLine("/ Eof")
                Sw.Flush()
                Mensaje = Sw.ToString()
            End Using
            Throw New InvalidOperationException(Mensaje, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the window settings to the same store and group that LeerDatosVentanaDeIni reads from.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim Fichero As String
            Fichero = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod().Module.Name)
            Dim Grupo As String
            Grupo = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name
            Using Ini As New IniFileXml(Fichero)
                'Si la ventana NO está ni minimzada ni maximizada ==> Guardamos sus coordenas
                If Me.WindowState = Windows.WindowState.Normal Then
                    Ini.WriteValue(Grupo, Me.CADENA_WIN_LEFT, Me.Left)
                    Ini.WriteValue(Grupo, Me.CADENA_WIN_TOP, Me.Top)
                    Ini.WriteValue(Grupo, Me.CADENA_WIN_WIDTH, Me.Width)
                    Ini.WriteValue(Grupo, Me.CADENA_WIN_HEIGHT, Me.Height)
                Else
                    '¿Podria Left/Top un valor indefinico? [NO => Excepcion: Value must be a finite number, parameter name 'Left'] con double.IsInfinity(Me.RestoreBounds.Left)
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        Ini.WriteValue(Grupo, Me.CADENA_WIN_LEFT, Me.VALOR_WIN_LEFT)
                    Else
                        Ini.WriteValue(Grupo, Me.CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        Ini.WriteValue(Grupo, Me.CADENA_WIN_TOP, Me.VALOR_WIN_TOP)
                    Else
                        Ini.WriteValue(Grupo, Me.CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        Ini.WriteValue(Grupo, Me.CADENA_WIN_WIDTH, Me.VALOR_WIN_WIDTH)
                    Else
                        Ini.WriteValue(Grupo, Me.CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        Ini.WriteValue(Grupo, Me.CADENA_WIN_HEIGHT, Me.VALOR_WIN_HEIGHT)
                    Else
                        Ini.WriteValue(Grupo, Me.CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If
                Ini.WriteValue(Grupo, Me.CADENA_WIN_TOP_MOST, Me.Topmost)
                ' The state is stored as its integer value so GetInt32 can read it back. For
                ' example, Maximized is stored as 2 and restored as Maximized.
                Dim Estado As Integer = CType(Me.WindowState, Integer)
                Ini.WriteValue(Grupo, Me.CADENA_WIN_WINDOW_STATE, Estado)
                ' Visibility is stored the same way, as an integer such as 0 for Visible.
                Dim Visibilidad As Integer = CType(Me.Visibility, Integer)
                Ini.WriteValue(Grupo, Me.CADENA_WIN_WINDOW_VISIBILITY, Visibilidad)
                ' Flush is called inside the Using block, before the store is disposed.
                Ini.Flush()
            End Using
        Catch ex As Exception
            ' Builds the same kind of report as the reader does, worded for a write failure.
            ' Because of this, a save error raised during Closing surfaces as an
            ' InvalidOperationException.
            Dim Mensaje As String
            Using Sw As New StringWriter(CultureInfo.CurrentCulture)
                Sw.WriteLine("----")
                Sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                Sw.WriteLine("ERROR {0} > {1} > {2}", MethodInfo.GetCurrentMethod().Module.Name, MethodInfo.GetCurrentMethod().DeclaringType.Name, MethodInfo.GetCurrentMethod().Name)
                Sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                Sw.WriteLine("----")
                Sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    Sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        Sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        Sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    Sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                Sw.WriteLine("/ Eof")
                Sw.Flush()
                Mensaje = Sw.ToString()
            End Using
            Throw New InvalidOperationException(Mensaje, ex)
        End Try
    End Sub

#Region "Comandos Implementados sobre Elementos Menu"
#Region "(1) ArchivoTerminar"

    ''' <summary>
    ''' Close raises Closing, so closing through this menu command also saves the settings. Setting
    ''' Handled stops the command from routing further.
    ''' </summary>
    Private Sub FileClose_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Call Me.Close()
        e.Handled = True
    End Sub

#End Region
#Region "(4) Ayuda. Submenu (2)"
#Region "Contenidos"
    ''' <summary>
    ''' Plays the help sound first and then shows a modal message. The Using block disposes the
    ''' sound helper once ExecuteTrabajo returns.
    ''' </summary>
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)

        'Añadiremos sonido con texto explicativo
        Using DatosBD As New ReproducirSonidoHelp()
            Call DatosBD.ExecuteTrabajo()
        End Using

        'Mensaje sencillo de ayuda para el usuario
        Dim V As New WindowMuestraMensaje With {
          .ZCabecera = "Ayuda",
          .ZMensaje = "Este control se comporta como un [NAVEGADOR] simplificado"
        }
        ' ShowDialog blocks until the message window closes, so the command is marked handled only
        ' afterwards.
        V.ShowDialog()

        e.Handled = True

    End Sub

#End Region
#End Region
#End Region

#Region "Propiedades LayerLogica"

#Region "WebBrowser"
    ''' <summary>
    ''' The getter reads the outerHTML of the document's root element through late-bound reflection
    ''' on the browser's document object. It returns an empty string when no document is loaded or
    ''' the document has no root element. The setter loads the given string as HTML, and a null or
    ''' whitespace value shows a fixed notice instead.
    ''' </summary>
    Public Property Text As String
        Get
            Dim documento As Object = Me.myWebBrowser.Document
            If documento Is Nothing Then
                Return String.Empty
            End If
            Dim raiz As Object = documento.GetType().InvokeMember("documentElement", BindingFlags.GetProperty, Nothing, documento, Nothing)
            If raiz Is Nothing Then
                Return String.Empty
            End If
            Return CStr(raiz.GetType().InvokeMember("outerHTML", BindingFlags.GetProperty, Nothing, raiz, Nothing))
        End Get
        Set(value As String)
            ' NavigateToString is given a non-empty notice, so an empty value still produces a
            ' visible page.
            If String.IsNullOrWhiteSpace(value) Then
                Me.myWebBrowser.NavigateToString("PROBLEMA - No existe ningún documento para mostrar")
            Else
                Me.myWebBrowser.NavigateToString(value)
            End If
        End Set
    End Property
#End Region

#End Region

#Region "Pruebas sobre NavegadorWeb"

#Region "Botón Navegar"
    ''' <summary>
    ''' Parsing with RelativeOrAbsolute means a relative text, such as a bare host name, is accepted
    ''' by the parser and then rejected with a message instead of being navigated to. Text that
    ''' cannot be parsed at all shows the same message. COM errors from navigation end the handler
    ''' silently, and any other exception is rethrown.
    ''' </summary>
    Private Sub GoNavigateButton_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim uriResult As Uri
            uriResult = New Uri(addressTextBox.Text, UriKind.RelativeOrAbsolute)
            If (Not uriResult.IsAbsoluteUri) Then
                MessageBox.Show("La dirección debe ser ABSOLUTA. Por ejemplo: 'http://www.microsoft.com'")
            Else
                myWebBrowser.Navigate(uriResult)
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            Return
        Catch ex As UriFormatException
            MessageBox.Show("La dirección debe ser ABSOLUTA. Por ejemplo: 'http://www.microsoft.com'")
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#End Region
End Class
End Namespace
