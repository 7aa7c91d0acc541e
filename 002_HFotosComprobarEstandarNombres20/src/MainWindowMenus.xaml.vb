' Code-behind for the main window that restores the window's position, size, always-on-top flag,
' state and visibility from an XML-backed settings file when the window initializes, and saves
' them back when it closes. Both steps derive the same file name and section from the running
' module and this class, so what the closing step writes is what the next start reads. The rest of
' the class routes menu commands and clicks to the hosted ControlPrincipal, to the
' WpfMenuMisHerramientas and WpfMenuAyuda helpers, to a modal options dialog, or to external web
' pages, and several edit commands only play the system beep. Failures while reading or writing
' settings are written to the application log and rethrown as InvalidOperationException.
Imports System.Windows

Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.AppPaths
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Menus
Imports Dll_Infraestructura2024.Util.Help

Imports H_FotosComprobarEstandarNombres2024.Util.Menus
Imports System.Windows.Controls

Imports np_System = System
Imports np_Windows = System.Windows
Imports np_Input = System.Windows.Input

''' <summary>
''' LEGACY
''' </summary>
Partial Public Class MainWindowMenus : Inherits Window

#Region "Constantes en INI"
    ''' <summary>
    ''' Key names inside the window's section; LeerDatosVentanaDeIni and GuardarDatosVentanaEnIni
    ''' use the same constants, so renaming one makes the next start miss the value saved under the
    ''' old key and fall back to the default.
    ''' </summary>
    Const CADENA_WIN_LEFT As String = "Left"
    Const CADENA_WIN_TOP As String = "Top"
    Const CADENA_WIN_WIDTH As String = "Width"
    Const CADENA_WIN_HEIGHT As String = "Height"
    Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Default bounds in device-independent units, passed as the default argument to the getters
    ''' and written as fallbacks when RestoreBounds holds infinities.
    ''' </summary>
    Const VALOR_WIN_LEFT As Integer = 20
    Const VALOR_WIN_TOP As Integer = 20
    Const VALOR_WIN_WIDTH As Integer = 770
    Const VALOR_WIN_HEIGHT As Integer = 500

