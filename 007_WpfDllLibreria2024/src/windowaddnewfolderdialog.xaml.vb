' Implements a modal WPF dialog that collects a parent folder and a new child folder name, and
' keeps its window geometry between sessions in an IIniFile store opened through IniFileXml. When
' the window is initialized, it reads its size, position, topmost flag, state and visibility from
' that store. On Closing, it writes them back. Accept and Cancel commands set DialogResult and
' close the window, which triggers the save. After ShowDialog returns, the caller reads
' ZCarpetaPadre and ZNuevaCarpetaHija. Both ini methods derive the store name from the module file
' name and the section from the class name, so reading and writing always address the same
' entries.
Imports System
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports Dll_Infraestructura2024
Imports Dll_Infraestructura2024.Util.Ini


Public Class WindowAddNewFolderDialog

    ''' <summary>
    ''' Key names under which each window setting is stored. LeerDatosVentanaDeIni and
    ''' GuardarDatosVentanaEnIni must use identical keys, or saved values are never found again.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallbacks that are used only when saving, in place of an infinite RestoreBounds component.
    ''' When reading, absent keys default to 0 for position and 450 for size.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460

    Public Sub New()

        ' Llamada necesaria por el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

#Region "Eventos - Mainwindow"

    ''' <summary>
    ''' Initialized is raised before Loaded, so the stored geometry is applied before the window is
    ''' first laid out. Fields are prepared first, then the ini values override the XAML sizes.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.InicializacionCamposFormulario()
        Me.LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Closing runs for both Accept and Cancel, because both call Close. Any failure while saving
    ''' surfaces here as an InvalidOperationException.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.GuardarDatosVentanaEnIni()
    End Sub

#End Region

