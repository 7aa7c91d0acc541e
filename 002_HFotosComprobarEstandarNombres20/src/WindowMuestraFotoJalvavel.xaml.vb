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
''' Borderless window showing the author's photo. It keeps its position, size, topmost flag, state
''' and visibility in a settings section named after this class, so renaming the class loses them.
''' Double click opens the author's website and right click closes.
''' </summary>
Public Class WindowMuestraFotoJalvavel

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
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    ''' <summary>
    ''' These fallbacks match the XAML Width and Height, so a first run shows the photo window at
    ''' its designed size.
    ''' </summary>
    Private Const VALOR_WIN_WIDTH As Integer = 460 ' VALOR_IMAGEN_ANCHO
    Private Const VALOR_WIN_HEIGHT As Integer = 460 ' VALOR_IMAGEN_ALTO
    '<<-<<-[DatosINI]--------------------------------------------

    '-------------------------------------------------------------------------------------
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized

        ' Loads the photo first. A missing photo file leaves the image empty and does not stop the
        ' settings from being read.
        InicializacionCamposFormulario()

        ' Runs in Initialized, after the XAML values are applied and before the window is shown,
        ' so saved values override the 460 by 460 XAML size. An error here is logged and rethrown,
        ' which stops the window from being created.
        LeerDatosVentanaDeIni()

    End Sub

    '-------------------------------------------------------------------------------------
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Runs on every close, whatever starts it: the X button, the Close command or a right
        ' click.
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

        'Cargar imagenes en formulario desde el Resource.
        AccionCargaImagen()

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

            ' The file name is the module name without extension, e.g. App.exe gives App. It is
            ' shared with the options window, which uses its own section.
            nombreFichero = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name())
            identificadorDeSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFile As IIniFile = New IniFileXml(nombreFichero)

                '------------------------------------------------------------------------------------
                'Valores dimensiones
                If iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then
                    ' Left and Top are restored only when the saved Left is above zero. A window
                    ' saved at Left 0 or at a negative Left, as on a monitor to the left of the
                    ' primary one, opens at its default position and Top is skipped with it. Both
                    ' are also skipped when the window is set to center on screen.
                    If Not Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen Then
                        Me.Left = iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If
                End If
                ' Width and Height are restored even when the position is not.
                Me.Width = iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = iniFile.GetDouble(identificadorDeSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                'Valor TopMost 
                Me.Topmost = iniFile.GetBoolean(identificadorDeSeccion, CADENA_WIN_TOP_MOST, False)

                'Valor Windows State
                Me.WindowState = CType(iniFile.GetInt32(identificadorDeSeccion, CADENA_WIN_WINDOW_STATE, 0), WindowState)

                'Valor Visibilty
                Me.Visibility = CType(iniFile.GetInt32(identificadorDeSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)
            End Using

        Catch ex As Exception

            Dim sMensajeError As String
            Using sw As System.IO.StringWriter = New System.IO.StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' Inside the Catch, GetCurrentMethod still names this method, so the header reads
                ' module > class > method.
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
                ' The entry is written before rethrowing, so the error is kept even if the caller
                ' does not handle the exception.
                Salva.WriteEntryError(sMensajeError, "D:\NET\Definitivos2024\H_Fotos\H_FotosComprobarEstandarNombres2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowMuestraFotoJalvavel.xaml.vb")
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

            nombreFichero = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name())
            identificadorDeSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFile As IIniFile = New IniFileXml(nombreFichero)

                '-----------------------------------------------------------------------------------------------
                '-- Valores claves generales
                'Valores dimensiones
                If (Me.WindowState = WindowState.Normal) Then
                    ' In Normal state the live bounds are the ones to keep.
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
                        ' RestoreBounds is Rect.Empty when the window has never had normal bounds.
                        ' Its Left and Top are then positive infinity and its Width and Height
                        ' negative infinity, which cannot be written to the XML file, so the
                        ' defaults are stored instead.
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
                        ' For Rect.Empty, Width and Height are negative infinity while Left and
                        ' Top are positive, so every field is tested for both signs.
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
                If Me.WindowState = WindowState.Minimized Then miEstadoVentana = CType(WindowState.Normal, Integer)
                iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_WINDOW_STATE, miEstadoVentana)

                'Valor Visibilty
                Dim miEstadoVisible As Integer
                ' Stored as the enum's integer: 0 Visible, 1 Hidden, 2 Collapsed. It is read back
                ' unchanged on the next start.
                miEstadoVisible = CType(Me.Visibility, Integer)
                iniFile.WriteValue(identificadorDeSeccion, CADENA_WIN_WINDOW_VISIBILITY, miEstadoVisible)

                ' Writes the values out before the Using block disposes the file object.
                iniFile.Flush()
            End Using

        Catch ex As Exception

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
                Salva.WriteEntryError(sMensajeError, "D:\NET\Definitivos2024\H_Fotos\H_FotosComprobarEstandarNombres2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowMuestraFotoJalvavel.xaml.vb")
            End Using
            '<<-------------------------------------------------------------------------------------

            Throw New InvalidOperationException(sMensajeError, ex)
        End Try

    End Sub

