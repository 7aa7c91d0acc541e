' Gives a second help window the same remembered placement, differing from its twin only in a
' default width of 350. At initialization, LeerDatosVentanaDeIni loads position, size, topmost
' flag, state and visibility from an IniFileXml store named after the running module, in a section
' named after this class. Closing triggers GuardarDatosVentanaEnIni, which writes those keys back
' and flushes. Any read or write failure is formatted, logged through LogAplicacion2020 and
' rethrown wrapped in InvalidOperationException. Left-button drag moves the window, and
' right-click or the close command closes it.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows.Markup
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Log
Imports System.Globalization
Imports System.Windows
Partial Public Class WindowAyudaSiHaySoporteTecnico
    Inherits Window

    'nombres de cadena para grabacion ini
    Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Key names shared by the read and the write. A renamed string makes the next start-up miss
    ''' what was saved under the old one.
    ''' </summary>
    Const CADENA_WIN_TOP As String = "Top"
    Const CADENA_WIN_WIDTH As String = "Width"
    Const CADENA_WIN_HEIGHT As String = "Height"
    Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    'valores predeterminados que se usan en caso de no encontrar los valores
    Const VALOR_WIN_LEFT As Integer = 20
    ''' <summary>
    ''' Fallbacks used when a key is absent, and on save when RestoreBounds is infinite. A first run
    ''' gives Left 20 (greater than zero), so the window lands at (20, 20), 350 wide and 150 high,
    ''' unless centring is set.
    ''' </summary>
    Const VALOR_WIN_TOP As Integer = 20
    Const VALOR_WIN_WIDTH As Integer = 350
    Const VALOR_WIN_HEIGHT As Integer = 150


#Region "Constructores"
    Sub New()
        ' Inicializar los componentes
        InitializeComponent()

    End Sub
#End Region

#Region "EventosDeLaVentana"

    ''' <summary>
    ''' The empty set-up hook runs before the stored placement overwrites the XAML values, so code
    ''' added there must not rely on the restored size.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        'Decidimos si hay que actuar en el proceso de inicio del formulario
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Every close shown here goes through Close, so this handler saves the placement in each case.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        GuardarDatosVentanaEnIni()

    End Sub

#End Region

