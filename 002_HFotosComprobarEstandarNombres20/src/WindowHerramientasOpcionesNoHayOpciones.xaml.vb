' Restores and saves the placement of a small WPF window between runs. When the window
' initializes, it reads left, top, width, height, topmost, window state and visibility from an
' XML-backed settings store. The store is named after the running module's file and uses a section
' named after this class. When the window closes, it writes the same keys back. Both paths catch
' any failure, build a text report, log it and rethrow it wrapped in InvalidOperationException.
' The window closes through a close command or a right-click, and a left-button press drags it.
Imports System.ComponentModel
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Ensamblado
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Converter
Imports Dll_Infraestructura2024.Util.Command

''' <summary>
''' Only Initialized and Closing are hooked here with Handles; the command and mouse handlers below
''' have no Handles clause, so they run only when the window's markup wires them by name.
''' </summary>
Public Class WindowHerramientasOpcionesNoHayOpciones

#Region "01 Controles Interfaz de Usuario GUI y CODE BEHIND"

    '-------------------------------------------------------------------------------------
    '--
    '-- 01 Controles Interfaz de Usuario GUI y CODE BEHIND
    '--
    '-------------------------------------------------------------------------------------

#Region "Leer datos en el INI"

    '-------------------------------------------------------------------------------------
    '--
    '-- Leer datos ventana del fichero 'INI'
    '--
    '-------------------------------------------------------------------------------------

    '>>->>-[DatosINI]--------------------------------------------
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' These key names are used by both the read and the write path; changing one in only one place
    ''' breaks the round trip, and the window falls back to the defaults below.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Defaults are used when a key is absent on read, and on save when a RestoreBounds component
    ''' is infinite; with no stored data the window opens at 350 by 150 device-independent units.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 350
    Private Const VALOR_WIN_HEIGHT As Integer = 150
    '<<-<<-[DatosINI]--------------------------------------------

    '-------------------------------------------------------------------------------------
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized

        ' Runs before the settings read, so stored values can still override anything it sets on
        ' the window.
        InicializacionCamposFormulario()

        ' Initialized fires before the window is shown, so stored size, position and state apply
        ' before the first layout.
        LeerDatosVentanaDeIni()

    End Sub

    '-------------------------------------------------------------------------------------
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Closing fires while the window still has its final bounds; any exception from the save
        ' leaves this handler.
        GuardarDatosVentanaEnIni()

    End Sub

#End Region

#Region "Inicializaciones"

    ' --------------------------------------------------------------------------------------------------------------
    '
    ' CLASE.CLASE..CLASE.
    '
    ' --------------------------------------------------------------------------------------------------------------

#Region "CLASE.CLASE..CLASE."

#Region "InicializacionCamposFormulario"

    '---------------------------------------------------------------------
    Private Sub InicializacionCamposFormulario()

    End Sub

#End Region

#End Region

    ' --------------------------------------------------------------------------------------------------------------
    '
    ' FUNCION.
    '
    ' --------------------------------------------------------------------------------------------------------------

#Region "FUNCION."