#End Region

#Region "Accion Buzón de mensaje"

    '-------------------------------------------------------------------------------------
    ''' <summary>
    ''' Acción que mostrará la imagen en el formulario desde los Resources.
    ''' </summary>
    '-------------------------------------------------------------------------------------
    ''' Acción principal de la hoja ImagenResource.
    ''' Carga imagenes en formulario desde el Resource [OK]
    '-------------------------------------------------------------------------------------
    Private Sub AccionCargaImagen()
        ' Only the simple file name is given. The full path comes from
        ' GeneradorNombreCompletoEnCarpetaRecursos2024.
        Const NOMBRE_FOTO As String = "2021-07-20_02-reducida.jpg"

        ' File.Exists is false for Nothing or for a path that does not exist. In that case the
        ' image is left without a source and no error is raised.
        Dim ficheroCompletoRaw As String

        'Objetivo:
        'Producir un valor de salida con el nombre completo con el nombre completo del fichero en el dir destino.
        'Debe calcularse toda la cadena de nombre de fichero incluido el directorio 
        'Por ejemplo \\bin\Debug\HH_ImagenesResources\00_imagen_2020_04_25.jpg
        '
        'La carpeta de salida del ejecutable está en \\bin\Debug\
        'La carpeta fuente está en .\HH_ImagenesResources\
        'ValorSalidaNombreCompletoFicheroString obtiene en dir de salida y la clase deberá calcularla.
        'En el caso del directorio fuente como no cambia siempre es constante por lo que se expresa directamente.

        'Se introduce el dato de entrada con el nombre simple de fichero.
        'El nombre de la carpeta destino se define como opcional en el siguiente casa por lo que no se cumplimentará.
        Using gencarp As New GeneradorNombreCompletoEnCarpetaRecursos2024(NOMBRE_FOTO)

            'Se da paso a la ejecución de la clase de "GeneradorNombreCompletoEnCarpetaRecursos2024".
            gencarp.ExecuteTrabajo()

            '3)--Leer el resultado de la ejecución
            ficheroCompletoRaw = gencarp.ValorSalidaNombreCompletoFicheroString
        End Using
        '3) Fin

        '4) Se comprueba la existencia del fichero antes de utilizar.
        If (File.Exists(ficheroCompletoRaw)) Then
            '5) Pasar la dirección del fichero al objeto del formulario.
            Me.ImageYoElProgramadorAmpliado.Source = FileInfoToBitmapImageConverter.ConvertFileInfoToBitmapImage(ficheroCompletoRaw)
        End If
        '4) Fin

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

    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

    '-------------------------------------------------------------------------------------
    ''' <summary>
    ''' Cerrar la ventana actual 
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)

        AccionCerrarVentana()

        ' Marked handled so the Close command does not route on to other bindings.
        e.Handled = True

    End Sub

#End Region

    Private Sub Window_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)

        AccionCerrarVentana()

        ' Closing this way still raises Closing, so the settings are saved. Marking the press
        ' handled stops it from going further.
        e.Handled = True

    End Sub

    Private Sub Window_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Left Then
            ' With WindowStyle None there is no title bar, so a left press anywhere drags the
            ' window. DragMove throws unless the left button is down, hence the ChangedButton
            ' test.
            Me.DragMove()
        End If

        ' Set for every button, not only the left one.
        e.Handled = True
    End Sub

    Private Sub Window_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

        Try
            ' Failures the command reports through ResultadoOperacion are logged. Exceptions are
            ' caught and dropped, so they leave no log entry and the window stays open.
            Using Nave As New InternetProcessStartUrlCommnad
                'Suponiendo que la url de entrada es valida.
                Nave.Execute("www.autor-programa.example")

                If (Not Nave.ResultadoOperacion.IsValid) Then
                    'Como ha fallado hay que mantener el lugar del error y su contenido.
                    Using salva = New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name())
                        ' ErrorContent is read only when IsValid is false.
                        salva.WriteEntryError(Nave.ResultadoOperacion.ErrorContent.ToString, "D:\NET\Definitivos2024\H_Fotos\H_FotosComprobarEstandarNombres2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowMuestraFotoJalvavel.xaml.vb")
                    End Using
                End If
            End Using

        Catch ex As Exception
            'Comprobadas las causas fallidas que podrían ocurrir no existiría la posibilidad de que se produjera.
        End Try

        ' Marked handled so the double click does not bubble further.
        e.Handled = True
    End Sub

#End Region

#End Region

#End Region

#End Region

End Class