#End Region 'Constantes en INI


    ''' <summary>
    ''' Salir por el botón SALIR del control Principal...
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ControlPrincipal_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipal.ZBotonCancelarPulsado

        ' Close raises Closing, so leaving through the cancel button also runs
        ' GuardarDatosVentanaEnIni; Handled stops the routed event from bubbling further.
        Me.Close()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Inicializamos los diferentes
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As np_System.EventArgs) Handles Me.Initialized
        ''LECTURA DATOS INICIALIZACIOON
        InicializacionCamposFormulario()
        ' Initialized fires when InitializeComponent in the constructor finishes loading the XAML,
        ' so the named menu item already exists and the bounds set here apply before the window is
        ' first shown; an exception thrown here leaves the constructor.
        LeerDatosVentanaDeIni()
    End Sub ' MainWindow_Initialized

    ''' <summary>
    ''' The handler never sets e.Cancel, so closing always goes ahead once saving returns; a save
    ''' failure propagates out of the Close call.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As np_System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ''GRABACION DATOS VENTANA - INICIO
        GuardarDatosVentanaEnIni()

    End Sub ' MainWindow_Closing 


#Region "LEER DATOS/GRABAR DATOS : Cajas de texto + Ventana + Captura del ultimo PATH"
    Private Sub InicializacionCamposFormulario()

    End Sub ' InicializacionCamposFormulario

    Private Sub LeerDatosVentanaDeIni()
        Try

            ' The settings file name comes from the module that holds this method, without
            ' extension: a module named App.exe gives App, and the class name gives the section,
            ' so both methods address the same place.
            Dim ficheroIni As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim claveIniWindow As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            ' The Using block disposes the record on every exit, including when a getter throws
            ' and control jumps to the Catch.
            Using record As IIniFile = New IniFileXml(ficheroIni)

                Dim leftValue As Double = record.GetDouble(claveIniWindow, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                ' A stored Left of 0 or less is ignored, and so is Top, so a window saved at the
                ' screen's left edge or on a monitor to the left (Left = -1200) opens at its XAML
                ' position instead; CenterScreen also keeps the XAML placement.
                If leftValue > 0 Then
                    If Me.WindowStartupLocation <> np_Windows.WindowStartupLocation.CenterScreen Then
                        Me.Left = record.GetDouble(claveIniWindow, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = record.GetDouble(claveIniWindow, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If
                End If

                ' Width and Height are applied even when the position is skipped, so a centered
                ' window still gets the saved size.
                Me.Width = record.GetDouble(claveIniWindow, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = record.GetDouble(claveIniWindow, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                ' The menu check mark is synced to the loaded value so the always-on-top menu item
                ' and the window agree from the start.
                Me.Topmost = record.GetBoolean(claveIniWindow, CADENA_WIN_TOP_MOST, False)
                MenuVentanaSiempreVisible.IsChecked = Me.Topmost
                ' The stored integer maps straight onto WindowState: 0 Normal, 1 Minimized, 2
                ' Maximized. A window closed while minimized opens Normal next time, because the
                ' save step writes Normal for it.
                Me.WindowState = CType(record.GetInt32(claveIniWindow, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                ' The stored integer becomes a Visibility value; the default 0 is Visible,
                ' matching what GuardarDatosVentanaEnIni writes for a shown window.
                Me.Visibility = CType(record.GetInt32(claveIniWindow, CADENA_WIN_WINDOW_VISIBILITY, 0), Byte)
            End Using 'record IIniFile

        Catch ex As np_System.Exception

            ' The error report is assembled as text first so the same string goes both to the log
            ' and to the rethrown exception's message.
            Dim sMensaje As String
            Using sw As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                ' The label is left-aligned in 16 characters and the time uses the current
                ' culture's full date and long time pattern.
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))

                ' GetCurrentMethod inside the Catch still names this method, its class and its
                ' module, which tells reading and writing failures apart in the log.
                sw.WriteLine("ERROR {0} > {1} > {2}",
                             np_System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod.Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")

                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType] Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else 'ex.[GetType] Is Nothing
                        sw.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")

                sw.Flush()
                sMensaje = sw.ToString()
            End Using


            ' The log is named after the module, and the entry is written before the rethrow so it
            ' survives even if the caller swallows the exception.
            Using mylog As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                mylog.WriteEntryError(sMensaje)
            End Using ' UsingBlockTypeLog


            ' Callers always get InvalidOperationException whatever failed; the original exception
            ' is kept as InnerException and the full report is the message.
            Throw New np_System.InvalidOperationException(sMensaje, ex)
        End Try

    End Sub 'LeerDatosVentanaDeIni

    Private Sub GuardarDatosVentanaEnIni()
        Try

            ' Same file and section derivation as LeerDatosVentanaDeIni; the two must stay
            ' identical or saved values are never found again.
            Dim ficheroIni As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim claveIniWindow As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            Using record As IIniFile = New IniFileXml(ficheroIni)

                ' A maximized or minimized window's Left, Top, Width and Height don't describe the
                ' size to return to, which is why the other branch takes RestoreBounds.
                If Me.WindowState = WindowState.Normal Then
                    ' when tracking normal bounds, just keep normal bounds updated
                    record.WriteValue(claveIniWindow, CADENA_WIN_LEFT, Me.Left)
                    record.WriteValue(claveIniWindow, CADENA_WIN_TOP, Me.Top)
                    record.WriteValue(claveIniWindow, CADENA_WIN_WIDTH, Me.Width)
                    record.WriteValue(claveIniWindow, CADENA_WIN_HEIGHT, Me.Height)

                Else
                    ' when tracking maximized, we already set the bounds via RestoreBounds
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left)) Then
                        ' RestoreBounds can be Rect.Empty, whose Left and Top are positive
                        ' infinity and Width and Height negative infinity; each such field is
                        ' replaced by its default, so an empty Rect saves 20, 20, 770, 500.
                        record.WriteValue(claveIniWindow, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        record.WriteValue(claveIniWindow, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top)) Then
                        record.WriteValue(claveIniWindow, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        record.WriteValue(claveIniWindow, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width)) Then
                        record.WriteValue(claveIniWindow, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        record.WriteValue(claveIniWindow, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height)) Then
                        record.WriteValue(claveIniWindow, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        record.WriteValue(claveIniWindow, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                ' Saved so the next start can restore both Topmost and the menu check mark.
                record.WriteValue(claveIniWindow, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' Maximized is written as 2 unchanged, so the next start reopens maximized with
                ' the RestoreBounds saved above as its normal size.
                Dim iWinState As Int32 = Me.WindowState
                If Me.WindowState = WindowState.Minimized Then iWinState = WindowState.Normal
                record.WriteValue(claveIniWindow, CADENA_WIN_WINDOW_STATE, iWinState)

                ' The Visibility enum is stored as its integer value, which the loading step casts
                ' back.
                Dim iVisibility As Int32 = Me.Visibility
                record.WriteValue(claveIniWindow, CADENA_WIN_WINDOW_VISIBILITY, iVisibility)


                ' The values written above are flushed here, inside the Using block, before the
                ' record is disposed.
                record.Flush()
            End Using 'record IIniFile

        Catch ex As np_System.Exception

            ' Same report layout as in LeerDatosVentanaDeIni, differing only in the line that
            ' names the writing step.
            Dim sMensaje As String
            Using sw As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))

                sw.WriteLine("ERROR {0} > {1} > {2}",
                             np_System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod.Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")

                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType] Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else 'ex.[GetType] Is Nothing
                        sw.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If

                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")

                sw.Flush()
                sMensaje = sw.ToString()
            End Using


            Using mylog As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                mylog.WriteEntryError(sMensaje)
            End Using ' UsingBlockTypeLog


            ' Because this runs from Closing, the exception leaves through whatever code called
            ' Close.
            Throw New np_System.InvalidOperationException(sMensaje, ex)
        End Try
    End Sub 'GuardarDatosVentanaEnIni

#End Region 'LEER DATOS/GRABAR DATOS : Cajas de texto + Ventana + Captura del ultimo PATH

#Region "Controles html dentro de la Status Bar"

    ''' <summary>
    ''' Captura el texto con la información
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TextoParaStatusBar() As String
        ' Stays empty if the helper returns nothing; the text comes from the
        ' StatusBarTextoCopyrightGALVAREL helper.
        Dim sInformacion As String = String.Empty

        ' ExecuteTrabajo runs before GetTextoCopyright is read, and the helper is disposed once
        ' the text is copied out.
        Using galvarel As New StatusBarTextoCopyrightGALVAREL
            galvarel.ExecuteTrabajo()
            sInformacion = galvarel.GetTextoCopyright
        End Using

        Return sInformacion

    End Function ' TextoParaStatusBarInformacion
#End Region 'Controles html dentro de la Status Bar

#Region "Propiedad para MasterPageONGBase reglada por SOLVANIX"
    ''' <summary>
    ''' Exposes the folder text of the control hosted in ControlPrincipal; the getter returns an
    ''' empty string when ControlPrincipal or ControlOpenFolder is Nothing or the text is blank, so
    ''' "   " comes back as "".
    ''' </summary>
    Public Property ControlOpenFolderTexto As String
        Get
            'REGLA MVVM_SOLVANIX
            If ControlPrincipal Is Nothing Then
                Return String.Empty
            ElseIf ControlPrincipal.ControlOpenFolder Is Nothing Then
                Return String.Empty
            ElseIf String.IsNullOrWhiteSpace(ControlPrincipal.ControlOpenFolder.ZText) Then
                Return String.Empty
            Else
                Return ControlPrincipal.ControlOpenFolder.ZText
            End If
        End Get

        Set(value As String)
            'REGLA MVVM_SOLVANIX
            If ControlPrincipal Is Nothing Then Exit Property
            ' The setter returns silently when either control is missing, so a value set before
            ' the controls exist is dropped, not stored for later.
            If ControlPrincipal.ControlOpenFolder Is Nothing Then Exit Property
            ControlPrincipal.ControlOpenFolder.ZText = value

        End Set
    End Property 'ControlOpenFolderTexto