#Region "Leer datos en el INI"

    '-------------------------------------------------------------------------------------
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim nombreFichero As String
            Dim identificadorDeSeccion As String

            ' Module.Name is the file name of the module holding this code, so stripping the
            ' extension gives the store name; every window in the same module shares one store and
            ' differs only by section.
            nombreFichero = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name())
            ' DeclaringType.Name is this class's simple name, so each window type keeps its own
            ' section in the shared store.
            identificadorDeSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' The store is opened for this one read and disposed when the block ends.
            Using iniFile As IIniFile = New IniFileXml(nombreFichero)

                '------------------------------------------------------------------------------------
                'Valores dimensiones
                If iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then
                    ' Position is restored only when the saved Left is positive, as tested just
                    ' above, and the window is not set to center on screen; a saved Left of 0 or
                    ' -8 leaves the startup location from the markup.
                    If Not Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen Then
                        ' Left and Top are restored together, but only Left's sign is checked, so
                        ' a negative Top is still applied.
                        Me.Left = iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If
                End If
                ' Size is restored regardless of startup location or the Left check.
                Me.Width = iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                ' The state and visibility that follow are cast straight from stored integers to
                ' their enums; with no keys both default to 0, which is Normal and Visible.
                Me.Height = iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                'Valor TopMost 
                Me.Topmost = iniFile.GetBoolean(identificadorDeSeccion, CADENA_WIN_TOP_MOST, False)

                'Valor Windows State
                Me.WindowState = CType(iniFile.GetInt32(identificadorDeSeccion, CADENA_WIN_WINDOW_STATE, 0), WindowState)

                'Valor Visibilty
                Me.Visibility = CType(iniFile.GetInt32(identificadorDeSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)
            End Using

        Catch ex As Exception

            ' Builds the report in memory: a separator, local time in the culture's full date
            ' pattern, module > class > method, a fixed description, then the exception type and
            ' message, and an end marker.
            Dim sMensajeError As String
            Using sw As System.IO.StringWriter = New System.IO.StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' GetCurrentMethod runs inside this method's own body, so the report names
                ' LeerDatosVentanaDeIni and this class.
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name(), MethodBase.GetCurrentMethod().DeclaringType.Name(), MethodBase.GetCurrentMethod().Name())
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")

                sw.WriteLine("Mensaje de error del sistema:")

                'Método alternativo recomendado.
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")

                '-------------------------------------------------------
                sw.Flush()
                sMensajeError = sw.ToString()
            End Using

            '>>-------------------------------------------------------------------------------------
            'Copia de salvaguarda del error.
            Using Salva = New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name())
                ' The report is written to the application log with a fixed source path as its
                ' origin, then rethrown with the original exception kept as InnerException.
                Salva.WriteEntryError(sMensajeError, "D:\NET\Definitivos2024\H_Fotos\H_FotosComprobarEstandarNombres2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowHerramientasOpcionesNoHayOpciones.xaml.vb")
            End Using
            '<<-------------------------------------------------------------------------------------

            Throw New InvalidOperationException(sMensajeError, ex)
        End Try

    End Sub

#End Region

