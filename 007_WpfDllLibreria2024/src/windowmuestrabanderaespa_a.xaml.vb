' Shows a window that remembers its placement between runs. On Initialized it reads position,
' size, topmost flag, window state and visibility from an IniFileXml store, and on Closing it
' writes them back, so every close path saves the geometry. Both directions use the module file
' name without extension as the store name and the class name as the section, so the reader and
' the writer must compute them the same way. A left-button drag moves the window, right click or
' the close command closes it, and a double click opens a web page through
' LanzarLinkProcessStartGalvarel.
Imports System.ComponentModel
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Input
Imports System.Windows

Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Lanzar
Imports System.Windows.Controls

''' <summary>
''' https://es.wikipedia.org/wiki/Bandera_de_Espa%C3%B1a
''' 
''' - Copiar a Sanbox de MSDN
''' 
''' <local:WindowMuestraBanderaEspaña
''' WindowStartupLocation="CenterScreen"
''' Background="White"
''' MouseDown="Window_MouseDown"
''' MouseDoubleClick="Window_MouseDoubleClick"
'''	MouseRightButtonDown="Window_MouseRightButtonDown" 
'''	Title="Capitales de Países" 
'''	SizeToContent="WidthAndHeight"
'''	 >
''' </local:WindowMuestraBanderaEspaña>
''' 
''' </summary>
Public Class WindowMuestraBanderaEspaña

#Region "Constantes Privadas de INI"
    ''' <summary>
    ''' Key names inside the class's section. The reader and writer share them, so renaming one
    ''' leaves values already stored under the old key unread.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"                        'posición del extremo izquierdo de la ventana.
    Private Const CADENA_WIN_TOP As String = "Top"                          'posición del borde superior de la ventana.
    Private Const CADENA_WIN_WIDTH As String = "Width"                      'ancho de la ventana.
    Private Const CADENA_WIN_HEIGHT As String = "Height"                    'alto de la ventana.
    '
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"                 'valor que indica si un elemento se coloca en la parte superior de todos los demás elementos en su contenedor.
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"         'estado de la ventana.
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    '
    Private Const VALOR_WIN_LEFT As Int32 = 20
    ''' <summary>
    ''' Fallback geometry, together with VALOR_WIN_LEFT above, written only when a RestoreBounds
    ''' coordinate is infinite. Reading uses its own defaults: 0 for position and 450 for size.
    ''' </summary>
    Private Const VALOR_WIN_TOP As Int32 = 20
    Private Const VALOR_WIN_WIDTH As Int32 = 700
    Private Const VALOR_WIN_HEIGHT As Int32 = 400
#End Region
    '
#Region "Constructor"
    Public Sub New()
        MyBase.New()

        ' Required for Windows.
        Call Me.InitializeComponent()
    End Sub
#End Region
    '