#Region "Metodos Privados - MainWindow"

    ''' <summary>
    ''' Currently empty. It runs before the ini values are applied, so anything set here can still
    ''' be overridden by stored geometry.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub

    Private Sub LeerDatosVentanaDeIni()

        Try

            '// Configuracion Fichero de datos al leer o al cerrar la ventana

            Dim l_cabecera As String = String.Empty
            Dim l_entrada As String = String.Empty
            ' The module file name without its extension becomes the argument to IniFileXml. For
            ' example, a module named "Lib.dll" yields "Lib".
            l_cabecera = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            ' The declaring class name, "WindowAddNewFolderDialog", is the first argument of every
            ' read and write. Each window class therefore gets its own group of keys.
            l_entrada = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            ' The Using block disposes the store even when a read throws.
            Using l_IniFile_01 As IIniFile = New IniFileXml(l_cabecera)

                '// La coordenada 'Left' existe y es positive
                If (l_IniFile_01.GetDouble(l_entrada, CADENA_WIN_LEFT, 0.0F) > 0.0F) _
                        AndAlso (Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen) Then
                    ' Position is restored only when the stored Left is greater than 0 and the
                    ' window is not set to centre on screen. A stored Left of 0 or a negative
                    ' Left, such as on a monitor left of the primary, keeps the default placement.
                    ' Top is read without a check of its own.
                    Me.Left = l_IniFile_01.GetDouble(l_entrada, CADENA_WIN_LEFT, 0.0F)
                    Me.Top = l_IniFile_01.GetDouble(l_entrada, CADENA_WIN_TOP, 0.0F)
                End If

                ' Missing keys fall back to 450 for both dimensions.
                Me.Width = l_IniFile_01.GetDouble(l_entrada, CADENA_WIN_WIDTH, 450.0F)
                Me.Height = l_IniFile_01.GetDouble(l_entrada, CADENA_WIN_HEIGHT, 450.0F)
                Me.Topmost = l_IniFile_01.GetBoolean(l_entrada, CADENA_WIN_TOP_MOST, False)

                '// WindowState - (0) Normal, (2) Maximizada, (1) Minimizada
                Me.WindowState = CType(l_IniFile_01.GetInt32(l_entrada, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                ' A stored Minimized state becomes Normal so the dialog never reopens minimized.
                ' Maximized (2) is kept as stored.
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal

                '// Visibility - (0) Visible, (1) Hidden, (2) Collapsed
                Dim l_visibility As Visibility = CType(CByte(l_IniFile_01.GetInt32(l_entrada, CADENA_WIN_WINDOW_VISIBILITY, 0)), Visibility)
                ' Visibility has a Byte underlying type, so a stored integer outside 0–255 makes
                ' CByte throw OverflowException, which the Catch below wraps. Only Hidden or
                ' Collapsed is applied, because Visible is already the default.
                If (l_visibility <> System.Windows.Visibility.Visible) Then Me.Visibility = l_visibility

            End Using

        Catch ex As Exception

            ' Builds a multi-line report containing the local time, module, class and method
            ' names, and the exception type and message. It then rethrows that report as an
            ' InvalidOperationException with the original exception as InnerException.
            Dim l_cadena_error As String
            Using l_writter_01 As New StringWriter(CultureInfo.CurrentCulture)

                l_writter_01.WriteLine("----")
                l_writter_01.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                l_writter_01.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                l_writter_01.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                l_writter_01.WriteLine("----")
                l_writter_01.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    l_writter_01.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        l_writter_01.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        l_writter_01.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    l_writter_01.WriteLine("Message: [{0}]", ex.Message)
                End If
                l_writter_01.WriteLine("/ Eof")
                l_writter_01.Flush()
                l_cadena_error = l_writter_01.ToString()
            End Using
            ' The rethrow reaches the Initialized handler, so a corrupt store stops the dialog
            ' from being constructed.
            Throw New InvalidOperationException(l_cadena_error, ex)

        End Try

    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        Try

            Dim l_cabecera As String = String.Empty
            Dim l_entrada As String = String.Empty
            l_cabecera = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            l_entrada = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            Using l_IniFile_01 As IIniFile = New IniFileXml(l_cabecera)

                ' In the Normal state, the live Left, Top, Width and Height are the real bounds.
                ' When the window is Maximized or Minimized, those values do not describe the
                ' normal-size window, so RestoreBounds is saved instead.
                If (Me.WindowState = System.Windows.WindowState.Normal) Then
                    l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_LEFT, Me.Left)
                    l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_TOP, Me.Top)
                    l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_WIDTH, Me.Width)
                    l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    '// Esto es un apaño ya que en algunos, este valor puede lleg4ar como Infinity (Not a Number) 02/04/2022
                    If (Double.IsPositiveInfinity(RestoreBounds.Left) OrElse
                        Double.IsNegativeInfinity(RestoreBounds.Left)) Then
                        ' RestoreBounds can be Rect.Empty, whose X and Y are positive infinity and
                        ' whose Width and Height are negative infinity. Both signs are therefore
                        ' tested, and the constant replaces the value so the next read gets a
                        ' finite number.
                        l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_LEFT, RestoreBounds.Left)
                    End If

                    '// Esto es un apaño ya que en algunos, este valor puede lleg4ar como Infinity (Not a Number) 02/04/2022
                    If (Double.IsPositiveInfinity(RestoreBounds.Top) OrElse
                        Double.IsNegativeInfinity(RestoreBounds.Top)) Then
                        l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_TOP, RestoreBounds.Top)
                    End If

                    '// Esto es un apaño ya que en algunos, este valor puede lleg4ar como Infinity (Not a Number) 02/04/2022
                    If (Double.IsPositiveInfinity(RestoreBounds.Width) OrElse
                        Double.IsNegativeInfinity(RestoreBounds.Width)) Then
                        l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_WIDTH, RestoreBounds.Width)
                    End If

                    '// Esto es un apaño ya que en algunos, este valor puede lleg4ar como Infinity (Not a Number) 02/04/2022
                    If (Double.IsPositiveInfinity(RestoreBounds.Height) OrElse
                        Double.IsNegativeInfinity(RestoreBounds.Height)) Then
                        l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_HEIGHT, RestoreBounds.Height)
                    End If

                End If
                ' TopMost and state are written in every window state, unlike the bounds branch
                ' above.
                l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_TOP_MOST, Me.Topmost)

                '// WindowState - (0) Normal, (2) Maximizada, (1) Minimizada
                Dim l_windowstate As Integer = CInt(Me.WindowState)
                ' Stored as the enum's integer value and cast back with CType on read. For
                ' example, Maximized is saved as 2 and is restored as Maximized.
                l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_WINDOW_STATE, l_windowstate)

                '// Visibility - (0) Visible, (1) Hidden, (2) Collapsed
                Dim l_WindowsVisibility As Integer = CInt(Me.Visibility)
                ' Saved even when Visible (0), so a window that closes visible overwrites an
                ' earlier Hidden or Collapsed entry.
                l_IniFile_01.WriteValue(l_entrada, CADENA_WIN_WINDOW_VISIBILITY, l_WindowsVisibility)

                ' Flush before the Using block ends, so the values written above reach the store
                ' during Closing.
                l_IniFile_01.Flush()

            End Using

        Catch ex As Exception

            Dim l_cadena_error As String
            Using l_writter_01 As New IO.StringWriter(CultureInfo.CurrentCulture)

                l_writter_01.WriteLine("----")
                l_writter_01.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                l_writter_01.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                                                                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                                                System.Reflection.MethodBase.GetCurrentMethod.Name)
                l_writter_01.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                l_writter_01.WriteLine("----")
                l_writter_01.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    l_writter_01.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        l_writter_01.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        l_writter_01.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    l_writter_01.WriteLine("Message: [{0}]", ex.Message)
                End If
                l_writter_01.WriteLine("/ Eof")
                l_writter_01.Flush()
                l_cadena_error = l_writter_01.ToString()

            End Using
            ' Wrapped exactly like the read failure. The thrown exception leaves the Closing
            ' handler.
            Throw New InvalidOperationException(l_cadena_error, ex)

        End Try
    End Sub

#End Region


#Region "CommandBinding - BotonAceptar"
    ''' <summary>
    ''' Handled = True stops the routed command from bubbling to ancestor elements after the dialog
    ''' has acted.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        '// Llamada al método que gestiona la acción que se debe ejecutar
        '// cuando se pulsa el botón del formulario.
        Me.AccionBotonAceptar()

        e.Handled = True
    End Sub

    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        ' Always True, so the Accept command, and any control bound to it, is never disabled, even
        ' when both text boxes are empty.
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

