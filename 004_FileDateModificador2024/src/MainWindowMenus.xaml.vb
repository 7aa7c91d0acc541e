' Code-behind for the main window that restores its size, position, state and always-on-top flag
' from an XML-backed settings file when the window initializes, and writes them back when it
' closes. It also routes menu commands to the embedded main control, to helper types and to the
' shell. Initialized first fills the status bar text and then reads the settings. Closing writes
' them, so every close path (the File menu, the main control's finish button or the system) saves
' the layout. Both settings methods find the file by the module name and the section by the
' declaring type name. On failure they log a text report and rethrow it wrapped in a new
' exception.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports Dll_Infraestructura2024.Util.Menus

Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Log
Imports FileDateModificador2024.Util.Menus

Partial Public Class MainWindowMenus

#Region "Campos"

    ''' <summary>
    ''' Keys under which each window property is stored in the settings section. Reading and saving
    ''' must use the same key, so renaming one here leaves the previously stored value unread.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallback geometry in device-independent units. These values are passed as defaults when
    ''' reading and are written in place of infinite restore bounds when saving.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 770
    Private Const VALOR_WIN_HEIGHT As Integer = 550


#End Region


#Region "Eventos recepcionados"

    ''' <summary>
    ''' The status bar text is set before the settings are read. A failure while reading escapes
    ''' this handler, because LeerDatosVentanaDeIni logs the error and then rethrows it.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        Call InicializacionCamposFormulario

        Call LeerDatosVentanaDeIni

    End Sub

    ''' <summary>
    ''' Runs for every close request, including Me.Close from the File menu and from the main
    ''' control's finish button. An exception raised while saving propagates out of this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        Call GuardarDatosVentanaEnIni

    End Sub

#End Region


