' Manages the main window's life cycle and its menu commands. When the window is initialized, it
' restores position, size, topmost, the log-file flag, window state and visibility from an
' XML-backed INI file. That file is named after the running module, with one section named after
' this class, and the values are written back to it when the window closes. Menu entries are
' routed-command or click handlers: file commands reset the main control, show its report or close
' the window, tool commands start external utilities or another assembly's name-checking window,
' and help commands go through WpfMenuAyuda. The log-file flag is shared state: the menu item's
' IsChecked is loaded from the INI, copied into ControlPrincipal.SeEscribenFicherosLog when it
' changes, and saved on close.
Imports System.ComponentModel
Imports System.IO
Imports System.Media
Imports System.Net.Mail
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Menus
Imports H_DirectoriosRulesRenameRegEx.Util.Menus
Imports H_FotosComprobarEstandarNombres2024
Imports H_FotosDirectoriosRulesRenameRegEx
Imports Cmd = H_DirectoriosRulesRenameRegEx.Util.CmdAppRoutedCommand
Imports MsgBox = Wpf_Dll_Libreria_2024.UtilWpF.MessageBoxYesNo2024

Partial Public Class MainWindowMenus
    ' __________________________________________________________________________
    ' Actualización 20220506 y ultima revisión
    '
    ' para compilar--> ctrl + mayus + b   
    '


#Region "Propiedades de la clase"

    ''' <summary>
    ''' Key names under which each value is stored in the INI section; LeerDatosVentanaDeIni and
    ''' GuardarDatosVentanaEnIni must use the same constant for each value, or a saved value is
    ''' never read back.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"

    Private Const CADENA_WIN_TOP As String = "Top"

    Private Const CADENA_WIN_WIDTH As String = "Width"

    Private Const CADENA_WIN_HEIGHT As String = "Height"

    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"

    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    ''' <summary>
    ''' The stored key text is "WindowsVisibility", which differs from the constant's name; changing
    ''' the string would leave previously saved visibility values unread.
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Key for the Tools menu flag that decides whether ControlPrincipal writes log files.
    ''' </summary>
    Private Const CADENA_SE_ESCRIBEN_FICHEROS_LOG As String = "SeEscribenFicherosLog"

    ''' <summary>
    ''' Default geometry, used both when a key is missing on read and when RestoreBounds holds
    ''' infinite values on save; sizes are WPF device-independent units.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20

    Private Const VALOR_WIN_TOP As Integer = 20

    Private Const VALOR_WIN_WIDTH As Integer = 770

    Private Const VALOR_WIN_HEIGHT As Integer = 750

#End Region


#Region "Constructor de la clase"

#End Region


#Region "Eventos Window"

    ''' <summary>
    ''' Initialized is raised at the end of InitializeComponent, so the INI values are applied after
    ''' the XAML elements such as MenuHerramientasGenerarLog exist but before the window is shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(
                        ByVal sender As Object,
                        ByVal e As EventArgs) _
                            Handles Me.Initialized
        Me.InicializacionCamposFormulario()
        Me.LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Every path that closes the window, including the File &gt; Close command and the main
    ''' control's close button, ends here, so the settings are saved on each close.
    ''' </summary>
    Private Sub MainWindow_Closing(
                        ByVal sender As Object,
                        ByVal e As System.ComponentModel.CancelEventArgs) _
                            Handles Me.Closing
        Me.GuardarDatosVentanaEnIni()
    End Sub

#End Region


