' Dialog for choosing the background and text colors of a sample TextBox, with a live preview. Two
' color-picker controls raise ZValueChanged, and each handler copies the picker's brush onto the
' preview box. The window saves its position, size, topmost flag, state and visibility through
' IniFileXml. It reads them when the window is Initialized and writes them when it is Closing,
' both under a section named after this class in a file named after the running module. Callers
' set the starting brushes through ZTextoBackground and ZTextoForeground, and read the result
' through the brush and hex properties after the dialog returns.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Media
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Ini

Partial Public Class WindowColorTextoDialog
    Inherits System.Windows.Window

#Region "Declaracion de constantes"

    ''' <summary>
    ''' Key names under which each window setting is stored in the section.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallback placement written on save when the restore bounds hold infinite values.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400


#End Region

#Region "Declaracion de métodos constructores"

    Public Sub New()
        ' Llamada necesaria para el diseñador
        InitializeComponent()
    End Sub


#End Region

#Region "Declaracion de métodos Eventos"

    ''' <summary>
    ''' The handler reads stored settings during initialization, so it runs before the window is
    ''' first shown and the restored size and state take effect at once.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' The handler saves on Closing, so the window's current geometry is still available to read.
    ''' </summary>
    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub


#End Region

#Region "Declaracion de métodos Auxiliares"

    Private Sub InicializacionCamposFormulario()
    End Sub

    ''' <summary>
    ''' Any failure, including one from IniFileXml, is rethrown as InvalidOperationException. Its
    ''' message is a formatted report, and the original exception is kept as the inner exception.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The file name is the module name without its extension, and the section is the
            ' declaring type's name, so each window class keeps its own section.
            Dim nombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
            Dim nombreSeccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name

            Using archivoIni As New IniFileXml(nombreFichero)
                ' A stored Left of 0 or less is treated as "no saved position", which leaves the
                ' window where WPF places it. A CenterOwner start also skips the stored
                ' coordinates so that centering wins.
                If archivoIni.GetDouble(nombreSeccion, CADENA_WIN_LEFT, 0) > 0 AndAlso Not Me.WindowStartupLocation = WindowStartupLocation.CenterOwner Then
                    Me.Left = archivoIni.GetDouble(nombreSeccion, CADENA_WIN_LEFT, 0)
                    Me.Top = archivoIni.GetDouble(nombreSeccion, CADENA_WIN_TOP, 0)
                End If
                ' Width and Height fall back to 450 when not yet stored.
                Me.Width = archivoIni.GetDouble(nombreSeccion, CADENA_WIN_WIDTH, 450)
                Me.Height = archivoIni.GetDouble(nombreSeccion, CADENA_WIN_HEIGHT, 450)
                Me.Topmost = archivoIni.GetBoolean(nombreSeccion, CADENA_WIN_TOP_MOST, False)
                ' WindowState is stored as its integer value (Normal 0, Minimized 1, Maximized 2).
                ' A saved Minimized state is opened as Normal so the dialog is not restored out of
                ' sight.
                Me.WindowState = CType(archivoIni.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' Visible is not applied here, so the caller decides how the window is shown.
                Dim visibilidadGuardada As Visibility = CType(archivoIni.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)
                If visibilidadGuardada <> System.Windows.Visibility.Visible Then Me.Visibility = visibilidadGuardada
            End Using
        Catch ex As Exception
            ' Builds a multi-line report: a separator, the local time, "module > type > method",
            ' the operation that failed, and the exception's type and message. It ends with "/
            ' Eof".
            Dim stackTrace As String
            Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                strWriter.WriteLine("----")
                strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                strWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                strWriter.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                strWriter.WriteLine("----")
                strWriter.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    strWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        strWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    strWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                strWriter.WriteLine("/ Eof")
                strWriter.Flush()
                stackTrace = strWriter.ToString
            End Using
            Throw New InvalidOperationException(stackTrace, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Failures are wrapped in InvalidOperationException the same way as on read. Because this runs
    ''' from Closing, that exception propagates out of the close.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim nombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
            Dim nombreSeccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using archivoIni As New IniFileXml(nombreFichero)
                ' In the Normal state the live Left, Top, Width and Height are the real geometry.
                ' When the window is maximized or minimized, RestoreBounds gives the size it
                ' returns to, so that size is saved instead.
                If Me.WindowState = WindowState.Normal Then
                    archivoIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    archivoIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.Top)
                    archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    archivoIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' Controlar la Excepcion: Value was either too large or too small for a Double.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse
                    Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse
                    Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse
                    Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse
                    Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If
                archivoIni.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' Enums are saved as integers, matching the GetInt32 reads and casts on load.
                Dim valorWindowState As Integer = Me.WindowState
                archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, valorWindowState)
                Dim windowVisibility As Integer = Me.Visibility
                archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, windowVisibility)
                ' The file is flushed before leaving Using so all values are written out.
                archivoIni.Flush()
            End Using
        Catch ex As Exception
            Dim stackTrace As String
            Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                strWriter.WriteLine("----")
                strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                strWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                strWriter.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                strWriter.WriteLine("----")
                strWriter.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    strWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        strWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    strWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                strWriter.WriteLine("/ Eof")
                strWriter.Flush()
                stackTrace = strWriter.ToString
            End Using
            Throw New InvalidOperationException(stackTrace, ex)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Setting DialogResult is only allowed when the window was opened with ShowDialog. It makes
    ''' ShowDialog return True to the caller.
    ''' </summary>
    Private Sub ButtonAceptar_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.DialogResult = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The caller receives False, while the color properties stay readable after the dialog ends.
    ''' </summary>
    Private Sub ButtonCancelar_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.DialogResult = False
        Me.Hide()
    End Sub

    Private Sub MenuAyudaAyuda_Click(sender As Object, e As RoutedEventArgs)
        Dim caption As String = "Ayuda"
        Dim elMensaje As String
        Using writer = New StringWriter
            writer.WriteLine("Esta pantalla de dialogo permite cambiar")
            writer.WriteLine("los colores de fondo y del texto de un control TextBox.")
            writer.WriteLine("/Eof")
            writer.Flush()
            elMensaje = writer.ToString()
        End Using
        MessageBox.Show(elMensaje, caption, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
    End Sub

    ''' <summary>
    ''' Resets the preview to a white background and black text. Each brush is also pushed to its
    ''' picker as the brush's text form, for example "#FFFFFFFF" for white and "#FF000000" for
    ''' black, so picker and preview match.
    ''' </summary>
    Private Sub ButtonValoresPorDefecto_Click(sender As Object, e As RoutedEventArgs)
        Dim valorFondo As New SolidColorBrush
        valorFondo.Color = Color.FromArgb(255, 255, 255, 255)
        TextBoxMuestraResultado.Background = valorFondo
        ControlEligeColorFondo.ZValorHexadecimalRGB = valorFondo.ToString

        Dim valorTexto As New SolidColorBrush
        valorTexto.Color = Color.FromArgb(255, 0, 0, 0)
        TextBoxMuestraResultado.Foreground = valorTexto
        ControlEligeColorTexto.ZValorHexadecimalRGB = valorTexto.ToString
    End Sub

    ''' <summary>
    ''' Keeps the preview background in step with the background picker whenever its value changes.
    ''' </summary>
    Private Sub ControlEligeColorFondo_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlEligeColorFondo.ZValueChanged
        TextBoxMuestraResultado.Background = ControlEligeColorFondo.ZColorBrocha
    End Sub

    ''' <summary>
    ''' Keeps the preview text color in step with the text picker.
    ''' </summary>
    Private Sub ControlEligeColorTexto_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlEligeColorTexto.ZValueChanged
        TextBoxMuestraResultado.Foreground = ControlEligeColorTexto.ZColorBrocha
    End Sub