#Region "Metodos Privados"

    Private Sub InicializacionCamposFormulario()

        StatusBarItemCopyright.Text = TextoParaStatusBar()

    End Sub

    ''' <summary>
    ''' Restores the window from a section named after the declaring type, here MainWindowMenus. The
    ''' settings file is named after the module without its extension, so a module called App.exe
    ''' gives App.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        Try

            Dim Fichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim sección As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFichero As IIniFile = New IniFileXml(Fichero)

                ' Position is applied only when the stored Left is above zero and the window is
                ' not set to start centred. A stored Left of 0 or -8 leaves WPF to place the
                ' window, while the fallback 20 passes the test. Left is read twice: once for the
                ' test and once for the assignment.
                If (iniFichero.GetDouble(sección, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0.0) AndAlso Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterScreen Then
                    Me.Left = iniFichero.GetDouble(sección, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = iniFichero.GetDouble(sección, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If

                Me.Width = iniFichero.GetDouble(sección, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = iniFichero.GetDouble(sección, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = iniFichero.GetBoolean(sección, CADENA_WIN_TOP_MOST, False)
                ' Keeps the menu check mark in step with the restored flag, so that
                ' MenuVentanaSiempreVisibleCmd_Executed, which copies IsChecked back into Topmost,
                ' starts from the same value.
                MenuVentanaSiempreVisible.IsChecked = Me.Topmost
                ' State and visibility are stored as integers and cast back to their enums; for
                ' example, 2 becomes Maximized. The save path maps Minimized to Normal, so a value
                ' it wrote never restores a minimized window.
                Me.WindowState = CType(iniFichero.GetInt32(sección, CADENA_WIN_WINDOW_STATE, CType(System.Windows.WindowState.Normal, Int32)), System.Windows.WindowState)
                Me.Visibility = CType(iniFichero.GetInt32(sección, CADENA_WIN_WINDOW_VISIBILITY, CType(System.Windows.Visibility.Visible, Int32)), System.Windows.Visibility)
            End Using

        Catch ex As Exception

            ' Builds a plain-text report with the local time, the module, type and method names,
            ' and the exception type and message. The same text is both logged and used as the
            ' message of the rethrown exception.
            Dim s As String

            Using sw As New IO.StringWriter()
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType]() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If

                sw.WriteLine("/ Eof")
                sw.Flush()
                s = sw.ToString()
            End Using

            ' The log is named after the module. After writing, the original exception becomes the
            ' inner exception of the rethrow, so callers see both the report and the root cause.
            Using log As ILogSencillo2020 = New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                log.WriteEntryError(s, $"{NameOf(MainWindowMenus)}.xaml.vb")

            End Using
            Throw New InvalidOperationException(s, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of LeerDatosVentanaDeIni, using the same file name, section and keys, so each value
    ''' written here is the one read on the next start.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try

            Dim Fichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim sección As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFichero As IIniFile = New IniFileXml(Fichero)

                ' Only in the Normal state do Left, Top, Width and Height describe the restorable
                ' window. When maximized or minimized they reflect that state instead, so
                ' RestoreBounds is saved.
                If (Me.WindowState = WindowState.Normal) Then

                    iniFichero.WriteValue(sección, CADENA_WIN_LEFT, Me.Left)
                    iniFichero.WriteValue(sección, CADENA_WIN_TOP, Me.Top)
                    iniFichero.WriteValue(sección, CADENA_WIN_WIDTH, Me.Width)
                    iniFichero.WriteValue(sección, CADENA_WIN_HEIGHT, Me.Height)

                Else

                    ' RestoreBounds can hold infinite values, as an empty Rect does. Each of the
                    ' four values is checked on its own and replaced by its own default; for
                    ' example, an infinite Left is stored as 20 while a finite Top is kept.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        iniFichero.WriteValue(sección, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        iniFichero.WriteValue(sección, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        iniFichero.WriteValue(sección, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        iniFichero.WriteValue(sección, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        iniFichero.WriteValue(sección, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        iniFichero.WriteValue(sección, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        iniFichero.WriteValue(sección, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        iniFichero.WriteValue(sección, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If

                iniFichero.WriteValue(sección, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' Minimized is saved as Normal so the next start does not open the window
                ' minimized. Maximized and Normal are kept as they are.
                Dim vWinState As Integer = CInt(If(Me.WindowState = System.Windows.WindowState.Minimized, System.Windows.WindowState.Normal, Me.WindowState))
                iniFichero.WriteValue(sección, CADENA_WIN_WINDOW_STATE, vWinState)

                ' Visibility converts implicitly to its integer value, which the cast in
                ' LeerDatosVentanaDeIni turns back into the enum.
                Dim vWinVisibility As Integer = Me.Visibility
                iniFichero.WriteValue(sección, CADENA_WIN_WINDOW_VISIBILITY, vWinVisibility)

                ' Flush is called while the file object is still open, before the Using block
                ' disposes it.
                iniFichero.Flush()

            End Using

        Catch ex As Exception

            ' Same report layout as the reading path, with a message about writing. The wrapped
            ' rethrow surfaces from the Closing handler.
            Dim s As String

            Using sw As New IO.StringWriter()
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType]() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If

                sw.WriteLine("/ Eof")
                sw.Flush()
                s = sw.ToString()
            End Using

            Using log As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                log.WriteEntryError(s, "D:\NET\Definitivos2024\H_Fotos\H_FotosFileDateModificador2024\11_Pantalla-Main\MainWindowMenus.xaml.vb")

            End Using
            Throw New InvalidOperationException(s, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs once, during initialization. The GALVAREL object is disposed after its text has been read.
    ''' </summary>
    Private Function TextoParaStatusBar() As String
        Dim resultado As String = String.Empty

        Using copyright As New StatusBarTextoCopyrightGALVAREL
            ' ExecuteTrabajo must run before GetTextoCopyright is read, and both calls happen
            ' inside the Using scope.
            copyright.ExecuteTrabajo()
            resultado = copyright.GetTextoCopyright
        End Using

        Return resultado

    End Function

#End Region


#Region "Menu Fichero"

#Region "Menu Fichero"

    ''' <summary>
    ''' The three CanExecute handlers enable their commands unconditionally. Setting Handled stops
    ''' the query from routing further up the element tree.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub OpcionMenuTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

    ''' <summary>
    ''' New and Print delegate entirely to the embedded main control through its ZReset and
    ''' ZImprimir members.
    ''' </summary>
    Private Sub MenuFicheroNewCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ControlPrincipal.ZReset()
        e.Handled = True

    End Sub

    Private Sub MenuFicheroPrintCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ControlPrincipal.ZImprimir()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Close raises the Closing event, so GuardarDatosVentanaEnIni saves the layout before the
    ''' window goes away.
    ''' </summary>
    Private Sub MenuFicheroClose_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Me.Close()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Raised by the main control's finish button; the window then closes through the same save
    ''' path as the File menu item.
    ''' </summary>
    Private Sub ControlPrincipal_ZBotonTerminatPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipal.ZBotonTerminarPulsado
        Me.Close()
        e.Handled = True
    End Sub

#End Region


#Region "Ver"

    ''' <summary>
    ''' Copies the menu check state into Topmost. GuardarDatosVentanaEnIni writes this flag on
    ''' close, and LeerDatosVentanaDeIni later restores it into both the window and the check mark.
    ''' </summary>
    Private Sub MenuVentanaSiempreVisibleCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.Topmost = MenuVentanaSiempreVisible.IsChecked
        e.Handled = True
    End Sub

#End Region


#Region "Editar"

    ''' <summary>
    ''' Each Edit handler only plays the system beep and marks the command handled, so no content is
    ''' changed by any of these commands.
    ''' </summary>
    Private Sub MenuEdicionUndoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionRedoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCutCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionCopyCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionSelectAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionPasteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        System.Media.SystemSounds.Beep.Play()
        e.Handled = True

    End Sub

#End Region


#Region "Menu Herramientas"

    ''' <summary>
    ''' The Tools handlers call shared members of WpfMenuMisHerramientas and then mark the command
    ''' handled.
    ''' </summary>
    Private Sub MenuHerramientasCalculadoraCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
        e.Handled = True

    End Sub

    Private Sub MenuHerramientasNotepadCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
        e.Handled = True

    End Sub

    Private Sub MenuHerramientasNavegadorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
        e.Handled = True

    End Sub

    Private Sub MenuHerramientasOpcionesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' ShowDialog blocks this handler until the options window is dismissed; only after that is
        ' the command marked handled.
        Dim winOptions As New WindowHerramientasOpcionesNoHayOpciones
        winOptions.ShowDialog()
        winOptions.Close()
        e.Handled = True

    End Sub

#End Region


#Region "Menu Música"

    ''' <summary>
    ''' Each music item opens a video page on YouTube through the shell, which passes the web
    ''' address to the default browser. UseShellExecute must be True for a web address to start
    ''' under .NET Core and later. Any launch failure is caught and ignored, so the item then does
    ''' nothing visible.
    ''' </summary>
    Private Sub MenuMusicaKamakawiwo_Click(sender As Object, e As RoutedEventArgs)
        Try
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("https://www.youtube.com/watch?v=V1bFr2SWP1I") With {.UseShellExecute = True})
        Catch ex As Exception
            ' Error 

        End Try

    End Sub

    Private Sub MenuMusicaEricClapton_Click(sender As Object, e As RoutedEventArgs)
        Try
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("https://www.youtube.com/watch?v=zWI4-uLCosU") With {.UseShellExecute = True})
        Catch ex As Exception
            ' Error 
        End Try
    End Sub

    Private Sub MenuMusicaCatStevensFatherAndSon_Click(sender As Object, e As RoutedEventArgs)
        Try
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("https://www.youtube.com/watch?v=4vHyzGslkWM") With {.UseShellExecute = True})
        Catch ex As Exception
            ' Error 
        End Try
    End Sub

    Private Sub MenuMusicaAdele_Click(sender As Object, e As RoutedEventArgs)
        Try
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("https://www.youtube.com/watch?v=fh3gQsNXMQU") With {.UseShellExecute = True})
        Catch ex As Exception
            ' Error 
        End Try

    End Sub

#End Region


#Region "Ayuda"

    ''' <summary>
    ''' Help handlers create a WpfMenuAyuda bound to this window and dispose it when the action
    ''' returns.
    ''' </summary>
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using ayuda As New WpfMenuAyuda(Me)
            ayuda.AccionMenuAyudaContenidos()
        End Using

    End Sub

    Private Sub MenuAyudaWikipediaPaginaInicioCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using ayuda As New WpfMenuAyuda(Me)
            WpfMenuAyuda.AccionMenuAyudaWikypedia()
        End Using

    End Sub

    Private Sub MenuAyudaLicenciaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using ayuda As New WpfMenuAyuda(Me)
            ayuda.AccionMenuAyudaLicencia()
        End Using

    End Sub

    Private Sub MenuAyudaSoporteTecnicoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using ayuda As New WpfMenuAyuda(Me)
            ayuda.AccionMenuAyudaSoporteTecnico()
        End Using

    End Sub

    Private Sub MenuAyudaAcercaDeCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using ayuda As New WpfMenuAyuda(Me)
            ayuda.AccionMenuAyudaAcercaDe()
        End Using

    End Sub

    Private Sub MenuAyudaInformarErrorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using ayuda As New WpfMenuAyuda(Me)
            WpfMenuAyuda.AccionMenuAyudaInformarError()
        End Using

    End Sub

    Private Sub MenuAyudaProporcionarSugerenciaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using ayuda As New WpfMenuAyuda(Me)
            WpfMenuAyuda.AccionMenuAyudaInformarError()
        End Using

    End Sub

    ''' <summary>
    ''' The system tool items call shared members of WpfMenuAyuda directly, without creating an
    ''' instance bound to this window.
    ''' </summary>
    Private Sub MenuAyudaInformacionSistemaWinInstaladoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()

    End Sub

    Private Sub MenuAyudaInformacionSistemaDxDiagCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfLanzarAyudaHerramientaDiagnosticoDirectX()

    End Sub

    Private Sub MenuAyudaMonitorDeRecursosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfLanzarAyudaHerramientaMonitorDeRecursos()

    End Sub

    Private Sub MenuAyudaMonitorDeRendimientoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfLanzarAyudaHerramientaMonitorDeRendimiento()

    End Sub

    Private Sub MenuAyudaPanelDeControlCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfLanzarAyudaHerramientaPanelDeControl()

    End Sub

    Private Sub MenuAyudaSimboloDelSistemaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfLanzarAyudaHerramientaSimboloDelSistema()

    End Sub

    Private Sub MenuAyudaVersionWindowsCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfLanzarAyudaHerramientaVersionWindows()

    End Sub

    Private Sub MenuAyudaInformacionDeWindowsCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()

    End Sub

    Private Sub MenuAyudaAdministracionDeEquiposCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfAyudaAdministracionDeEquipos()

    End Sub

    ''' <summary>
    ''' Unlike the neighbouring tool items, this one opens a WpfMenuAyuda scope for this window
    ''' around the shared call.
    ''' </summary>
    Private Sub MenuAyudaAdministracionDeDiscosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using ayuda As New WpfMenuAyuda(Me)
            WpfMenuAyuda.WpfAyudaAdministracionDeDiscos()
        End Using

    End Sub

    Private Sub MenuAyudaVisorDeEventosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfAyudaVisorDeEventos()

    End Sub

    Private Sub MenuAyudaWindowsPowerShellCmd(sender As Object, e As ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfAyudaWindowsPowerShell()

    End Sub

#End Region

End Class
