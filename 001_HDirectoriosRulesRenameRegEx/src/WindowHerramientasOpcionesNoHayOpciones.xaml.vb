' Remembers this small tool window's position, size, topmost flag, state and visibility between
' runs, and lets the user move it by left-dragging and close it by right-clicking or through the
' close command. On Initialized it runs field setup first and then reads the saved values. On
' Closing it writes them back. Both directions use an XML INI store named after the running
' module, with one section named after this class, so each key constant maps to one window
' property. A read or write failure is logged and then rethrown as an InvalidOperationException
' that carries the original exception.
Imports System.ComponentModel

Partial Public Class WindowHerramientasOpcionesNoHayOpciones

    ''' <summary>
    ''' Keys under this window's section, each paired with one window property that is read at start
    ''' and written on close.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallbacks used when a key is missing on read, and when a RestoreBounds component is infinite
    ''' on save.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 350
    Private Const VALOR_WIN_HEIGHT As Integer = 150

    ''' <summary>
    ''' Setup runs before the saved values are applied, so stored size and state take precedence
    ''' over anything the setup assigns.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Saving here captures the window just before it goes away, and a failed save raises out of
    ''' this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    ''' <summary>
    ''' Has no body, so initialization reduces to reading the saved settings.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub


    ''' <summary>
    ''' Applies the saved geometry and state from this class's section of the INI store.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        ' The INI name is the module name without its extension, so a module named App.exe gives
        ' App. The section is this class's name, so each window class keeps its own keys.
        Try
            ' Leo configuración de fichero INI.xml
            Dim baseIniName As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim baseSectionName As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFXml As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(baseIniName)
                ' Position is applied only when the stored Left is above 0 and the window does not
                ' start centred on screen. A stored Left of 0 or -1200 keeps the XAML position,
                ' and Top is never applied without Left.
                If iniFXml.GetDouble(baseSectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen Then
                    Me.Left = iniFXml.GetDouble(baseSectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = iniFXml.GetDouble(baseSectionName, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If

                ' Size is applied every time and falls back to 350 by 150 when the keys are
                ' missing.
                Me.Width = iniFXml.GetDouble(baseSectionName, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = iniFXml.GetDouble(baseSectionName, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = iniFXml.GetBoolean(baseSectionName, CADENA_WIN_TOP_MOST, False)

                ' The stored integers are assigned straight to the enum properties, so 2 restores
                ' a maximized window. Because save writes Minimized as Normal, a saved window
                ' reopens normal rather than minimized.
                Me.WindowState = iniFXml.GetInt32(baseSectionName, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                Me.Visibility = iniFXml.GetInt32(baseSectionName, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)
            End Using
        Catch ex As Exception
            ' Builds a report with a separator, the local time, the module, class and method
            ' names, a context line, the exception type and message, and an end marker.
            Dim ErrorMessage As String
            Using strWriter As IO.StringWriter = New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                strWriter.WriteLine("----")
                strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                strWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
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
                ErrorMessage = strWriter.ToString
            End Using

            ' The report goes to the application log under the module's name before the rethrow,
            ' so the details survive even if a caller swallows the exception.
            Using appLog As Dll_Infraestructura2024.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                appLog.WriteEntryError(ErrorMessage, "D:\NET\Definitivos2024\H_Fotos\H_FotosDirectoriosRulesRenameRegEx2024\03_Vistas_Layer\03_91_MenuAyudaAzul_ParaCopiarseEnGUI2024\WindowHerramientasOpcionesNoHayOpciones.xaml.vb")
            End Using

            ' The InvalidOperationException keeps the original exception as InnerException and
            ' leaves the Initialized handler.
            Throw New InvalidOperationException(ErrorMessage, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes to the same section and keys that the read uses, then flushes.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try
            ' grabo configuración de fichero INI.xml
            Dim baseIniName As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim baseSectionName As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFXml As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(baseIniName)
                ' In Normal state the live bounds are the real ones. When maximized or minimized
                ' they describe that state, so RestoreBounds is saved instead.
                If Me.WindowState = WindowState.Normal Then
                    iniFXml.WriteValue(baseSectionName, CADENA_WIN_LEFT, Me.Left)
                    iniFXml.WriteValue(baseSectionName, CADENA_WIN_TOP, Me.Top)
                    iniFXml.WriteValue(baseSectionName, CADENA_WIN_WIDTH, Me.Width)
                    iniFXml.WriteValue(baseSectionName, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds can be an empty Rect with infinite components, and each
                    ' infinite component is replaced by its default. For example, an infinite
                    ' Width is saved as 350 while a finite Left of 100 is kept.
                    If Double.IsInfinity(Me.RestoreBounds.Left) Then
                        iniFXml.WriteValue(baseSectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        iniFXml.WriteValue(baseSectionName, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsInfinity(Me.RestoreBounds.Top) Then
                        iniFXml.WriteValue(baseSectionName, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        iniFXml.WriteValue(baseSectionName, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsInfinity(Me.RestoreBounds.Width) Then
                        iniFXml.WriteValue(baseSectionName, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        iniFXml.WriteValue(baseSectionName, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsInfinity(Me.RestoreBounds.Height) Then
                        iniFXml.WriteValue(baseSectionName, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        iniFXml.WriteValue(baseSectionName, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If
                iniFXml.WriteValue(baseSectionName, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' Minimized is written as Normal and Maximized is kept, so a window closed
                ' maximized reopens maximized with the restore bounds saved above.
                Dim _varWindowState As Integer = Me.WindowState
                If Me.WindowState = WindowState.Minimized Then _varWindowState = WindowState.Normal
                iniFXml.WriteValue(baseSectionName, CADENA_WIN_WINDOW_STATE, _varWindowState)
                Dim _varVisibility As Integer = Me.Visibility
                iniFXml.WriteValue(baseSectionName, CADENA_WIN_WINDOW_VISIBILITY, _varVisibility)
                ' Flush is called explicitly before the Using block disposes the store.
                iniFXml.Flush()
            End Using
        Catch ex As Exception
            ' Uses the same report format as the read path with a writing context line, and it is
            ' likewise logged and rethrown.
            Dim ErrorMessage As String
            Using strWriter As IO.StringWriter = New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                strWriter.WriteLine("----")
                strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                strWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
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
                ErrorMessage = strWriter.ToString
            End Using

            Using appLog As Dll_Infraestructura2024.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                appLog.WriteEntryError(ErrorMessage, "D:\NET\Definitivos2024\H_Fotos\H_FotosDirectoriosRulesRenameRegEx2024\03_Vistas_Layer\03_91_MenuAyudaAzul_ParaCopiarseEnGUI2024\WindowHerramientasOpcionesNoHayOpciones.xaml.vb")
            End Using

            Throw New InvalidOperationException(ErrorMessage, ex)
        End Try
    End Sub


    Private Sub CloseCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        AccionCerrarVentana()

    End Sub

    ''' <summary>
    ''' The close command is enabled unconditionally.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        e.CanExecute = True

    End Sub

    ''' <summary>
    ''' The command and the right-click both close through here, and Close raises Closing, which
    ''' saves the settings.
    ''' </summary>
    Private Sub AccionCerrarVentana()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Only a left-button press starts a drag, because DragMove needs the left button held down.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        If e.ChangedButton = Input.MouseButton.Left Then
            Me.DragMove()
        End If

    End Sub

    ''' <summary>
    ''' A right-click anywhere on the window closes it.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)

        AccionCerrarVentana()

    End Sub
End Class
