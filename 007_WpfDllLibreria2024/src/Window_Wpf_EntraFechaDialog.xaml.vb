' A WPF dialog lets the user pick a date on a calendar and a time on a time picker, and shows the
' combination as formatted text in a text box that ZDateTime and Text expose to the caller. When
' the window is initialized, its position, size, topmost flag, state and visibility are read from
' an XML-backed INI file. When it closes, they are written back. Calendar selection changes and
' time-picker text changes both lead to EscribeTextoHora, which rebuilds the text from
' ZCadenaFormato under a reentrancy flag. The accept and cancel commands set DialogResult and
' close the window, which raises Closing and so saves the geometry.
Imports System.Reflection
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Ini

'''<summary>
''' Descripción: Ventana Base usada para mostrar Dialogs de referencia para mis aplicaciones.
''' Utiliza Ini.IniFileXml para manejar formato Xml en los archivos de -Ini-
'''</summary>
Friend Class Window_Wpf_EntraFechaDialog

    'Cadenas y valores para informacion almacenada y leida de fichero INI con formato Xml.
    Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' These are keys inside the class's INI section, shared by the reader and the writer, so
    ''' renaming one makes the reader miss values the writer stored earlier.
    ''' </summary>
    Const CADENA_WIN_TOP As String = "Top"
    Const CADENA_WIN_WIDTH As String = "Width"
    Const CADENA_WIN_HEIGHT As String = "Height"
    Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' These fallback values are written only when a RestoreBounds coordinate is infinite. On
    ''' reading, the defaults differ: 0 for Left and Top, 450 for Width and Height.
    ''' </summary>
    Const VALOR_WIN_LEFT As Integer = 20
    Const VALOR_WIN_TOP As Integer = 20
    Const VALOR_WIN_WIDTH As Integer = 700
    Const VALOR_WIN_HEIGHT As Integer = 400

    ''' <summary>
    ''' The six positional arguments are year, month, day, hour, minute and second. For example, 5
    ''' March 2024 at 09:07:02 becomes "2024-03-05 T 09:07:02", which is exactly the pattern the
    ''' ZDateTime getter tries first.
    ''' </summary>
    Dim _ZCadenaFormato As String = "{0,4:0000}-{1,2:00}-{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}"
    ''' <summary>
    ''' This flag is True while EscribeTextoHora is writing the text box, so a change event raised
    ''' during that write returns at once instead of recursing.
    ''' </summary>
    Dim LocalSemafaroEstoyEscribiendoTextoHora As Boolean

    ''' <summary>
    ''' Both the calendar and the time picker start at the current moment until a caller assigns
    ''' ZDateTime.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ControlCalendario.DisplayDate = DateTime.Now
        ControlCalendario.SelectedDate = DateTime.Now

        ControlTimePicker2020.ZDateTime = DateTime.Now

    End Sub

    ''' <summary>
    ''' Geometry is restored on Initialized, before the window is shown, so the stored Left and Top
    ''' take effect before any startup positioning.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Call InicializacionCamposFormulario()
        Call LeerDatosVentanaDeIni()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Call GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub

    ''' <summary>
    ''' Reads geometry from a file named after the module file name without its extension, in a
    ''' section named after the class, so every instance of this dialog shares one stored geometry.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim locIniFile As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            Dim locTitleName As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            Using locIniFileXml As New IniFileXml(locIniFile)
                ' A stored Left of 0 or less, which includes the missing-entry default, skips both
                ' Left and Top. A dialog centered on its owner also ignores the stored position.
                If locIniFileXml.GetDouble(locTitleName, CADENA_WIN_LEFT, 0) > 0 Then
                    If Me.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner Then
                    Else
                        Me.Left = locIniFileXml.GetDouble(locTitleName, CADENA_WIN_LEFT, 0)
                        Me.Top = locIniFileXml.GetDouble(locTitleName, CADENA_WIN_TOP, 0)
                    End If
                End If

                ' When no entry exists, the size falls back to 450 by 450.
                Me.Width = locIniFileXml.GetDouble(locTitleName, CADENA_WIN_WIDTH, 450)
                Me.Height = locIniFileXml.GetDouble(locTitleName, CADENA_WIN_HEIGHT, 450)

                Me.Topmost = locIniFileXml.GetBoolean(locTitleName, CADENA_WIN_TOP_MOST, False)
                ' The stored integer converts implicitly to the WindowState enum, where 0 is
                ' Normal. A saved Minimized state is turned back to Normal so the dialog never
                ' reopens minimized.
                Me.WindowState = locIniFileXml.GetInt32(locTitleName, CADENA_WIN_WINDOW_STATE, 0)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' A default of 0 maps to Visibility.Visible.
                Me.Visibility = locIniFileXml.GetInt32(locTitleName, CADENA_WIN_WINDOW_VISIBILITY, 0)
            End Using

        Catch ex As Exception
            ' Any read failure is rethrown as an InvalidOperationException. Its message is a
            ' multi-line report with the local time, module > class > method and the original
            ' message, and the original exception is kept as the inner exception.
            Dim locStrBldError As String
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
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
                locStrBldError = sw.ToString
            End Using

            Throw New InvalidOperationException(locStrBldError, ex) ' Uso de InvalidOperationException declarado a pelo, con mensaje auxiliar.

        End Try

    End Sub

    ''' <summary>
    ''' Saves the same keys under the same file and section names that LeerDatosVentanaDeIni uses,
    ''' so the next open finds them.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim locIniFile As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            Dim locTitleName As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            Using locIniFileXml As New IniFileXml(locIniFile)

                ' In the Normal state the live bounds are saved. Otherwise RestoreBounds, the
                ' rectangle the window would return to, is saved instead, so a maximized window
                ' reopens with its earlier normal size.
                If Me.WindowState = WindowState.Normal Then
                    'Valores en Normal, la ventana NO esta Maximizada
                    locIniFileXml.WriteValue(locTitleName, CADENA_WIN_LEFT, Me.Left)
                    locIniFileXml.WriteValue(locTitleName, CADENA_WIN_TOP, Me.Top)

                    locIniFileXml.WriteValue(locTitleName, CADENA_WIN_WIDTH, Me.Width)
                    locIniFileXml.WriteValue(locTitleName, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    'Valores en NO Normal, (Maximizado | minimizado), aunque en mis ventanas solo uso Maximizada.
                    'NOTA: {.RestoreBounds}, nos da el rectangulo de salida, para restaurar la ventana anterior al proceso de maximizar.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' RestoreBounds is Rect.Empty when no restore rectangle exists. Its X and
                        ' Y are positive infinity and its Width and Height are negative infinity,
                        ' which these checks catch and replace with 20, 20, 700 and 400.
                        locIniFileXml.WriteValue(locTitleName, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        locIniFileXml.WriteValue(locTitleName, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        locIniFileXml.WriteValue(locTitleName, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        locIniFileXml.WriteValue(locTitleName, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        locIniFileXml.WriteValue(locTitleName, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        locIniFileXml.WriteValue(locTitleName, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        locIniFileXml.WriteValue(locTitleName, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        locIniFileXml.WriteValue(locTitleName, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If

                locIniFileXml.WriteValue(locTitleName, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' The state is stored as an integer so that GetInt32 can read it back. For
                ' example, Maximized is stored as 2 and the window reopens maximized.
                Dim locWindowStateAsInteger As Integer = Me.WindowState
                locIniFileXml.WriteValue(locTitleName, CADENA_WIN_WINDOW_STATE, locWindowStateAsInteger)
                ' Visibility is stored as its integer value, where Visible is 0, matching the
                ' reader's default.
                Dim locVisibilidadAsInteger As Integer = Me.Visibility
                locIniFileXml.WriteValue(locTitleName, CADENA_WIN_WINDOW_VISIBILITY, locVisibilidadAsInteger)

                ' Flush is called after the last write and before the Using block disposes the
                ' IniFileXml object.
                locIniFileXml.Flush()
            End Using

        Catch ex As Exception
            ' Builds the same report as the reader, with write wording, and throws it from inside
            ' the Closing handler.
            Dim locStrBldError As String
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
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
                locStrBldError = sw.ToString
            End Using

            Throw New InvalidOperationException(locStrBldError, ex) ' Uso de InvalidOperationException declarado a pelo, con mensaje auxiliar.

        End Try

    End Sub

    ''' <summary>
    ''' DialogResult True reports acceptance to the ShowDialog caller, which then reads ZDateTime or
    ''' Text. Closing the window raises Closing, which saves the geometry.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.DialogResult = True
        Me.Close()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Accept is always available, even when the text holds no parsable date.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' DialogResult False reports cancellation, and the geometry is still saved on close.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Returns the raw text, or an empty string before the text box exists.
    ''' </summary>
    Public ReadOnly Property Text As String
        Get
            If LocalTextBox Is Nothing Then
                Return String.Empty
            End If
            Return LocalTextBox.Text
        End Get
    End Property

    Public Property ZDateTime As DateTime

        Get
            Dim locFechaLeida As DateTime
            ' First tries the exact invariant pattern that the default ZCadenaFormato produces. If
            ' that fails, it falls back to a culture-dependent general parse, which handles text
            ' typed by hand or a changed format.
            If DateTime.TryParseExact(LocalTextBox.Text, "yyyy-MM-dd 'T' HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, locFechaLeida) OrElse
               DateTime.TryParse(LocalTextBox.Text, locFechaLeida) Then
                Return locFechaLeida
            End If
            ' An empty or unreadable text is returned as DateTime.MinValue, the same no-value the setter accepts.
            Return DateTime.MinValue
        End Get

        Set(value As DateTime)
            ' The setter updates both controls and then writes the text directly. For
            ' DateTime.MinValue the text becomes empty while the calendar selects that date.
            ControlCalendario.SelectedDate = value
            ControlTimePicker2020.ZDateTime = value
            LocalTextBox.Text = ZEscribeFechaToString(value)
        End Set
    End Property

    ''' <summary>
    ''' The same format string is used by ZEscribeFechaToString and EscribeTextoHora, so changing it
    ''' changes both the setter's text and the live text.
    ''' </summary>
    Protected Friend Property ZCadenaFormato As String
        Get
            Return _ZCadenaFormato
        End Get
        Set(value As String)
            _ZCadenaFormato = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime.MinValue means no date and yields an empty string, which is the same value the
    ''' ZDateTime getter returns for empty text.
    ''' </summary>
    Public Function ZEscribeFechaToString(ByVal paramDateTime As DateTime) As String
        If paramDateTime = DateTime.MinValue Then
            Return String.Empty
        End If

        Return String.Format(ZCadenaFormato,
                                paramDateTime.Year,
                                paramDateTime.Month,
                                paramDateTime.Day,
                                paramDateTime.Hour,
                                paramDateTime.Minute,
                                paramDateTime.Second
                                )
    End Function

    Private Sub ControlCalendario_SelectedDatesChanged(sender As Object, e As SelectionChangedEventArgs)
        Call EscribeTextoHora()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A time change rebuilds the text just as a date change does, so the text always reflects both
    ''' controls.
    ''' </summary>
    Private Sub ControlTimePicker2020_ZTextChanged(sender As Object, e As EventArgs) Handles ControlTimePicker2020.ZTextChanged
        Call EscribeTextoHora()
    End Sub

    Private Sub EscribeTextoHora()

        ' Prevents re-entry while the text box is being updated.
        If LocalSemafaroEstoyEscribiendoTextoHora = True Then
            Exit Sub
        End If

        ' When the calendar has no selected date, the text keeps its previous value.
        If Not ControlCalendario.SelectedDate.HasValue Then
            Exit Sub
        End If

        LocalSemafaroEstoyEscribiendoTextoHora = True

        'Fecha
        Dim locFecha = ControlCalendario.SelectedDate.Value

        'Hora
        Dim locHora = ControlTimePicker2020.ZDateTime

        ' The date comes from the calendar and the time from the picker. For example, a calendar
        ' date of 2024-03-05 and a picker time of 14:30:00 give "2024-03-05 T 14:30:00".
        Dim locDateTimeToString = String.Format(ZCadenaFormato,
                                    locFecha.Year,
                                    locFecha.Month,
                                    locFecha.Day,
                                    locHora.Hour,
                                    locHora.Minute,
                                    locHora.Second
                                    )

        LocalTextBox.Text = locDateTimeToString
        LocalSemafaroEstoyEscribiendoTextoHora = False

    End Sub

    ''' <summary>
    ''' Resets both controls to the current moment. The text box is rebuilt only through the
    ''' controls' change events.
    ''' </summary>
    Private Sub ButtonFechaAhora_Click(sender As Object, e As RoutedEventArgs)
        ControlCalendario.DisplayDate = DateTime.Now
        ControlCalendario.SelectedDate = DateTime.Now
        ControlTimePicker2020.ZDateTime = DateTime.Now
    End Sub

End Class