#Region "Guardar datos en el INI"

    '-------------------------------------------------------------------------------------
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreFichero As String
            Dim identificadorDeSeccion As String

            ' The store name and section are derived exactly as in the read path, which the round
            ' trip needs.
            nombreFichero = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name())
            identificadorDeSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFile As IIniFile = New IniFileXml(nombreFichero)

                '-----------------------------------------------------------------------------------------------
                '-- Valores claves generales
                'Valores dimensiones
                If (Me.WindowState = WindowState.Normal) Then
                    ' In the Normal state the live Left, Top, Width and Height are the real
                    ' placement and are stored as they are.
                    iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_LEFT, Me.Left)
                    iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_TOP, Me.Top)
                    iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_WIDTH, Me.Width)
                    iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    'Las propiedades ActualWidth y ActualHeight no se inicializan con los valores adecuados en los cambios entre los estados de ventana Minimized a Maximized/Nomal
                    '
                    ' PROBLEMAS DETECTADOS
                    ' Problema 01) En el cambio de la ventana del estado minimizado a maximizado el valor de Left y Top usualmente queda "NaN" sin un valor numérico válido, 
                    ' si esto ocurre no puede grabarse el dato y se produce una excepción en el proceso de grabado a XML. 
                    '
                    ' Solución) Se controla el caso en el que alguna de las coordenadas de inicialización sea "NaN"
                    '

                    '-----------------------------------------------------------------------------------------------
                    ' Valores dimensiones
                    ' Caso cordenada Left
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse
                            Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' When the window is maximized or minimized, RestoreBounds holds its
                        ' normal-state rectangle, so that rectangle is stored instead; an infinite
                        ' component is replaced by its default. For example, an empty rectangle
                        ' has Left +Infinity, which is stored as 20.
                        iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    ' Caso cordenada Top
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse
                            Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    ' Caso Width
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse
                            Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        ' Width and Height follow the same rule: an empty rectangle's Width of
                        ' -Infinity is stored as 350, and its Height as 150.
                        iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    ' Caso Height
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse
                            Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If

                'Valor TopMost 
                iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)

                'Valor Windows State
                Dim miEstadoVentana As Integer
                ' Stored as the enum's integer: 0 Normal, 1 Minimized, 2 Maximized. A window
                ' closed while maximized reopens in that state, with RestoreBounds kept as its
                ' normal size; one closed while minimized is stored as Normal.
                miEstadoVentana = CType(Me.WindowState, Integer)
                ' The read path casts the stored integer straight back to WindowState, so this
                ' substitution is what keeps the window from opening minimized.
                If Me.WindowState = WindowState.Minimized Then miEstadoVentana = CType(WindowState.Normal, Integer)
                iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_WINDOW_STATE, miEstadoVentana)

                'Valor Visibilty
                Dim miEstadoVisible As Integer
                ' Visibility is stored as its integer (0 Visible, 1 Hidden, 2 Collapsed) and read
                ' back by a direct cast, so a window closed while hidden reopens hidden.
                miEstadoVisible = CType(Me.Visibility, Integer)
                iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_WINDOW_VISIBILITY, miEstadoVisible)

                ' Flush is the only explicit persist step, and it is called after all keys have
                ' been written; the read path never calls it.
                iniFile.Flush()
            End Using

        Catch ex As Exception

            ' Same report format as the read path, with a description that names the write.
            Dim sMensajeError As String
            Using sw As System.IO.StringWriter = New System.IO.StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name(), MethodBase.GetCurrentMethod().DeclaringType.Name(), MethodBase.GetCurrentMethod().Name())
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")

                sw.WriteLine("Mensaje de error del sistema:")

                'Método alternativo recomendado.
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")

                '-------------------------------------------------------
                sw.Flush()
                sMensajeError = sw.ToString()
            End Using

            '>>-------------------------------------------------------------------------------------
            'Copia de salvaguarda del error.
            Using Salva = New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name())
                ' Logged, then rethrown; because this runs from the Closing handler, the wrapped
                ' exception leaves that handler.
                Salva.WriteEntryError(sMensajeError, "D:\NET\Definitivos2024\H_Fotos\H_FotosComprobarEstandarNombres2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowHerramientasOpcionesNoHayOpciones.xaml.vb")
            End Using
            '<<-------------------------------------------------------------------------------------

            Throw New InvalidOperationException(sMensajeError, ex)
        End Try

    End Sub

#End Region

#End Region

#Region "EVENTOS"

    ' ---------------------------------------------------------------------------------------------------------
    '
    ' EVENTOS.EVENTOS.EVENTOS .
    '
    ' ---------------------------------------------------------------------------------------------------------

#Region "EVENTOS.EVENTOS.EVENTOS"

#Region "CloseCommandBinding"

    '-------------------------------------------------------------------------------------
    Private Sub CloseCommandBinding_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ' Runs when the close command bound in the markup is executed.
        AccionCerrarVentana()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        ' Always true, so the close command is never disabled for this window.
        e.CanExecute = True
    End Sub

    Private Sub AccionCerrarVentana()
        ' Close raises Closing, which saves the placement before the window goes away.
        Me.Close()
    End Sub

#End Region

    Private Sub Window_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' DragMove must be called while the left button is down, so only a left press starts it;
        ' other buttons do nothing here.
        If e.ChangedButton = MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    Private Sub Window_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        ' A right-click closes the window directly and goes through Closing, just like the command
        ' path.
        AccionCerrarVentana()
    End Sub

#End Region

#End Region

#End Region

#End Region

End Class