#Region "MetodosVentanas"
    ''' <summary>
    ''' Placeholder step in the initialization order, with no effect yet.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim nombreDelProjecto As String
            Dim nombreDeLaClase As String

            ' A module file such as Tool.dll becomes the store name Tool. Both methods derive it
            ' identically, so they read and write the same store.
            nombreDelProjecto = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' The section name is this class's name, which keeps its settings apart from those of
            ' other windows.
            nombreDeLaClase = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using odaIni As IIniFile = New IniFileXml(nombreDelProjecto)

                ' Stored Left must be above zero and startup must not be CenterScreen for Left and
                ' Top to be applied. A stored Left of 0 or negative skips both, and an absent Left
                ' reads as 20 and restores.
                If odaIni.GetDouble(nombreDeLaClase, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then
                    If Not Me.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen Then
                        Me.Left = odaIni.GetDouble(nombreDeLaClase, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = odaIni.GetDouble(nombreDeLaClase, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If
                End If
                ' Width, Height, Topmost, WindowState and Visibility are assigned on every
                ' start-up, with not topmost (0) as the fallback for the flag.
                Me.Width = odaIni.GetDouble(nombreDeLaClase, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = odaIni.GetDouble(nombreDeLaClase, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = odaIni.GetBoolean(nombreDeLaClase, CADENA_WIN_TOP_MOST, 0)
                ' Only Normal or Maximized can come back here, because the save maps Minimized to
                ' Normal.
                Me.WindowState = odaIni.GetInt32(nombreDeLaClase, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                Me.Visibility = CType(odaIni.GetInt32(nombreDeLaClase, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible), Byte)
            End Using

        Catch ex As Exception
            Dim Mensaje As String
            ' Collects the local time, reflection-based module, class and method names (this
            ' reading method), and the exception type and message into one text block.
            Using sw = New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture()))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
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
                Mensaje = sw.ToString()
            End Using

            ' Logging happens first, so the diagnostic is kept even when the rethrown exception
            ' goes unhandled.
            Using Log As LogAplicacion2020 = New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Log.WriteEntryError(Mensaje, "D:\NET\Definitivos2024\H_Fotos\H_FotosDirectoriosRulesRenameRegEx2024\03_Vistas_Layer\03_91_MenuAyudaAzul_ParaCopiarseEnGUI2024\WindowAyudaSiHaySoporteTecnico.xaml.vb")
            End Using

            ' The original exception becomes InnerException, and the wrapper leaves the
            ' Initialized handler.
            Throw New InvalidOperationException(Mensaje, ex)

        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim nombreDelProjecto As String
            Dim nombreDeLaClase As String

            nombreDelProjecto = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            nombreDeLaClase = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using odaIni As IIniFile = New IniFileXml(nombreDelProjecto)

                ' Live bounds are saved only in the Normal state. Otherwise RestoreBounds holds
                ' the rectangle the window returns to, which is what start-up should use.
                If Me.WindowState = System.Windows.WindowState.Normal Then
                    odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_LEFT, Me.Left)
                    odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_TOP, Me.Top)
                    odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_WIDTH, Me.Width)
                    odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' Rect.Empty reports infinite coordinates and sizes when there is no restore
                    ' rectangle. Each such field falls back independently, so an empty Width saves
                    ' 350.
                    If Double.IsInfinity(Me.RestoreBounds.Left) Then
                        odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If Double.IsInfinity(Me.RestoreBounds.Top) Then
                        odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsInfinity(Me.RestoreBounds.Width) Then
                        odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsInfinity(Me.RestoreBounds.Height) Then
                        odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' The state is written as an integer, and a Minimized window is saved as Normal to
                ' avoid reopening minimized.
                Dim estado As Integer = CInt(Me.WindowState)
                If Me.WindowState = System.Windows.WindowState.Minimized Then estado = CInt(System.Windows.WindowState.Normal)
                odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_WINDOW_STATE, estado)
                ' Stored as the integer of the Visibility enum, which start-up reads back from the
                ' same key.
                Dim visibilidad As Integer = CInt(Me.Visibility)
                odaIni.WriteValue(nombreDeLaClase, CADENA_WIN_WINDOW_VISIBILITY, visibilidad)

                ' Called once after all writes, while the store is still open inside the Using
                ' block.
                odaIni.Flush()

            End Using

        Catch ex As Exception
            Dim Mensaje As String
            ' Same layout as the reading diagnostic, but with writing text and the saving method's
            ' name.
            Using sw = New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture()))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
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
                Mensaje = sw.ToString()
            End Using

            Using Log As LogAplicacion2020 = New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Log.WriteEntryError(Mensaje, "D:\NET\Definitivos2024\H_Fotos\H_FotosDirectoriosRulesRenameRegEx2024\03_Vistas_Layer\03_91_MenuAyudaAzul_ParaCopiarseEnGUI2024\WindowAyudaSiHaySoporteTecnico.xaml.vb")
            End Using

            ' Raised from the Closing handler, so the error reaches the Close call that started
            ' the save.
            Throw New InvalidOperationException(Mensaje, ex)

        End Try
    End Sub

    Private Sub CloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionCerrarVentana()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Unconditionally enabled, so the close command can always run.
        e.CanExecute = True
    End Sub
    ''' <summary>
    ''' Shared close path; Close raises Closing, and that saves the window's placement.
    ''' </summary>
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the left button starts a drag, since DragMove throws when that button is not down.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Permitimos que el usuario pueda arrastrar la ventana
        If e.ChangedButton = System.Windows.Input.MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub
    ''' <summary>
    ''' Right-clicking closes the window, which saves its placement on the way out.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub
#End Region

End Class