#Region "Metodos y Funciones Key de Conrol de Usuario"

    Private Sub InicializacionCamposFormulario()

    End Sub

    ''' <summary>
    ''' Reads the saved window settings and applies them to this window; any failure is logged and
    ''' rethrown as InvalidOperationException, which propagates out of MainWindow_Initialized.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        Try
            ' Leer los datos del fichero INI
            Dim nombreFicheroIni As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' Module.Name is the file name of the running module, for example "App.exe" gives INI
            ' file name "App"; DeclaringType.Name gives the section "MainWindowMenus", the same
            ' pair GuardarDatosVentanaEnIni uses.
            Dim nombreSeccionIni As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' The Using block disposes the INI object even when a read throws, before the Catch
            ' builds its message.
            Using objIni As IIniFile = New IniFileXml(nombreFicheroIni)

                ' Si no hay datos de Left en el Ini, el valor por defecto '20' si es la primera vez 
                If objIni.GetDouble(nombreSeccionIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso WindowStartupLocation <> WindowStartupLocation.CenterScreen Then
                    ' Position is restored only when the stored Left is above zero and the window
                    ' is not set to centre on screen; on a first run the default 20 passes the
                    ' test, while a stored Left of -1500 (a monitor to the left of the primary)
                    ' skips both Left and Top, leaving the XAML start position.
                    Me.Left = objIni.GetDouble(nombreSeccionIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = objIni.GetDouble(nombreSeccionIni, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If

                ' Width and Height are always applied, whatever WindowStartupLocation is.
                Me.Width = objIni.GetDouble(nombreSeccionIni, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = objIni.GetDouble(nombreSeccionIni, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = objIni.GetBoolean(nombreSeccionIni, CADENA_WIN_TOP_MOST, False)
                ' Setting IsChecked raises the menu item's Checked or Unchecked event when the
                ' value changes; the _Checked and _Unchecked handlers below copy the flag into
                ' ControlPrincipal.
                Me.MenuHerramientasGenerarLog.IsChecked = objIni.GetBoolean(nombreSeccionIni, CADENA_SE_ESCRIBEN_FICHEROS_LOG, False)

                'MUY IMPORTANTE   ... Esto es muy confuso fijarse
                '     Aqui se lee el estado de la ventana respecto de Maximized/Maximized/Normal
                Me.WindowState = objIni.GetInt32(nombreSeccionIni, CADENA_WIN_WINDOW_STATE, WindowState.Normal)

                ' Estado de la ventana verdadero visible  o no 
                Me.Visibility = objIni.GetInt32(nombreSeccionIni, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)
            End Using

        Catch ex As Exception

#Region "Montar el mensaje de la excepción"

            ' Mensaje de la excepción en local
            Dim msgError As String = String.Empty

            ' Builds a multi-line text with the local time, module, class and method name, and the
            ' exception type and message, ending with "/ Eof"; the same block is repeated in
            ' GuardarDatosVentanaEnIni with a different description line.
            Using StrWriterError As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                StrWriterError.WriteLine("----")
                StrWriterError.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                StrWriterError.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                StrWriterError.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                StrWriterError.WriteLine("----")
                StrWriterError.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    StrWriterError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        StrWriterError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        StrWriterError.WriteLine("GetType: [{0}]", ex.GetType().ToString)
                    End If
                    StrWriterError.WriteLine("Message: [{0}]", ex.Message)
                End If
                StrWriterError.WriteLine("/ Eof")
                StrWriterError.Flush()
                msgError = StrWriterError.ToString()
            End Using

#End Region

#Region "Grabar el mensaje de la excepción en el log de Errores de la aplicación "
            ' Se escribe en el log general de errores 
            Using objLog As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                ' The message goes to the application's error log before the rethrow, so it is
                ' recorded even if the caller swallows the new exception.
                objLog.WriteEntryError(msgError)
            End Using
#End Region
            ' Si queremos que salga el fallo hay que volver a lanzar la excepción:
            Throw New InvalidOperationException(msgError, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the window settings into the same file and section LeerDatosVentanaDeIni reads; like
    ''' the reader it logs any failure and rethrows it wrapped in InvalidOperationException with the
    ''' original as InnerException.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            ' Los datos en el fichero INI
            Dim nombreFicheroIni As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccionIni As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using objIni As IIniFile = New IniFileXml(nombreFicheroIni)

                ' In Normal state the live Left/Top/Width/Height are the bounds to keep; when
                ' maximized or minimized those describe the current state, so RestoreBounds (the
                ' normal-state rectangle) is saved instead.
                If Me.WindowState = WindowState.Normal Then
                    objIni.WriteValue(nombreSeccionIni, CADENA_WIN_LEFT, Me.Left)
                    objIni.WriteValue(nombreSeccionIni, CADENA_WIN_TOP, Me.Top)
                    objIni.WriteValue(nombreSeccionIni, CADENA_WIN_WIDTH, Me.Width)
                    objIni.WriteValue(nombreSeccionIni, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds can be Rect.Empty, whose Left and Top are positive infinity
                    ' and whose Width and Height are negative infinity; each coordinate is checked
                    ' for both and replaced by its default, for example 20, 20, 770, 750.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        objIni.WriteValue(nombreSeccionIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        objIni.WriteValue(nombreSeccionIni, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        objIni.WriteValue(nombreSeccionIni, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        objIni.WriteValue(nombreSeccionIni, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        objIni.WriteValue(nombreSeccionIni, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        objIni.WriteValue(nombreSeccionIni, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        objIni.WriteValue(nombreSeccionIni, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        objIni.WriteValue(nombreSeccionIni, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                ' Topmost and the log flag are saved in every window state, unlike the geometry,
                ' which depends on the branch above.
                objIni.WriteValue(nombreSeccionIni, CADENA_WIN_TOP_MOST, Me.Topmost)
                objIni.WriteValue(nombreSeccionIni, CADENA_SE_ESCRIBEN_FICHEROS_LOG, Me.MenuHerramientasGenerarLog.IsChecked)
                '
                ' Se guarda en el fichero de Ini, el Estado de la ventana, 'Maximizada/Maximizada/Normal Y el estado Visible o No 
                objIni.WriteValue(nombreSeccionIni, CADENA_WIN_WINDOW_STATE, CInt(If(Me.WindowState = WindowState.Minimized, WindowState.Normal, Me.WindowState)))
                ' WindowState and Visibility are stored as their integer enum values. For
                ' WindowState, Normal is 0, Minimized is 1 and Maximized is 2. A window closed
                ' while minimized is stored as 0, so it opens Normal next time.
                objIni.WriteValue(nombreSeccionIni, CADENA_WIN_WINDOW_VISIBILITY, CInt(Me.Visibility))
                objIni.Flush()

            End Using
        Catch ex As Exception

#Region "Montar el mensaje de la excepción"

            ' Mensaje de la excepción en local
            Dim msgError As String = String.Empty

            Using StrWriterError As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                StrWriterError.WriteLine("----")
                StrWriterError.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                StrWriterError.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                StrWriterError.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                StrWriterError.WriteLine("----")
                StrWriterError.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    StrWriterError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        StrWriterError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        StrWriterError.WriteLine("GetType: [{0}]", ex.GetType().ToString)
                    End If
                    StrWriterError.WriteLine("Message: [{0}]", ex.Message)
                End If
                StrWriterError.WriteLine("/ Eof")
                StrWriterError.Flush()
                msgError = StrWriterError.ToString()
            End Using

#End Region

#Region "Grabar el mensaje de la excepción en el log de Errores de la aplicación "
            ' Se escribe en el log general de errores 
            Using objLog As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                objLog.WriteEntryError(msgError)
            End Using
#End Region
            ' Si queremos que salga el fallo hay que volver a lanzar la excepción:
            Throw New InvalidOperationException(msgError, ex)
        End Try

    End Sub

    Private Function TextoParaStatusBar() As String
        Dim result As String = String.Empty
        Using query As New StatusBarTextoCopyrightGALVAREL
            query.ExecuteTrabajo()
            result = query.GetTextoCopyright
        End Using
        Return result
    End Function

#End Region


#Region "Constructor de la clase"

    ''' <summary>
    ''' InitializeComponent must run first: it builds the named elements that the Initialized
    ''' handler and the command handlers use.
    ''' </summary>
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub

#End Region


#Region "Manejadores de eventos de comandos control de las key's de la UC_Key's_Control"


#End Region


#Region "Manejadores-Eventos de comandos del menú CAN execute"

    ' Métodos de acción para comprobar si el comando puede ser lanzado: 
    '       CanExecute
    '       PreviewCanExecute
    ' Hay un par de métodos uno en TUNEL llamado ...Preview...CanExecue
    '    y otro en BURBUJA llamado ....CanExecute

    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Returning True and marking the event handled enables the command unconditionally and
        ' stops the CanExecute query from routing further up the tree.
        e.CanExecute = True
        e.Handled = True
    End Sub
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Enabled unconditionally, the same as OpcionMenuSiempreSeEjecutaCmd_CanExecute.
        e.CanExecute = True
        e.Handled = True
    End Sub
    Private Sub OpcionMenuTieneQueHaberTextoSeleccionadoCmd_CanExecute(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Also enabled unconditionally; none of the three handlers looks at the text boxes.
        e.CanExecute = True
        e.Handled = True

    End Sub

#End Region


#Region "Manejadores-Eventos de comandos del menú Executed "


    ' Métodos de acción para ejecutar el comando 
    '       Executed 
    '       PreviewExecuted

#Region "Menu  de Archivo, pestaña ARCHIVO"

#Region "Menu Archivo >> Nuevo"

    ' Reload
    Private Sub MenuFicheroNewCmd_Executed(
                ByVal sender As Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' File > New resets the main control through ZClear without saving or asking first.
        Me.ControlPrincipal.ZClear()

        e.Handled = True

    End Sub

#End Region


#Region "Menu Archivo >> Imprimir"

    Private Sub MenuFicheroPrintCmd_Executed(
                ByVal sender As Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' As in 002 and 004: the report box's text is shown in Notepad; an empty box shows nothing.
        Dim textoInforme As String = Me.ControlPrincipal.ControlTextBoxInformesDelProceso.ZTextoInformes
        ' IsNullOrWhiteSpace treats a report of only spaces or line breaks as empty, so Notepad is
        ' not opened for it.
        If Not String.IsNullOrWhiteSpace(textoInforme) Then Lanzar.WpfLanzarNotepad.MostarTextoToNotePad(textoInforme)
        e.Handled = True

    End Sub

    Private Sub MenuFicheroClose_Executed(
                ByVal sender As Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Close raises Closing, so the window settings are written to the INI before the window
        ' goes away.
        Me.Close()

        e.Handled = True

    End Sub


#End Region

#Region "Menu Archivo >> Finalizar"

    Private Sub ControlPrincipal_ZBotonClosePulsado(
                ByVal sender As System.Object,
                ByVal e As System.Windows.RoutedEventArgs) _
                    Handles ControlPrincipal.ZBotonClosePulsado

        ' Handles the close button raised by the main control itself; it ends in the same Close
        ' path, and so in the same INI save, as File > Close.
        Me.Close()

        e.Handled = True

    End Sub

#End Region

#End Region

#Region "Menu  de Ventana"
#Region "Menu  de Ventana -> Ventana siempre visible"

    Private Sub MenuVentanaSiempreVisibleCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Activar o desactivar que siempre queden por delante del resto de ventanas. 
        Me.Topmost = Me.MenuVentanaSiempreVisible.IsChecked

        e.Handled = True

    End Sub

#End Region
#End Region


#Region "Menu  de Edición"

#Region "Menu  de Edición -> Deshacer"

    ''' <summary>
    ''' The Undo command, like every Edit command in this window, only plays the system beep and
    ''' marks the command handled.
    ''' </summary>
    Private Sub MenuEdicionUndoCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)


        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Redo beeps in the same way as Undo.
    ''' </summary>
    Private Sub MenuEdicionRedoCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub


