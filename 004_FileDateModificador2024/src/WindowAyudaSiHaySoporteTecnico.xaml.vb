' Keeps the size, position, topmost flag, state and visibility of this second help window across
' runs, with the same key scheme as its sibling window. The values live in the module's settings
' file, in a section named after this class. Initialized restores them and Closing stores them,
' and the close command and a right click both end in Close, so geometry is saved on each of those
' exits. A failure while reading or writing is formatted into a trace, logged, and rethrown as an
' InvalidOperationException that carries the original as its inner exception. Holding the left
' button drags the window.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows

Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Log

Partial Public Class WindowAyudaSiHaySoporteTecnico

    '--------------------------------------------------------- Constantes ----
    Const CADENA_WIN_LEFT = "Left"
    ''' <summary>
    ''' Key names inside the section; since they match the sibling window's, the two windows are
    ''' kept apart only by section name, not by keys.
    ''' </summary>
    Const CADENA_WIN_TOP = "Top"
    Const CADENA_WIN_WIDTH = "Width"
    Const CADENA_WIN_HEIGHT = "Height"
    Const CADENA_WIN_TOP_MOST = "TopMost"
    Const CADENA_WIN_WINDOW_STATE = "WindowState"
    Const CADENA_WIN_WINDOW_VISIBILITY = "WindowsVisibility"

    ''' <summary>
    ''' Defaults used when reading and when RestoreBounds is infinite; this window is 350 wide by
    ''' default, 50 more than the other help window.
    ''' </summary>
    Const VALOR_WIN_LEFT As Integer = 20
    Const VALOR_WIN_TOP As Integer = 20
    Const VALOR_WIN_WIDTH As Integer = 350
    Const VALOR_WIN_HEIGHT As Integer = 150

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The saved state is applied during Initialized, after InitializeComponent has set the XAML
    ''' values, so the saved values override them.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized

        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Every Close, whichever handler starts it, raises this event, so saving lives only here.
    ''' </summary>
    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

        GuardarDatosVentanaEnIni()

    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub

    Private Sub LeerDatosVentanaDeIni()

        Try
            ' Dropping the extension means the settings file is shared by every window in the
            ' module, e.g. App.exe yields App.
            Dim nombreDelProyecto As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' The section is this class's name, WindowAyudaSiHaySoporteTecnico.
            Dim nombreDeLaVentana As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            'Util del Ini
            Using iniFichero As IIniFile = New IniFileXml(nombreDelProyecto)
                ' The saved position is used only if the stored Left is above zero and the window
                ' is not set to CenterScreen; a Left of 0 or a negative one from a left-hand
                ' monitor keeps the XAML placement for both Left and Top.
                If iniFichero.GetDouble(nombreDeLaVentana, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then
                    'Si existe la clave=Left, en la sección=NombreVentana del archivo de ini existente.
                    '  (que tenga un valor lógico, ha existido una ejecución previa y
                    '   el sistema guardo sus valores predeterminados.)
                    If Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen Then
                        'Posicionamiento de las ventanas excepto si es la principal
                        Me.Left = iniFichero.GetDouble(nombreDeLaVentana, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        ' Top follows Left's condition and is never restored separately.
                        Me.Top = iniFichero.GetDouble(nombreDeLaVentana, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If
                End If
                'Recuperación resto de propiedades
                Me.Width = iniFichero.GetDouble(nombreDeLaVentana, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                ' Size is restored even when the position was not.
                Me.Height = iniFichero.GetDouble(nombreDeLaVentana, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = iniFichero.GetBoolean(nombreDeLaVentana, CADENA_WIN_TOP_MOST, False)
                ' The number read back becomes the WindowState member with that value; 2 brings
                ' the window up maximized.
                Me.WindowState = iniFichero.GetInt32(nombreDeLaVentana, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                ' Visibility round-trips as its integer, e.g. 1 restores Hidden.
                Me.Visibility = CType(iniFichero.GetInt32(nombreDeLaVentana, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible), Windows.Visibility)

            End Using

        Catch ex As Exception
            'Lanzamos la traza del fallo ...
            Dim trazaTexto As String
            Using trazaWriter As New StringWriter(CultureInfo.CurrentCulture)
                trazaWriter.WriteLine("----")
                ' The date label is padded to 16 characters before the bracketed long date of the
                ' current culture.
                trazaWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ' Inside the catch, GetCurrentMethod still names LeerDatosVentanaDeIni.
                trazaWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                System.Reflection.MethodBase.GetCurrentMethod().Name)
                trazaWriter.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                trazaWriter.WriteLine("----")
                trazaWriter.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    trazaWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType() Is Nothing) Then
                        trazaWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        trazaWriter.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    trazaWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                trazaWriter.WriteLine("/ Eof")
                trazaWriter.Flush()

                ' The full trace text serves both as the log entry and as the message of the new
                ' exception.
                trazaTexto = trazaWriter.ToString()
            End Using
            ' Enviamos el error al log del sistema ....
            Using logSist As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                ' The log takes the full module name with its extension, unlike the extensionless
                ' name used for the settings file.
                logSist.WriteEntryError(trazaTexto)
            End Using
            ' Lanzamos la excepción hasta otro nivel...
            Throw New InvalidOperationException(trazaTexto, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Writes the keys that LeerDatosVentanaDeIni reads, in the same file and section, so both
    ''' routines must change together.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        'Guarda las dimensiones y posición de la ventana

        Try
            Dim nombreDelProyecto As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim nombreDeLaVentana As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            'Util del Ini
            Using iniFichero As IIniFile = New IniFileXml(nombreDelProyecto)

                ' Only a Normal window reports its resting geometry directly; a minimized or
                ' maximized one saves its RestoreBounds so it returns to that rectangle when
                ' restored.
                If Me.WindowState = WindowState.Normal Then
                    'La ventana está en estado normal, se puede salvar sus valores correctos
                    iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_LEFT, Me.Left)
                    iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_TOP, Me.Top)
                    iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_WIDTH, Me.Width)
                    iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_HEIGHT, Me.Height)

                Else
                    'La ventana está actualmente maximizada o minimizada, salvamos los últimos valores que luego nos sirven.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' With no restore rectangle, RestoreBounds is Rect.Empty
                        ' (positive-infinite Left and Top, negative-infinite Width and Height).
                        ' Each field falls back independently, giving 20, 20, 350, 150 in that
                        ' case.
                        iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If


                ' These are written in all states, and the flag is saved as a boolean.
                iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' The enums are stored as Int32, e.g. Maximized as 2 and Collapsed as 2, matching
                ' how the reader converts them back.
                Dim valEstadoVentana As Int32 = Me.WindowState
                iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_WINDOW_STATE, valEstadoVentana)
                Dim valVisibilidadVentana As Int32 = Me.Visibility
                iniFichero.WriteValue(nombreDeLaVentana, CADENA_WIN_WINDOW_VISIBILITY, valVisibilidadVentana)
                ' Ahora forzamos el Flush del archivo
                iniFichero.Flush()

            End Using

        Catch ex As Exception
            ' Construir el texto mínimo de traza ;-)
            '-----------------------------------------------------------------
            Dim trazaTexto As String
            Using trazaWriter As New StringWriter(CultureInfo.CurrentCulture)
                trazaWriter.WriteLine("----")
                ' The trace lines are those of the reader except for the description, so both
                ' write entries of the same shape.
                trazaWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ' The method reported here is GuardarDatosVentanaEnIni.
                trazaWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                System.Reflection.MethodBase.GetCurrentMethod().Name)
                trazaWriter.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                trazaWriter.WriteLine("----")
                trazaWriter.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    trazaWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType() Is Nothing) Then
                        trazaWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        trazaWriter.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    trazaWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                trazaWriter.WriteLine("/ Eof")
                trazaWriter.Flush()

                trazaTexto = trazaWriter.ToString()
            End Using
            ' Enviamos el error al log del sistema ....
            Using logSist As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                ' The entry is written to the log before the exception is rethrown, so it is kept
                ' whatever the caller does.
                logSist.WriteEntryError(trazaTexto)
            End Using
            ' Lanzamos la excepción hasta otro nivel...
            Throw New InvalidOperationException(trazaTexto, ex)

        End Try

    End Sub


    ''' <summary>
    ''' The close command ends in Close, so it triggers the Closing save.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)

        AccionCerrarVentana()

    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Set unconditionally, so the close command is always available.
        e.CanExecute = True

    End Sub

    Private Sub AccionCerrarVentana()

        Me.Close()

    End Sub

    Private Sub Window_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        ' permite arrastrar la ventana, para que no se ponga fija en la barra de tareas

        If e.LeftButton = System.Windows.Input.MouseButtonState.Pressed Then
            ' Guarded by the left-button check because WPF's DragMove throws when that button is
            ' not pressed.
            Me.DragMove()
        End If

    End Sub

    Private Sub Window_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        ' A right click closes the window the same way as the close command, saving through
        ' Closing.
        AccionCerrarVentana()

    End Sub

End Class
