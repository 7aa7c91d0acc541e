' A modal color-picker window around UC_EligeColor that remembers its own position, size, topmost
' flag, window state and visibility between uses. Settings are read from an IniFileXml when the
' window is initialized and written back when it closes. The file object is built from the module
' file name without its extension, and every value is stored under this type's name. Any failure
' while reading or writing is rethrown as an InvalidOperationException with a formatted report. OK
' and Cancel set DialogResult, and the caller reads the chosen color through the forwarding
' properties.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Dll_Infraestructura2024.Util.Ini

Public Class WindowUnColorDialog
#Region "Constantes lectura escritura datos .INI"
    ''' <summary>
    ''' Constante CADENA_WIN_LEFT
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"

    ''' <summary>
    ''' Constante CADENA_WIN_TOP
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"

    ''' <summary>
    ''' Constante CADENA_WIN_WIDTH
    ''' </summary>
    Private Const CADENA_WIN_WIDTH As String = "Width"

    ''' <summary>
    ''' Constante CADENA_WIN_HEIGHT
    ''' </summary>
    Private Const CADENA_WIN_HEIGHT As String = "Height"

    ''' <summary>
    ''' Constante CADENA_WIN_TOP_MOST
    ''' </summary>
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"

    ''' <summary>
    ''' Constante CADENA_WIN_WINDOW_STATE
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"

    ''' <summary>
    ''' Constante CADENA_WIN_WINDOW_VISIBILITY
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Constante VALOR_WIN_LEFT
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20

    ''' <summary>
    ''' Constante VALOR_WIN_TOP
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20

    ''' <summary>
    ''' Constante VALOR_WIN_WIDTH
    ''' </summary>
    Private Const VALOR_WIN_WIDTH As Integer = 700

    ''' <summary>
    ''' Constante VALOR_WIN_HEIGHT
    ''' </summary>
    Private Const VALOR_WIN_HEIGHT As Integer = 400
#End Region

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#Region "Eventos del Sistema"
    ''' <summary>
    ''' Initialized is raised before the window is first displayed, so the restored bounds and state
    ''' take effect on the first showing.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        '   Recuperar los datos de la ventana.
        LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Both buttons end in Close, so the settings are saved after OK and after Cancel alike.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        '   Grabar los datos de la ventana.
        GuardarDatosVentanaEnIni()
    End Sub
#End Region

    Private Sub InicializacionCamposFormulario()

    End Sub