#End Region

#Region "Menu  de Edición -> Cortar"

    ''' <summary>
    ''' Cut only beeps.
    ''' </summary>
    Private Sub MenuEdicionCutCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Copy only beeps.
    ''' </summary>
    Private Sub MenuEdicionCopyCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub
    ''' <summary>
    ''' Copy All only beeps.
    ''' </summary>
    Private Sub MenuEdicionCopyAllCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Select All only beeps.
    ''' </summary>
    Private Sub MenuEdicionSelectAllCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Clearing the selection only beeps.
    ''' </summary>
    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Paste only beeps.
    ''' </summary>
    Private Sub MenuEdicionPasteCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Delete only beeps.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(
                        ByVal sender As System.Object,
                        ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' https://www.blueroomsoftware.com/iui/code/modern/speech/howPlaySound.aspx
        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub

    ''' <summary>
    ''' The web-search command also only beeps.
    ''' </summary>
    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(
                        ByVal sender As System.Object,
                        ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' https://www.blueroomsoftware.com/iui/code/modern/speech/howPlaySound.aspx
        SystemSounds.Beep.Play()

        e.Handled = True

    End Sub

#End Region

#End Region


#Region "Menu  de Herramientas"

#Region "Menu  de Herramientas -> Calculadora"

    Private Sub MenuHerramientasCalculadoraCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' The calculator, Notepad and browser entries each delegate to a shared member of
        ' WpfMenuMisHerramientas that starts the tool.
        WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()

        e.Handled = True

    End Sub
#End Region
#Region "Menu  de Herramientas -> Notepad"

    Private Sub MenuHerramientasNotepadCmd_Executed(
                       ByVal sender As System.Object,
                       ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Delegates to WpfMenuMisHerramientas to open Notepad.
        WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()

        e.Handled = True

    End Sub
#End Region
#Region "Menu  de Herramientas -> Lanzar Navegador"

    Private Sub MenuHerramientasNavegadorCmd_Executed(
                        ByVal sender As System.Object,
                        ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Delegates to WpfMenuMisHerramientas to open the web browser.
        WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()

        e.Handled = True

    End Sub
#End Region
#Region "Menu  de Herramientas -> Opciones"

    Private Sub MenuHerramientasOpcionesCmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' ----------------------------------
        ' Para configurar las opciones da la aplicación
        Dim popup As New WindowHerramientasOpcionesNoHayOpciones()
        ' ShowDialog blocks this handler until the options window is dismissed; the Close call
        ' follows it.
        popup.ShowDialog()
        popup.Close()

        e.Handled = True

    End Sub
#End Region
#Region "Menu  de Herramientas -> Se escriben ficheros de LOG"

    Private Sub MenuHerramientasEscribirLog_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' The Executed handler and the Checked/Unchecked handlers all copy the same IsChecked
        ' value, so if more than one runs for a single click, the result is the same.
        Me.ControlPrincipal.SeEscribenFicherosLog = Me.MenuHerramientasGenerarLog.IsChecked

        e.Handled = True

    End Sub


    Private Sub MenuHerramientasGenerarLog_Checked(
        sender As Object,
        e As System.Windows.RoutedEventArgs)


        ' Also runs when LeerDatosVentanaDeIni sets IsChecked to True at start-up, which is how a
        ' saved log setting reaches ControlPrincipal.
        Me.ControlPrincipal.SeEscribenFicherosLog = Me.MenuHerramientasGenerarLog.IsChecked

        e.Handled = True
    End Sub

    Private Sub MenuHerramientasGenerarLog_Unchecked(
        sender As Object,
        e As System.Windows.RoutedEventArgs)

        ' Runs when the item becomes unchecked, setting the flag to False.
        Me.ControlPrincipal.SeEscribenFicherosLog = Me.MenuHerramientasGenerarLog.IsChecked

        e.Handled = True
    End Sub


#End Region
#Region "Menu  de Herramientas -> Exportar Datos"


    ''' <summary>
    ''' Window from the H_FotosComprobarEstandarNombres2024 assembly that has the same class name as
    ''' this one; it is created on demand and set back to Nothing after each use, so every command
    ''' shows a fresh instance.
    ''' </summary>
    Private WithEvents ObjWindows As H_FotosComprobarEstandarNombres2024.MainWindowMenus

    Private Sub RCMenuHerramientasComprobarNombresDIFICmd_Executed(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The Catch only does a bare Throw, which keeps the original stack trace, so any exception
        ' from creating or showing the window still reaches the caller.
        Try
            ' VS 2022
            '   - Con el botón derecho -propiedades del proyecto H_FotosComprabarEstandarNombres - construir marcar global desprotegido
            '           +  unsafe https://stackoverflow.com/questions/26891292/how-to-enable-unsafe-code-compilation-with-visual-studio-2013-professional
            '                   Se activa el código 'global marcado como no seguro
            '   - Con el botón derecho -Propiedades del proyecto H_FotosComprabarEstandarNombres -> Referencias -> Asociar Las Dlls: Wpf_Dll_Libreria_2024  ,  Wpf_Dll_Infraestructura2024
            If ObjWindows Is Nothing Then
                ObjWindows = New H_FotosComprobarEstandarNombres2024.MainWindowMenus
            End If
            ' The folder chosen in the main control is passed to the other window before it is
            ' shown; the CanExecute handler below keeps this command disabled while that text is
            ' empty.
            ObjWindows.ControlOpenFolderTexto = Me.ControlPrincipal.ControlOpenFolder.ZText
            ObjWindows.ShowDialog()
            ObjWindows.Close()
            ObjWindows = Nothing

        Catch ex As System.Exception
            ' Cuando no existe el fichero ControlPrincipal.ControlOpenFolder.ZText sale una excepcion del tipo  
            '   [System.ArgumentNullException], 
            '   no siempre, pero incopenso 
            ' Vamos a comprobarlo
            Throw
        End Try

    End Sub
    ' Comprueba si se puede ejecutar el comando de  Exportar Datos

    Private Sub RCMenuHerramientasComprobarNombresDIFICmd_CanExecute(
                            ByVal sender As System.Object,
                            ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' OrElse short-circuits, so ControlOpenFolder is only read when ControlPrincipal exists,
        ' and ZText only when ControlOpenFolder exists; for example, ZText "" disables the command
        ' and a folder path enables it.
        If Me.ControlPrincipal Is Nothing OrElse
               Me.ControlPrincipal.ControlOpenFolder Is Nothing OrElse
               Me.ControlPrincipal.ControlOpenFolder.ZText.Length = 0 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True

    End Sub

#End Region

#End Region

#Region "Menu  de Musica"

#Region "Menu  de MUSICA -> Kamakawiwo"

    Private Sub MenuMusicaKamakawiwo_Click(
                                  ByVal sender As System.Object,
                                  ByVal e As System.Windows.RoutedEventArgs)

        ' UseShellExecute = True lets the shell open the video page with the default browser; any
        ' exception is caught and dropped, so a failure to open it shows nothing.
        Try
            ' Desde VB.Net, el siguiente proceso mirara si existe un "Registration" asociado con el youtube.
            ' 
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=V1bFr2SWP1I") With {.UseShellExecute = True})

        Catch ex As Exception
            ' No pasa nada
        End Try

    End Sub

#End Region

#Region "Menu  de MUSICA -> Eric Clapton"

    Private Sub MenuMusicaEricClapton_Click(
                                  ByVal sender As System.Object,
                                  ByVal e As System.Windows.RoutedEventArgs)
        ' Same pattern as the previous music entry: the shell opens a video page and errors are
        ' ignored.
        Try
            ' Desde VB.Net, el siguiente proceso mirara si existe un "Registration" asociado con el youtube.
            ' 
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=zWI4-uLCosU") With {.UseShellExecute = True})

        Catch ex As Exception
            ' No pasa nada
        End Try
    End Sub

#End Region

    Private Sub MenuMusicaCatStevensFatherAndSon_Click(
                          ByVal sender As System.Object,
                          ByVal e As System.Windows.RoutedEventArgs)
        ' Same pattern: the page opens through the shell and any exception is swallowed.
        Try
            ' Desde VB.Net, el siguiente proceso mirara si existe un "Registration" asociado con el youtube.
            ' 
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=4vHyzGslkWM") With {.UseShellExecute = True})

        Catch ex As Exception
            ' No pasa nada
        End Try
    End Sub

    Private Sub MenuMusicaAdele_Click(
                  ByVal sender As System.Object,
                  ByVal e As System.Windows.RoutedEventArgs)
        ' Same pattern as the other music entries, with errors ignored.
        Try
            ' Desde VB.Net, el siguiente proceso mirara si existe un "Registration" asociado con el youtube.
            ' 
            Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=fh3gQsNXMQU") With {.UseShellExecute = True})

        Catch ex As Exception
            ' No pasa nada
        End Try
    End Sub
#End Region


#Region "Menú >  Ayuda"

    ''' <summary>
    ''' Each help action that takes an instance creates WpfMenuAyuda with this window and disposes
    ''' it as the Using block ends.
    ''' </summary>
    Private Sub MenuAyudaContenidosCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Abrir una instacia del objeto de ayuda
        '   y una vez finalizadas todas sus operaciones, liberalo de la memoria de Windows
        Using ayuda As New WpfMenuAyuda(Me)
            ayuda.AccionMenuAyudaContenidos()
        End Using

    End Sub

    ''' <summary>
    ''' The Wikipedia entry calls a shared member of WpfMenuAyuda while the Using block keeps an
    ''' instance alive.
    ''' </summary>
    Private Sub MenuAyudaWikipediaPaginaInicioCmd_Executed(
        ByVal sender As System.Object,
        ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Menu  de Ayuda ->  Sitio web de Wikipedia": 
        '       https://es.wikipedia.org/wiki/Wikipedia:P%C3%A1gina_principal
        '   Wikipedia:Página principal - Wikipedia, la enciclopedia libre
        Using _
            Ayuda  As _
                New WpfMenuAyuda(Me)

            WpfMenuAyuda.AccionMenuAyudaWikypedia()
        End Using

    End Sub


    ''' <summary>
    ''' The licence action runs on a WpfMenuAyuda instance that is disposed afterwards.
    ''' </summary>
    Private Sub MenuAyudaLicenciaCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Utilizar una instacia del objeto de ayuda
        '   y una vez finalizadas todas sus operaciones, liberalo de la memoria e Windows
        Using ayuda As New WpfMenuAyuda(Me)
            ayuda.AccionMenuAyudaLicencia()
        End Using

    End Sub

    ''' <summary>
    ''' Technical support is likewise an instance call inside a Using block.
    ''' </summary>
    Private Sub MenuAyudaSoporteTecnicoCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Utilizar una instacia del objeto de ayuda
        '   y una vez finalizadas todas sus operaciones, liberalo de la memoria e Windows
        Using ayuda As New WpfMenuAyuda(Me)
            ayuda.AccionMenuAyudaSoporteTecnico()
        End Using

    End Sub

    ''' <summary>
    ''' The About dialog is also shown through a disposable WpfMenuAyuda instance.
    ''' </summary>
    Private Sub MenuAyudaAcercaDeCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Utilizar una instacia del objeto de ayuda
        '   y una vez finalizadas todas sus operaciones, liberalo de la memoria e Windows
        Using ayuda As New WpfMenuAyuda(Me)
            ayuda.AccionMenuAyudaAcercaDe()
        End Using

    End Sub

    Private Sub MenuAyudaInformarErrorCmd_Executed(
            ByVal sender As System.Object,
            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Menu  de Ayuda ->  Enviar comentarios -> Informar de un error: (crear un mensaje de correo electrónico en blanco)
        Using _
            Ayuda  As _
                New WpfMenuAyuda(Me)

            ' Calls the shared AccionMenuAyudaInformarError, the same member the suggestion entry
            ' below uses.
            WpfMenuAyuda.AccionMenuAyudaInformarError()
        End Using

    End Sub

    Private Sub MenuAyudaProporcionarSugerenciaCmd_Executed(
            ByVal sender As System.Object,
            ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Menu  de Ayuda ->  Enviar comentarios -> Proporcionar una sugerencia: (crear un mensaje de correo electrónico en blanco)
        Using _
            Ayuda  As _
                New WpfMenuAyuda(Me)

            ' The suggestion entry runs AccionMenuAyudaInformarError, so both feedback items lead
            ' to the same action.
            WpfMenuAyuda.AccionMenuAyudaInformarError()
        End Using

    End Sub

    ''' <summary>
    ''' The system-tool entries from here to the end call shared members of WpfMenuAyuda directly,
    ''' without creating an instance.
    ''' </summary>
    Private Sub MenuAyudaInformacionSistemaWinInstaladoCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' The same member is also called by MenuAyudaInformacionDeWindowsCmd_Executed, so the two
        ' menu entries open the same tool.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()

    End Sub

    Private Sub MenuAyudaInformacionSistemaDxDiagCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Starts the DirectX diagnostic tool through a shared member of WpfMenuAyuda.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaDiagnosticoDirectX()
    End Sub
    Private Sub MenuAyudaMonitorDeRecursosCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Starts the Resource Monitor through a shared member of WpfMenuAyuda.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaMonitorDeRecursos()
    End Sub

    Private Sub MenuAyudaMonitorDeRendimientoCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Starts the Performance Monitor through a shared member of WpfMenuAyuda.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaMonitorDeRendimiento()
    End Sub
    Private Sub MenuAyudaPanelDeControlCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Opens the Control Panel through a shared member of WpfMenuAyuda.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaPanelDeControl()
    End Sub

    Private Sub MenuAyudaSimboloDelSistemaCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Opens a command prompt through a shared member of WpfMenuAyuda.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaSimboloDelSistema()
    End Sub

    Private Sub MenuAyudaVersionWindowsCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Shows the Windows version through a shared member of WpfMenuAyuda.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaVersionWindows()
    End Sub


    Private Sub MenuAyudaInformacionDeWindowsCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Same call as MenuAyudaInformacionSistemaWinInstaladoCmd_Executed.
        WpfMenuAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()

    End Sub

    Private Sub MenuAyudaAdministracionDeEquiposCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Opens Computer Management through a shared member of WpfMenuAyuda.
        WpfMenuAyuda.WpfAyudaAdministracionDeEquipos()

    End Sub

    Private Sub MenuAyudaAdministracionDeDiscosCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' An instance is created and disposed here, but the action itself is a shared call on the
        ' type.
        Using objAyuda As New WpfMenuAyuda(Me)
            WpfMenuAyuda.WpfAyudaAdministracionDeDiscos()
        End Using

    End Sub

    Private Sub MenuAyudaVisorDeEventosCmd_Executed(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' https://mcpmag.com/articles/2016/10/31/event-viewer-on-server-2016.aspx 
        WpfMenuAyuda.WpfAyudaVisorDeEventos()

    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this name has no _Executed suffix; it is referenced by that exact
    ''' name, so renaming it means updating wherever the handler is attached.
    ''' </summary>
    Private Sub MenuAyudaWindowsPowerShellCmd(
                ByVal sender As System.Object,
                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        WpfMenuAyuda.WpfAyudaWindowsPowerShell()
    End Sub

#End Region

#End Region

End Class