#Region "Window_Initialized y Window_Closing"
    ''' <summary>
    ''' Reading here, before Loaded, puts the stored size, state and visibility in place before the
    ''' window is first shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        Call Me.InicializacionCamposFormulario()
        Call Me.LeerDatosVentanaDeIni()
    End Sub
    '
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Runs on every close, including AccionCerrarVentana. An exception from the writer
        ' propagates out of this handler.
        Call Me.GuardarDatosVentanaEnIni()
    End Sub
#End Region
    '
#Region "Lectura_Escritura_Datos_Incluyendo_Excepciones_a_INI"

    Private Sub InicializacionCamposFormulario()

    End Sub

    ''' <summary>
    ''' Lectura de los datos de la ventana incluyendo excepciones
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        ' Any failure while opening or reading the store is rethrown as an
        ' InvalidOperationException carrying a formatted report, with the original exception kept
        ' as InnerException.
        Try
            'NombreProgramaSinEstension
            Dim NombreProgramaSinEstension As String = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod().Module.Name)
            'NombreClase "MenuPrincipal.vb"
            Dim NombreClase As String = MethodInfo.GetCurrentMethod().DeclaringType.Name

            'No puedo tener los 2 DataSet abiertos a la vez para leer y escribir.

            'Apertura con Using - End Using                  
            Using IniWork As New IniFileXml(NombreProgramaSinEstension)
                'SCALED
                If IniWork.GetDouble(NombreClase, CADENA_WIN_LEFT, 0) > 0.0 _
                        AndAlso Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterOwner Then
                    ' Position is restored only when the stored Left is above 0 and the startup
                    ' location is not CenterOwner. On a first run the default 0 keeps the window's
                    ' own startup placement. Top has no check of its own and follows Left.
                    Me.Left = IniWork.GetDouble(NombreClase, CADENA_WIN_LEFT, 0)
                    Me.Top = IniWork.GetDouble(NombreClase, CADENA_WIN_TOP, 0)
                End If
                ' Without stored values the window opens at 450 by 450.
                Me.Width = IniWork.GetDouble(NombreClase, CADENA_WIN_WIDTH, 450.0)
                Me.Height = IniWork.GetDouble(NombreClase, CADENA_WIN_HEIGHT, 450.0)
                Me.Topmost = IniWork.GetBoolean(NombreClase, CADENA_WIN_TOP_MOST, False)
                ' The stored integer is cast straight to the enum: 0 Normal, 1 Minimized, 2
                ' Maximized. A saved Minimized state is turned back into Normal on the next line,
                ' so the window never reopens minimized.
                Me.WindowState = DirectCast(IniWork.GetInt32(NombreClase, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' 0 maps to Visibility.Visible, so a missing key leaves the window visible.
                Me.Visibility = CType(IniWork.GetInt32(NombreClase, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)
            End Using

        Catch ex As Exception
            'Facilito el error
            Dim MessageStringWriter As String
            ' The report gives the local time, then module, declaring type and method, then the
            ' stage that failed, then the exception type and message, one item per line between
            ' dash lines and an end marker.
            Using SW As New StringWriter(CultureInfo.CurrentCulture)
                SW.WriteLine("----")
                SW.WriteLine("{0,-16} [{1}]", "Fecha local ", Now.ToString("F", CultureInfo.CurrentCulture))
                SW.WriteLine("ERROR {0} > {1} > {2}",
                             MethodInfo.GetCurrentMethod().Module.Name,
                             MethodInfo.GetCurrentMethod().DeclaringType.Name,
                             MethodInfo.GetCurrentMethod().Name)
                SW.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                SW.WriteLine("----")
                SW.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    SW.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        SW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        SW.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    SW.WriteLine("Message: [{0}]", ex.Message)
                End If
                SW.WriteLine("/ Eof")
                SW.Flush()
                MessageStringWriter = SW.ToString
            End Using
            '
            Throw New InvalidOperationException(MessageStringWriter, ex)
        End Try
    End Sub

    ''' <summary>
    '''  Escritura de los datos de la ventana incluyendo excepciones
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        ' Mirrors LeerDatosVentanaDeIni, with the same store name, section and error report,
        ' worded for writing.
        Try
            'NombreProgramaSinEstension
            Dim NombreProgramaSinEstension As String = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod().Module.Name)
            'NombreClase "MenuPrincipal.vb"
            Dim NombreClase As String = MethodInfo.GetCurrentMethod().DeclaringType.Name

            'No puedo tener los 2 DataSet abiertos a la vez para leer y escribir.

            'Apertura con Using - End Using                  
            Using IniWork As New IniFileXml(NombreProgramaSinEstension)
                'SCALED
                If (Me.WindowState = WindowState.Normal) Then
                    ' In Normal state the live Left, Top, Width and Height are the geometry to
                    ' restore.
                    IniWork.WriteValue(NombreClase, CADENA_WIN_LEFT, Me.Left)
                    IniWork.WriteValue(NombreClase, CADENA_WIN_TOP, Me.Top)
                    IniWork.WriteValue(NombreClase, CADENA_WIN_WIDTH, Me.Width)
                    IniWork.WriteValue(NombreClase, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    'O pongo esto para que no el menjacion
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' Outside Normal state the normal-state bounds from RestoreBounds are
                        ' saved instead. RestoreBounds can be Rect.Empty, whose position is
                        ' positive infinity and size negative infinity, so both signs are tested
                        ' for each coordinate and the constant is written in its place. For
                        ' example, a Width of negative infinity stores 700.
                        IniWork.WriteValue(NombreClase, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        IniWork.WriteValue(NombreClase, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    'O pongo esto para que no el menjacion
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        IniWork.WriteValue(NombreClase, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        IniWork.WriteValue(NombreClase, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    'Caso excepción 1, Al inicio puede viajar con un Valor infinito
                    'Anchura, O pongo esto para que no el menjacion
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        IniWork.WriteValue(NombreClase, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        IniWork.WriteValue(NombreClase, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    'Altura, O pongo esto para que no el menjacion
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then

                        IniWork.WriteValue(NombreClase, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        IniWork.WriteValue(NombreClase, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If
                '
                IniWork.WriteValue(NombreClase, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' State and visibility are stored as their integer enum values, which the reader
                ' casts back. A maximized window is saved as 2 and reopens maximized.
                Dim StadoVentana As Int32 = DirectCast(Me.WindowState, Int32)
                IniWork.WriteValue(NombreClase, CADENA_WIN_WINDOW_STATE, StadoVentana)
                Dim VisibilidadVentana As Int32 = CType(Me.Visibility, Int32)
                IniWork.WriteValue(NombreClase, CADENA_WIN_WINDOW_VISIBILITY, VisibilidadVentana)
                IniWork.Flush()
            End Using
        Catch ex As Exception
            'Facilito el error
            Dim MessageStringWriter As String
            Using SW As New StringWriter(CultureInfo.CurrentCulture)
                SW.WriteLine("----")
                SW.WriteLine("{0,-16} [{1}]", "Fecha local ", Now.ToString("F", CultureInfo.CurrentCulture))
                SW.WriteLine("ERROR {0} > {1} > {2}",
                             MethodInfo.GetCurrentMethod().Module.Name,
                             MethodInfo.GetCurrentMethod().DeclaringType.Name,
                             MethodInfo.GetCurrentMethod().Name)
                SW.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                SW.WriteLine("----")
                SW.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    SW.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        SW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        SW.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    SW.WriteLine("Message: [{0}]", ex.Message)
                End If
                SW.WriteLine("/ Eof")
                SW.Flush()
                MessageStringWriter = SW.ToString
            End Using
            '
            Throw New InvalidOperationException(MessageStringWriter, ex)
        End Try
    End Sub
#End Region
    '
#Region "Cerrar"
    Private Sub AccionCerrarVentana()

        ' Close raises Closing, so geometry is saved on this path too.
        Me.Close()
    End Sub
    Private Sub CloseCommandBinding_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        'Escape para cerrar la ventana
        Call AccionCerrarVentana()
        ' Marking the routed event handled stops it from travelling further once the window is
        ' closing.
        e.Handled = True
    End Sub
    Private Sub Window_MouseRightButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Call AccionCerrarVentana()
        e.Handled = True
    End Sub
#End Region
    '
#Region "Mover Ventana"

    Private Sub Window_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' DragMove requires the left button to be down, so other buttons skip it. The event is
        ' still marked handled whichever button was pressed.
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
        e.Handled = True
    End Sub
#End Region
    '
#Region "Madyar a Bandera de Espana"

    Private Sub Window_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' Any failure to create or run the launcher is swallowed, so a double click that cannot
        ' open the page has no visible effect. The event is marked handled either way.
        Try
            Using AbrirWebGalvarel As New LanzarLinkProcessStartGalvarel("https://es.wikipedia.org/wiki/Bandera_de_Espa%C3%B1a")
                Call AbrirWebGalvarel.Execute()
            End Using
        Catch ex As Exception

        End Try
        e.Handled = True
    End Sub


#End Region

End Class