#Region "Control de Ventanas"
    ''' <summary>
    ''' Control de ventanas
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The same two names are built again in GuardarDatosVentanaEnIni, so reads and writes
            ' reach the same file object and key.
            Dim NombreSeccionIni As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreDatosIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using myIniFile As IniFileXml = New IniFileXml(NombreSeccionIni)
                '   Control de la ventana, posición y tamaño
                If myIniFile.GetDouble(NombreDatosIni, CADENA_WIN_LEFT, 0) > 0 Then
                    If WindowStartupLocation <> WindowStartupLocation.CenterScreen Then
                        Me.Left = myIniFile.GetDouble(NombreDatosIni, CADENA_WIN_LEFT, 0)
                        Me.Top = myIniFile.GetDouble(NombreDatosIni, CADENA_WIN_TOP, 0)
                    End If
                End If
                ' The 450 defaults here differ from the VALOR_WIN_* constants, which are used only
                ' when saving restore bounds that are not finite.
                Width = myIniFile.GetDouble(NombreDatosIni, CADENA_WIN_WIDTH, 450.0)
                Height = myIniFile.GetDouble(NombreDatosIni, CADENA_WIN_HEIGHT, 450.0)
                Topmost = myIniFile.GetBoolean(NombreDatosIni, CADENA_WIN_TOP_MOST, False)
                '   Recuperamos el estado de la ventana Normal / Maximizada / Minimizada
                WindowState = myIniFile.GetInt32(NombreDatosIni, CADENA_WIN_WINDOW_STATE, 0)
                If WindowState = WindowState.Minimized Then WindowState = WindowState.Normal
                ' A missing entry gives 0, which is Visibility.Visible.
                Visibility = myIniFile.GetInt32(NombreDatosIni, CADENA_WIN_WINDOW_VISIBILITY, 0)
            End Using
        Catch ex As Exception
            ' The report records local time, module, type, method, exception type and message, and
            ' the original exception is kept as the inner exception.
            Dim messageErrorException As String
            Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                messageErrorException = sw.ToString()
            End Using
            ' The exception leaves the Initialized handler, so a broken settings file stops the
            ' window from opening instead of being ignored.
            Throw New InvalidOperationException(messageErrorException, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Control de ventanas
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim NombreSeccionIni As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreDatosIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using myIniFile As IniFileXml = New IniFileXml(NombreSeccionIni)
                '   Control de la ventana, posición y tamaño
                '   Control posición de la ventana
                If WindowState = WindowState.Normal Then
                    myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_LEFT, Left)
                    myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_TOP, Top)
                    myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_WIDTH, Width)
                    myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_HEIGHT, Height)
                Else
                    ' RestoreBounds may be Rect.Empty, whose Left and Top are positive infinity
                    ' and whose Width and Height are negative infinity. In that case 20, 20, 700
                    ' and 400 are written in place of values that could not be read back as sizes.
                    If Double.IsPositiveInfinity(RestoreBounds.Left) OrElse Double.IsNegativeInfinity(RestoreBounds.Left) Then
                        myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_LEFT, RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(RestoreBounds.Top) OrElse Double.IsNegativeInfinity(RestoreBounds.Top) Then
                        myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_TOP, RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(RestoreBounds.Width) OrElse Double.IsNegativeInfinity(RestoreBounds.Width) Then
                        myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_WIDTH, RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(RestoreBounds.Height) OrElse Double.IsNegativeInfinity(RestoreBounds.Height) Then
                        myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_HEIGHT, RestoreBounds.Height)
                    End If
                End If
                '   Control del mantenimiento de la ventana encima de todas las ventanas
                myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_TOP_MOST, Topmost)
                '   Guardamos el estado de la ventana Normal / Maximizada / Minimizada
                Dim numValorWindowsState As Integer = WindowState
                myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_WINDOW_STATE, numValorWindowsState)
                Dim numValorWindowVisibility As Integer = Visibility

                myIniFile.WriteValue(NombreDatosIni, CADENA_WIN_WINDOW_VISIBILITY, numValorWindowVisibility)
                '   Grabamos en el disco fichero .INI
                myIniFile.Flush()
            End Using
        Catch ex As Exception
            ' This builds the same report as the read path, but names the writing step, and
            ' rethrows it out of the Closing handler.
            Dim messageErrorException As String
            Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                messageErrorException = sw.ToString()
            End Using
            Throw New InvalidOperationException(messageErrorException, ex)
        End Try
    End Sub
#End Region

#Region "Cuerpo de la clase WindowUnColorDialog"
    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)
        ' Setting DialogResult on a window opened with ShowDialog makes ShowDialog return this
        ' value. A window not shown modally throws InvalidOperationException here instead.
        DialogResult = True
        Me.Close()
    End Sub

    Private Sub ButtonCancelar_Click(sender As Object, e As RoutedEventArgs)
        ' False lets the caller tell a cancel apart, even though the color properties still return
        ' whatever UC_EligeColor currently holds.
        DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' These properties store nothing themselves and only forward to UC_EligeColor. A caller sets
    ''' one before ShowDialog to preselect a color and reads one afterwards when the result is True.
    ''' </summary>
    Public Property ZValorHexadecimalARGB As String
        Get
            Return UC_EligeColor.ZValorHexadecimalARGB
        End Get
        Set(value As String)
            UC_EligeColor.ZValorHexadecimalARGB = value
        End Set
    End Property

    Public Property ZValorHexadecimalRGB As String
        Get
            Return UC_EligeColor.ZValorHexadecimalRGB
        End Get
        Set(value As String)
            UC_EligeColor.ZValorHexadecimalRGB = value
        End Set
    End Property

    Public Property ZColorBrocha As Brush
        Get
            Return UC_EligeColor.ZColorBrocha
        End Get
        Set(value As Brush)
            UC_EligeColor.ZColorBrocha = value
        End Set
    End Property

#End Region
End Class