#Region "CommandBinding - BotonCancelar"

    ''' <summary>
    ''' Mirrors the Accept handler but ends with DialogResult False.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        '// Llamada al método que gestiona la acción que se debe ejecutar
        '// cuando se pulsa el botón del formulario.
        Me.AccionBotonCancelar()

        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        ' Cancel is always available, independent of the form's contents.
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

#Region "CommandBinding - Menu Ayuda"

    ''' <summary>
    ''' Routes the help command to AccionMenuAudaContendios and marks the command handled.
    ''' </summary>
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        '// Llamada al método que gestiona la acción que se debe ejecutar
        '// cuando se pulsa el botón del formulario.
        Me.AccionMenuAudaContendios()

        e.Handled = True

    End Sub


#End Region


#Region "Metodos Privados"

    Private Sub AccionBotonAceptar()

        ' Setting DialogResult is valid only on a window opened with ShowDialog; with Show it
        ' throws InvalidOperationException. True tells the caller to read the folder properties.
        Me.DialogResult = True
        Me.Close()

    End Sub

    Private Sub AccionBotonCancelar()

        ' False signals that the caller should ignore ZCarpetaPadre and ZNuevaCarpetaHija.
        Me.DialogResult = False
        Me.Close()

    End Sub

    Private Sub AccionMenuAudaContendios()

        ' Displays the fixed help text. The string returned by MostrarMensajeError is discarded
        ' here.
        Me.MostrarMensajeError()

    End Sub

#End Region

#Region "Metodos Privados Auxiliares"

    ''' <summary>
    ''' Composes a fixed informational text, shows it in a modal OK message box with an Information
    ''' icon, and returns the same text. The window stays open afterwards.
    ''' </summary>
    Private Function MostrarMensajeError() As String

        Dim l_cadena_informativa As String
        Const l_caption As String = "Ayuda - Contenidos"
        Const l_button As MessageBoxButton = MessageBoxButton.OK
        Const l_icono As MessageBoxImage = MessageBoxImage.Information
        Const l_result As MessageBoxResult = MessageBoxResult.OK
        Const l_options As MessageBoxOptions = MessageBoxOptions.None

        Using l_writte01 As New StringWriter
            l_writte01.WriteLine("DESCRIPCION  : ")
            l_writte01.WriteLine("De momento, no existe una ayuda especifica")
            l_writte01.WriteLine("para esta ventana de dialogo.")
            l_writte01.WriteLine("/Eof")
            l_writte01.Flush()
            l_cadena_informativa = l_writte01.ToString
        End Using
        MessageBox.Show(l_cadena_informativa, l_caption, l_button, l_icono, l_result, l_options)

        Return l_cadena_informativa

    End Function
#End Region


#Region "Propiedades de la Clase"

    ''' <summary>
    ''' The getter turns a missing control, or null, empty or whitespace-only text, into
    ''' String.Empty; for example, "   " returns "". Otherwise it returns the text exactly as typed.
    ''' Set it before ShowDialog to prefill the parent box. Assigning Nothing is ignored, so it
    ''' cannot clear the box.
    ''' </summary>
    Public Property ZCarpetaPadre As String
        Get
            If (Me.ControlTextBoxPadre Is Nothing) Then
                Return String.Empty
            Else
                If (String.IsNullOrWhiteSpace(Me.ControlTextBoxPadre.Text)) Then
                    Return String.Empty
                Else
                    Return Me.ControlTextBoxPadre.Text
                End If
            End If
        End Get
        Set(ByVal value As String)
            If (value IsNot Nothing) Then
                Me.ControlTextBoxPadre.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only and not trimmed. Whitespace-only text yields String.Empty, but " docs " is
    ''' returned with its spaces, so the caller must trim and validate before creating a folder.
    ''' </summary>
    Public ReadOnly Property ZNuevaCarpetaHija As String
        Get
            If (Me.ControlTextBoxHijo Is Nothing) Then
                Return String.Empty
            Else
                If (String.IsNullOrWhiteSpace(Me.ControlTextBoxHijo.Text)) Then
                    Return String.Empty
                Else
                    Return Me.ControlTextBoxHijo.Text
                End If
            End If
        End Get
    End Property
#End Region

End Class