#Region "Metodos Interfaz"


    ''' <summary>
    ''' The getter returns the preview box's current brush. The setter updates both the preview and
    ''' the picker, passing the brush's ToString text. A null value throws when ToString is called
    ''' on it.
    ''' </summary>
    Public Property ZTextoBackground As Brush
        Get
            Return TextBoxMuestraResultado.Background
        End Get
        Set(value As Brush)
            TextBoxMuestraResultado.Background = value
            ControlEligeColorFondo.ZValorHexadecimalRGB = value.ToString
        End Set
    End Property
    ''' <summary>
    ''' Same pairing as the background property, applied to the text color and its picker.
    ''' </summary>
    Public Property ZTextoForeground As Brush
        Get
            Return TextBoxMuestraResultado.Foreground
        End Get
        Set(value As Brush)
            TextBoxMuestraResultado.Foreground = value
            ControlEligeColorTexto.ZValorHexadecimalRGB = value.ToString()
        End Set
    End Property

    ''' <summary>
    ''' These hex properties read straight from the pickers, so they reflect the latest picker value
    ''' rather than the preview box.
    ''' </summary>
    Public ReadOnly Property ZColorBackgroundValorHexadecimalARGB As String
        Get
            Return ControlEligeColorFondo.ZValorHexadecimalARGB
        End Get
    End Property
    Public ReadOnly Property ZColorForegroundValorHexadecimalARGB As String
        Get
            Return ControlEligeColorTexto.ZValorHexadecimalARGB
        End Get
    End Property

    Public ReadOnly Property ZColorBackgroundValorHexadecimalRGB As String
        Get
            Return ControlEligeColorFondo.ZValorHexadecimalRGB
        End Get
    End Property

    Public ReadOnly Property ZColorForegroundValorHexadecimalRGB As String
        Get
            Return ControlEligeColorTexto.ZValorHexadecimalRGB
        End Get
    End Property

#End Region

End Class