#End Region 'Propiedad para MasterPageONGBase reglada por SOLVANIX

    ''' <summary>
    ''' InitializeComponent builds the XAML tree and, at its end, raises Initialized, which loads
    ''' the saved window settings.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub ' New

    ''' <summary>
    ''' Reports the command as always available; Handled stops the query from routing further up the
    ''' tree.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As np_Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub ' OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender as Object, e as np_Input.CanExecuteRoutedEventArgs

    ''' <summary>
    ''' Enables the command unconditionally; whether the text box has text is not checked.
    ''' </summary>
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As np_Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub '  OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute


    ''' <summary>
    ''' Enables the command unconditionally; no text selection is inspected.
    ''' </summary>
    Private Sub OpcionMenuTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As np_Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub ' OpcionMenuTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender as Object, e as System.Windows.Input.CanExecuteRoutedEventArgs)

    Private Sub MenuFicheroNewCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)

        ' New clears the main control's content through its ZClear method; nothing is saved first.
        ControlPrincipal.ZClear()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroPrintCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' Printing is delegated entirely to the hosted control's AccionImprimir.
        ControlPrincipal.AccionImprimir()
        e.Handled = True
    End Sub ' MenuFicheroPrintCmd_Executed

    Private Sub MenuFicheroClose_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' Same exit path as the cancel button: Closing still saves the window settings.
        Me.Close()
        e.Handled = True
    End Sub ' MenuFicheroClose_Executed

    ''''''MENU VENTANA SIEMPRE VISIBLE
    Private Sub MenuVentanaSiempreVisibleCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' The menu item's check state, already toggled by the click, becomes Topmost; it is saved
        ' on closing and restored with the check mark at startup.
        Me.Topmost = MenuVentanaSiempreVisible.IsChecked
        e.Handled = True
    End Sub ' MenuVentanaSiempreVisibleCmd_Executed

    Private Sub MenuEdicionUndoCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' Undo and each of the other edit commands below only play the system beep and mark the
        ' command handled; no text is changed.
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionUndo_Executed

    Private Sub MenuEdicionRedoCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionRedo_Executed

    Private Sub MenuEdicionCutCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionCut_Executed

    Private Sub MenuEdicionCopyCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionCopy_Executed

    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionCopyAll_Executed

    Private Sub MenuEdicionSelectAllCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionSelectAll_Executed

    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionQuitarSeleccion_Executed


    Private Sub MenuEdicionPasteCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionPaste_Executed

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionDelete_Executed

    ''' <summary>
    ''' Like the other edit commands, this only beeps; no search runs.
    ''' </summary>
    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        System.Media.SystemSounds.Beep.Play()
        e.Handled = True
    End Sub ' MenuEdicionBuscarEnGoogle_Executed


    Private Sub MenuHerramientasCalculadoraCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' The tools menu calls shared methods on WpfMenuMisHerramientas, so no helper instance is
        ' created or disposed.
        WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasNotepadCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasNavegadorCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
        e.Handled = True
    End Sub 'MenuHerramientasNavegadorCmd_Executed


    Private Sub MenuHerramientasOpcionesCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' ShowDialog blocks until the options dialog closes, with this window disabled meanwhile;
        ' Close is then called on the dialog.
        Dim frm As New WindowHerramientasOpcionesNoHayOpciones
        frm.ShowDialog()
        frm.Close()
        e.Handled = True
    End Sub ' MenuHerramientasOpcionesCmd_Executed


    Private Sub MenuMusicaKamakawiwo_Click(sender As Object, e As np_System.Windows.RoutedEventArgs)
        Try
            ' The page opens through the shell so the default browser handles the address; any
            ' launch failure is swallowed so the menu never crashes the app.
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=V1bFr2SWP1I") With {.UseShellExecute = True})
        Catch ex As Exception
        End Try
    End Sub


    Private Sub MenuMusicaEricClapton_Click(sender As Object, e As np_System.Windows.RoutedEventArgs)
        ' Same shell launch with every exception swallowed as the previous music item.
        Try
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=zWI4-uLCosU") With {.UseShellExecute = True})
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MenuMusicaCatStevensFatherAndSon_Click(sender As Object, e As np_System.Windows.RoutedEventArgs)
        Try
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=4vHyzGslkWM") With {.UseShellExecute = True})
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MenuMusicaAdele_Click(sender As Object, e As np_System.Windows.RoutedEventArgs)
        Try
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=fh3gQsNXMQU") With {.UseShellExecute = True})
        Catch ex As Exception
        End Try
    End Sub


#Region "Menu Ayuda"
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' A WpfMenuAyuda built with this window runs the action and is disposed when the Using
        ' block ends.
        Using mc As New WpfMenuAyuda(Me)
            mc.AccionMenuAyudaContenidos()
        End Using
    End Sub

    Private Sub MenuAyudaWikipediaPaginaInicioCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        Using mc As New WpfMenuAyuda(Me)
            ' The Wikipedia item runs a shared method of WpfMenuAyuda; the instance created here
            ' is only disposed afterwards.
            WpfMenuAyuda.AccionMenuAyudaWikypedia()
        End Using
    End Sub

    Private Sub MenuAyudaLicenciaCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        Using mc As New WpfMenuAyuda(Me)
            mc.AccionMenuAyudaLicencia()
        End Using
    End Sub

    Private Sub MenuAyudaSoporteTecnicoCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        Using mc As New WpfMenuAyuda(Me)
            mc.AccionMenuAyudaSoporteTecnico()
        End Using
    End Sub

    Private Sub MenuAyudaAcercaDeCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        Using mc As New WpfMenuAyuda(Me)
            mc.AccionMenuAyudaAcercaDe()
        End Using
    End Sub

    Private Sub MenuAyudaInformarErrorCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        Using mc As New WpfMenuAyuda(Me)
            WpfMenuAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub

    Private Sub MenuAyudaProporcionarSugerenciaCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        Using mc As New WpfMenuAyuda(Me)
            ' The suggestion item runs the same shared AccionMenuAyudaInformarError as the
            ' error-report item.
            WpfMenuAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub


    Private Sub MenuAyudaInformacionSistemaWinInstaladoCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' The system-tool items call shared WpfMenuAyuda methods directly, with no instance and
        ' without setting e.Handled.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()
    End Sub

    Private Sub MenuAyudaInformacionSistemaDxDiagCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuAyuda.WpfLanzarAyudaHerramientaDiagnosticoDirectX()
    End Sub

    Private Sub MenuAyudaMonitorDeRecursosCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuAyuda.WpfLanzarAyudaHerramientaMonitorDeRecursos()
    End Sub

    Private Sub MenuAyudaMonitorDeRendimientoCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuAyuda.WpfLanzarAyudaHerramientaMonitorDeRendimiento()
    End Sub

    Private Sub MenuAyudaPanelDeControlCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuAyuda.WpfLanzarAyudaHerramientaPanelDeControl()
    End Sub

    Private Sub MenuAyudaSimboloDelSistemaCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuAyuda.WpfLanzarAyudaHerramientaSimboloDelSistema()
    End Sub

    ''' <summary>
    ''' Commando: Version del Sistema Operativo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuAyudaVersionWindowsCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuAyuda.WpfLanzarAyudaHerramientaVersionWindows()
    End Sub

    ''' <summary>
    ''' Commando: Informacion del Sistema
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuAyudaInformacionDeWindowsCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' Runs the same shared method as MenuAyudaInformacionSistemaWinInstaladoCmd_Executed, so
        ' both menu items open the same tool.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()
    End Sub

    ''' <summary>
    ''' Commando: Administracion de Equipos
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuAyudaAdministracionDeEquiposCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' Computer management is launched through a shared method, with no WpfMenuAyuda instance.
        WpfMenuAyuda.WpfAyudaAdministracionDeEquipos()
    End Sub


    ''' <summary>
    ''' Commando: Administracion de Discos
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MenuAyudaAdministracionDeDiscosCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        Using mc As New WpfMenuAyuda(Me)
            ' Unlike the previous item, this one wraps its shared call in a WpfMenuAyuda instance
            ' that is disposed afterwards.
            WpfMenuAyuda.WpfAyudaAdministracionDeDiscos()
        End Using

    End Sub

    Private Sub MenuAyudaVisorDeEventosCmd_Executed(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        WpfMenuAyuda.WpfAyudaVisorDeEventos()
    End Sub


    Private Sub MenuAyudaWindowsPowerShellCmd(sender As Object, e As np_Input.ExecutedRoutedEventArgs)
        ' Launches PowerShell through a shared WpfMenuAyuda method; the handler name lacks the
        ' _Executed suffix used elsewhere, so any XAML binding must use this exact name.
        WpfMenuAyuda.WpfAyudaWindowsPowerShell()

    End Sub
#End Region 'Menu Ayuda





End Class ' MainWindowMenus
