Imports System.ComponentModel

''' <summary>
''' Help window that shows the application description in a read-only TextBox. The user can change
''' the font size with the slider (8 to 32, in whole steps). Position, size, Topmost, WindowState,
''' Visibility and font size are stored under a section named after this class and restored the next
''' time the window is opened.
''' </summary>
Public Class WindowAyudaContenidos

    '--- constantes de 'INI'

    ''' <summary>
    ''' texto para darle valor. Este valor ('Left') se usa para parametrizar la propiedad [Left] de la ventana.
    ''' es la posición en pixeles relativa al Monitor de la posición de la ventana.
    ''' 
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"


    ''' <summary>
    ''' texto Para darle valor. Este valor ('Top') se usa para parametrizar la propiedad [Top] de la ventana.
    ''' es la posición en pixeles relativa al Monitor de la posición de la ventana.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"


    ''' <summary>
    ''' texto Para darle valor. Este valor ('Width') se usa para parametrizar la propiedad [Width] de la ventana.
    ''' es el ancho de la ventana
    ''' </summary>
    Private Const CADENA_WIN_WIDTH As String = "Width"


    ''' <summary>
    ''' texto Para darle valor. Este valor ('Height') se usa para parametrizar la propiedad [Height] de la ventana.
    ''' es el alto de la ventana
    ''' </summary>
    Private Const CADENA_WIN_HEIGHT As String = "Height"


    ''' <summary>
    ''' texto Para darle valor. Este valor 'TopMost' se usa para parametrizar la propiedad [TopMost] de la ventana.
    ''' es si la ventana esta en plano superior o no( que siempre esté por delante de otras ventanas del sistema).
    ''' </summary>
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"


    ''' <summary>
    ''' texto Para darle valor. Este valor 'WindowState' se usa para parametrizar la propiedad [WindowState] de la ventana.
    ''' es si el estado de la ventana.
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"


    ''' <summary>
    ''' texto Para darle valor. Este valor 'WindowsVisibility' se usa para parametrizar la propiedad [Visibility] de la ventana.
    ''' es si la visibilidad de la ventana.
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' texto Para darle valor. Este valor 'SliderFontSize' se usa para parametrizar el valor del [Slider] de control de TamañoDeLaFuente de la ventana.
    ''' es el tamaño de la fuente del texto de la ventana.
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_TAMAÑOFUENTE As String = "SliderFontSize"



    ''' <summary>
    ''' Valor superior (izquierda) de la ventana dentro del monitor.
    ''' Es un valor de referencia para el caso que no exista entrada en el fichero '.ini'
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20

    ''' <summary>
    ''' Valor inferior (arriba) de la ventana dentro del monitor.
    ''' Es un valor de referencia para el caso que no exista entrada en el fichero '.ini'
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20

    ''' <summary>
    ''' Valor superior (izquierda) del ancho de la ventana dentro del monitor.
    ''' Es un valor de referencia para el caso que no exista entrada en el fichero '.ini'
    ''' </summary>
    Private Const VALOR_WIN_WIDTH As Integer = 460

    ''' <summary>
    ''' Valor superior (izquierda) del alto de la ventana dentro del monitor.
    ''' Es un valor de referencia para el caso que no exista entrada en el fichero '.ini'
    ''' </summary>
    Private Const VALOR_WIN_HEIGHT As Integer = 460


    ''' <summary>
    ''' busca leer los datos de posicion de la ventana en el fichero de 'INI'
    '''    http://stackoverflow.com/questions/2894590/get-name-of-current-function
    ''' </summary>

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized

        ' inicializacion de los campos del formulario
        InicializacionCamposFormulario()


        ' acciones a realizar
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Escape, the Cerrar button and the right-click all end in Close(), so this save runs on every
    ''' one of those closing paths.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        GuardarDatosVentanaEnIni()
    End Sub


    ''' <summary>
    ''' ontxase el texto en el textBoxContenidos
    ''' </summary>
    Private Sub InicializacionCamposFormulario()
        ' This runs from Initialized, before the INI values are read. The TextBox is read-only, so
        ' this is the only place its text is set.
        Me.textBoxContenidos.Text = Util.Menus.TextoDescripcionAplicacion.GetDescripcion()
    End Sub


    ''' <summary>
    ''' busca leer los datos de posicion de la ventana en el fichero de 'INI'
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        ' Any failure here is logged and rethrown. Because this runs from Initialized, the
        ' exception surfaces while the window is being constructed.
        Try

            '---
            Dim sNombreModuloEnCurso As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' The module file name without its extension names the store, so every window in this
            ' module shares one file (e.g. module App.dll gives App). The class name is the
            ' section, which keeps this window's keys apart from other windows in that file.
            Dim sNombreClaseEnCurso As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name


            ' Using disposes the store when reading ends, even if a Get call throws.
            Using lIni As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(sNombreModuloEnCurso)

                '-----------
                ' carga de datos de tamaño y posicion de la ventana

                If lIni.GetDouble(sNombreClaseEnCurso, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0.0 AndAlso
                            MyBase.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner Then

                    ' Position is restored only when the stored Left is above 0 and the window is
                    ' not set to centre on its owner. A Left of 0 or below keeps the default
                    ' placement, and Top is never restored without Left. With no stored key the
                    ' default 20 applies, so the first run opens at 20,20.
                    MyBase.Left = lIni.GetDouble(sNombreClaseEnCurso, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    MyBase.Top = lIni.GetDouble(sNombreClaseEnCurso, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If

                ' Size is always restored, whatever happened with the position. The 460 defaults
                ' match the XAML Width and Height.
                MyBase.Width = lIni.GetDouble(sNombreClaseEnCurso, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                MyBase.Height = lIni.GetDouble(sNombreClaseEnCurso, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                MyBase.Topmost = lIni.GetBoolean(sNombreClaseEnCurso, CADENA_WIN_TOP_MOST, False)
                ' The state is stored as the integer of the enum: 0 Normal, 1 Minimized, 2
                ' Maximized. A window closed while minimized is saved as Normal, so it reopens normal.
                MyBase.WindowState = lIni.GetInt32(sNombreClaseEnCurso, CADENA_WIN_WINDOW_STATE, System.Windows.WindowState.Normal)
                ' A stored 0 maps to Visibility.Visible, which is also the default when the key is
                ' missing.
                MyBase.Visibility = CType(lIni.GetInt32(sNombreClaseEnCurso, CADENA_WIN_WINDOW_VISIBILITY, System.Windows.Visibility.Visible), System.Windows.Visibility)

                '---- leer el tamaño de la fuente. Por defecto 10
                Me.sliderFontSize.Value = lIni.GetInt32(sNombreClaseEnCurso, CADENA_WIN_WINDOW_TAMAÑOFUENTE, 10)


            End Using

        Catch ex As Exception

            ' The message holds a separator, the local time, module > class > method, a context
            ' line, then the exception type and message.
            Dim mensajeError As String = ""
            Using swMensajeError As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                swMensajeError.WriteLine("----")

                swMensajeError.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                swMensajeError.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                swMensajeError.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")

                swMensajeError.WriteLine("----")
                swMensajeError.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    swMensajeError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        swMensajeError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        swMensajeError.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If

                    swMensajeError.WriteLine("Message: [{0}]", ex.Message)

                End If
                swMensajeError.WriteLine("/ Eof")

                swMensajeError.Flush()

                mensajeError = swMensajeError.ToString()

            End Using
            ' The entry is logged before the rethrow, so the details are kept even if the caller
            ' swallows the exception.
            Using lLog As Dll_Infraestructura2024.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                lLog.WriteEntryError(mensajeError, "D:\NET\Definitivos2024\H_Fotos\H_FotosFileDateModificador2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaContenidos.xaml.vb")
            End Using
            ' The original exception travels as InnerException.
            Throw New InvalidOperationException(mensajeError, ex)

        End Try



    End Sub

    ''' <summary>
    ''' graba los datos de la ventana al fichero de 'INI'
    '''   # http://stackoverflow.com/questions/2894590/get-name-of-current-function
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        ' This runs from Closing. If it throws, the exception leaves the Closing handler and
        ' reaches whoever called Close().
        Try

            '---
            Dim sNombreModuloEnCurso As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim sNombreClaseEnCurso As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using lIni As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(sNombreModuloEnCurso)


                '-----------
                ' anotar en el fichero Ini la posicion y tamaño de la ventana
                If MyBase.WindowState = System.Windows.WindowState.Normal Then

                    ' Only in Normal state do Left, Top, Width and Height hold the real window
                    ' bounds.
                    lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_LEFT, MyBase.Left)
                    lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_TOP, MyBase.Top)
                    lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_WIDTH, MyBase.Width)
                    lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_HEIGHT, MyBase.Height)

                Else
                    ' uso de la propiedad [Window.RestoreBounds] 
                    ' porque si la ventana no esta en modo ventana normal,
                    '      si el estado es maximizada los valores devueltos por Left y Top son -7
                    '      si el estado es minimizada los valores devueltos son -32000
                    ' Si las propiedades [RestoreBounds.Left] o de ancho o alto de la ventana devuelven un valor infinito, 
                    '      lo cambiamos por otro

                    If Double.IsPositiveInfinity(MyBase.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(MyBase.RestoreBounds.Left) Then
                        ' RestoreBounds can be Rect.Empty, whose X and Y are +Infinity and whose
                        ' Width and Height are -Infinity. Each value falls back to its default, so
                        ' no infinity is written and later read back.
                        lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_LEFT, MyBase.RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(MyBase.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(MyBase.RestoreBounds.Top) Then
                        lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_TOP, MyBase.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(MyBase.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(MyBase.RestoreBounds.Width) Then
                        lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_WIDTH, MyBase.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(MyBase.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(MyBase.RestoreBounds.Height) Then
                        lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_HEIGHT, MyBase.RestoreBounds.Height)
                    End If

                End If

                '-----------

                lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_TOP_MOST, MyBase.Topmost)

                ' The enum is written as an integer so that GetInt32 can read it back on the next
                ' load.
                Dim intWindowState As Integer = CInt(MyBase.WindowState)
                If MyBase.WindowState = System.Windows.WindowState.Minimized Then intWindowState = CInt(System.Windows.WindowState.Normal)
                lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_WINDOW_STATE, intWindowState)

                Dim intWindowVisibility As Integer = CInt(MyBase.Visibility)
                lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_WINDOW_VISIBILITY, intWindowVisibility)

                ' The slider snaps to whole ticks, so rounding only strips floating noise (e.g.
                ' 12.0000001 becomes 12). The value is later read back with GetInt32.
                Dim intValorTamañoFuente As Integer = CInt(Math.Round(Me.sliderFontSize.Value, 0))
                lIni.WriteValue(sNombreClaseEnCurso, CADENA_WIN_WINDOW_TAMAÑOFUENTE, intValorTamañoFuente)

                ' Flush is called while the store is still open, after every key has been written.
                lIni.Flush()

            End Using


        Catch ex As Exception

            ' This is the same message layout as the read path, with a context line for writing
            ' instead of reading.
            Dim mensajeError As String = ""
            Using swMensajeError As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                swMensajeError.WriteLine("----")

                swMensajeError.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                swMensajeError.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                swMensajeError.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")

                swMensajeError.WriteLine("----")
                swMensajeError.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    swMensajeError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        swMensajeError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        swMensajeError.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If

                    swMensajeError.WriteLine("Message: [{0}]", ex.Message)

                End If
                swMensajeError.WriteLine("/ Eof")

                swMensajeError.Flush()

                mensajeError = swMensajeError.ToString()

            End Using
            Using lLog As Dll_Infraestructura2024.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2024.Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                lLog.WriteEntryError(mensajeError, "D:\NET\Definitivos2024\H_Fotos\H_FotosFileDateModificador2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaContenidos.xaml.vb")
            End Using
            ' Rethrown with the original as InnerException. The log entry has already been written
            ' at this point.
            Throw New InvalidOperationException(mensajeError, ex)

        End Try


    End Sub


    ''' <summary>
    ''' Obliga a que al pulsar la tecla 'ESC' la ventana se cierre
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' This is raised by the Escape KeyBinding and by the Cerrar button, since both use
        ' ApplicationCommands.Close.
        AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' Obliga a que al pulsar la tecla 'ESC' la ventana se cierre
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' CanExecute is always true, so the Cerrar button is never disabled and Escape always
        ' closes the window.
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Se cierra la ventana
    ''' </summary>
    Private Sub AccionCerrarVentana()
        ' All closing paths funnel here. Close() raises Closing, which saves the window data.
        MyBase.Close()
    End Sub


    ''' <summary>
    ''' texto de ayuda de la ventana
    ''' </summary>
    Protected Friend ReadOnly Property GenerarTextoContenidos As String
        Get
            ' This calls GetDescripcion on each get. It does not read the TextBox, so it reflects
            ' the source text, not what is displayed.
            Return Util.Menus.TextoDescripcionAplicacion.GetDescripcion()
        End Get
    End Property


    ''' <summary>
    ''' Rutina para mover la ventana de diálog pulsado el botón izquierdo del ratón
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Window_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' DragMove requires the left button to be pressed, so other buttons are filtered out here.
        ' With WindowStyle None there is no title bar, and this is how the window is moved.
        If e.ChangedButton = System.Windows.Input.MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    ''' <summary>
    ''' Rutina para cerrar la ventana de diálog pulsado el botón derecho del ratón encima DE CUALQUIER PARTE de la superficie de la ventana
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Closes without confirmation. The window data is still saved in Closing.
        AccionCerrarVentana()
    End Sub

End Class
