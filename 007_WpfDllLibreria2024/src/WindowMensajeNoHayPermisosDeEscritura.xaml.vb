Option Strict On
Option Explicit On

Imports System.IO
Imports System.ComponentModel
Imports System.Windows

Imports Dll_Infraestructura2024.Util.Ini

''' <summary>
''' Warning window for a program that cannot write to its folder. It loads its last geometry on
''' Initialized and saves it on Closing.
''' </summary>
Public Class WindowMensajeNoHayPermisosDeEscritura

    Public Sub New()
        ' Este llamado es exigido por el diseñador.
        InitializeComponent()
    End Sub

    ' -----------------------------------------------------------------------------------------------
    ' -----------------
    ' --- CONSTANTES --
    ' -----------------


    ' Constantes que forman la propiedad clave
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Key names inside the section are shared by reading and saving. Renaming one orphans the
    ''' value already stored under the old name.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ' Constantes de valores asignados en caso de error de introducción o lectura de datos
    Private Const VALOR_WIN_LEFT As Integer = 20
    ''' <summary>
    ''' These fallbacks are written only when saving from a non-Normal state whose RestoreBounds is
    ''' infinite. Reading passes its own defaults: 0 for position and 450 for size.
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

    ' -----------------------------------------------------------------------------------------------
    '
    ' EVENTOS BASICOS DEL FORMULARIO
    '
    ' -----------------------------------------------------------------------------------------------

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        ' Procedemos a la inicialización de los valores de los controles de la ventana
        ' que se pueden modificar según el control que ejerza el programador
        InicializacionCamposFormulario()

        ' Configuramos los valores de estado de la ventana que tenia cuando ser cerró
        LeerDatosVentanaDeIni()

    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Any failure while saving leaves this handler as an InvalidOperationException, so it
        ' reaches whoever closed the window.
        GuardarDatosVentanaEnIni()

    End Sub

    ' -----------------------------------------------------------------------------------------------
    '
    ' ENTORNO DE CONFIGURACION INICIAL DE LA VENTANA
    '
    ' -----------------------------------------------------------------------------------------------


    Private Sub InicializacionCamposFormulario()

    End Sub

    ' -----------------------------------------------------------------------------------------------


    Private Sub LeerDatosVentanaDeIni()
        ' Runs from Initialized, before the window is first shown, so the stored geometry applies
        ' before display. The settings file is named after the module without its extension, so a
        ' module named X.dll gives X. The section is the class name, so reading and saving address
        ' the same entries.
        Try
            ' Pragma StackTrace: Obtenemos el nombre del propio modulo
            Dim stackTrace_NombreModulo As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)

            ' Pragma StackTrace: Obteneos el nombre de la Clase
            Dim stackTrace_NombreClase As String = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name

            ' -----------------------------------------------------------

            ' Configuramos el sector clave que define nuestra ventana en el fichero INI
            ' de propiedades, con el nombre de la clase
            Dim iValorSector As String = stackTrace_NombreClase

            ' Invocamos al constructor de la clase con los datos necesarios para trabajar con
            ' el fichero INI de propiedades 	
            Using nuevaConfiguracionIni As New IniFileXml(stackTrace_NombreModulo)

                ' Leemos todos los valores almacenados en el fichero INI asociados con nuestra ventana
                ' Deben coincidir con los datos almacenados en el método GuardarDatosVentanaEnIni
                ' o trabajaremos con un fichero INI no correcto

                ' Si el dato "Left" es un valore mayor que cero significa que hay valores almacenados
                ' por lo que continuamos con el proceso de lectura de todos los demás valores, de
                ' lo contrario, al menos el proceso de lectura de datos del INI fallará al editar
                ' el valor "Left" con el valor 0 almacenado en los ficheros INI
                If nuevaConfiguracionIni.GetDouble(iValorSector, CADENA_WIN_LEFT, 0.0) > 0 AndAlso
                   Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then  ' Si el valor “Left” de la ventana es menor que 0 significa que esta todavía sin inicializar, por lo que fijamos los valores de salida

                    ' Position is restored only when the stored Left is above 0 and the window is
                    ' not centred on its owner. A Left of 0 or below leaves the startup position
                    ' as it is, and so does a window placed on a monitor left of the primary one.
                    Me.Left = nuevaConfiguracionIni.GetDouble(iValorSector, CADENA_WIN_LEFT, 0.0)
                    Me.Top = nuevaConfiguracionIni.GetDouble(iValorSector, CADENA_WIN_TOP, 0.0)

                End If

                ' Configuramos todos las medidas de posición y tamaño de la ventana
                Me.Width = nuevaConfiguracionIni.GetDouble(iValorSector, CADENA_WIN_WIDTH, 450.0)
                ' Width and Height are set before WindowState. So when the stored state is
                ' Maximized, these values become the size the window returns to on restore.
                Me.Height = nuevaConfiguracionIni.GetDouble(iValorSector, CADENA_WIN_HEIGHT, 450.0)


                ' Cargamos el valor booleano de la ventana
                Me.Topmost = nuevaConfiguracionIni.GetBoolean(iValorSector, CADENA_WIN_TOP_MOST, False)

                ' Leemos los valores de estado de la ventana 
                ' ... del estado de visibilidad
                Me.WindowState = CType(nuevaConfiguracionIni.GetInt32(iValorSector, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal

                ' ... del estado de visualización: Si se ha ocultado la ventana o se muestra
                Me.Visibility = CType(nuevaConfiguracionIni.GetInt32(iValorSector, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)

            End Using

        Catch ex As Exception

            ' Builds a multi-line report with the local time in the current culture's full
            ' date/time pattern, the module > class > method path, and the exception's type and
            ' message. It then rethrows with the original exception kept as InnerException.
            Dim sMensaje As String

            Using ficheroSwTrace As New StringWriter(Globalization.CultureInfo.CurrentCulture)

                ficheroSwTrace.WriteLine("----")
                ficheroSwTrace.WriteLine(
                                         "{0,-16} [{1}]",
                                         "Fecha local ",
                                         DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture)
                                        )

                ficheroSwTrace.WriteLine("ERROR {0} > {1} > {2}",
                                          System.Reflection.MethodInfo.GetCurrentMethod.Module.Name,
                                          System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
                                          System.Reflection.MethodInfo.GetCurrentMethod.Name)

                ficheroSwTrace.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                ficheroSwTrace.WriteLine("----")

                ficheroSwTrace.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    ficheroSwTrace.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType] Is Nothing Then
                        ficheroSwTrace.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ficheroSwTrace.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If

                    ficheroSwTrace.WriteLine("Message: [{0}]", ex.Message)
                End If

                ficheroSwTrace.WriteLine("/ Eof")

                ficheroSwTrace.Flush()

                sMensaje = ficheroSwTrace.ToString()
            End Using

            Throw New InvalidOperationException(sMensaje, ex)


        End Try
    End Sub

    ''' <summary>
    ''' Saves the geometry, Topmost, state and visibility under the keys LeerDatosVentanaDeIni
    ''' reads, then forces the write with Flush.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            ' Pragma StackTrace: Obtenemos el nombre del propio modulo
            Dim stackTrace_NombreModulo As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)

            ' Pragma StackTrace: Obteneos el nombre de la Clase
            Dim stackTrace_NombreClase As String = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name

            '-----------------------------------------------------------

            ' Configuramos el sector clave que define nuestra ventana en el fichero INI
            ' de propiedades, con el nombre de la clase
            Dim iValorSector As String = stackTrace_NombreClase

            ' Invocamos al constructor de la clase con los datos necesarios para trabajar con
            ' el fichero INI de propiedades 	
            Using nuevaConfiguracionIni As New IniFileXml(stackTrace_NombreModulo)

                ' *** PROCESO DE TRATAMIENTO DE INICIO ***
                ' Guardamos los valores de posición y estado de la ventana

                If Me.WindowState = WindowState.Normal Then

                    ' Procedemos a escribir cada uno de los valores de estado de la ventana

                    ' Guardamos sus valores básicos de tamaño y posición en la pantalla
                    nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_LEFT, Me.Left)
                    nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_TOP, Me.Top)
                    nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_WIDTH, Me.Width)
                    nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_HEIGHT, Me.Height)

                Else


                    ' En el caso de uno de los valores infinitos, asignamos una serie de valores que permitan de nuevo abrir la ventana sin problemas

                    ' Left
                    If Double.IsNegativeInfinity(Me.RestoreBounds.Left) OrElse Double.IsPositiveInfinity(Me.RestoreBounds.Left) Then
                        ' Outside Normal state, the live Left, Top, Width and Height describe the
                        ' maximized or minimized window, so RestoreBounds is saved instead.
                        ' RestoreBounds is Rect.Empty when there are no normal bounds. Rect.Empty
                        ' reports Left and Top as +Infinity and Width and Height as -Infinity.
                        ' Those are replaced by 20, 20, 700 and 400 so the next read gets usable
                        ' numbers.
                        nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    ' Top
                    If Double.IsNegativeInfinity(Me.RestoreBounds.Top) OrElse Double.IsPositiveInfinity(Me.RestoreBounds.Top) Then
                        nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    ' Width
                    If Double.IsNegativeInfinity(Me.RestoreBounds.Width) OrElse Double.IsPositiveInfinity(Me.RestoreBounds.Width) Then
                        nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    ' Height
                    If Double.IsNegativeInfinity(Me.RestoreBounds.Height) OrElse Double.IsPositiveInfinity(Me.RestoreBounds.Height) Then
                        nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If

                ' Valores booleanos
                nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' Guardamos los valores de estado de la ventana 
                Dim iValorNumerico As Integer

                ' ... del estado de visibilidad
                iValorNumerico = CType(Me.WindowState, Integer)
                ' States are stored as integers and cast straight back when read: 0 Normal, 1
                ' Minimized, 2 Maximized.
                nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_WINDOW_STATE, iValorNumerico)

                ' ... del estado de visualización: Si se ha ocultado la ventana o se muestra
                iValorNumerico = CType(Me.Visibility, Integer)
                ' Visibility is stored as 0 Visible, 1 Hidden or 2 Collapsed.
                nuevaConfiguracionIni.WriteValue(iValorSector, CADENA_WIN_WINDOW_VISIBILITY, iValorNumerico)

                '*** PROCESO DE TRATAMIENTO DE FIN***

                ' Forzamos que el proceso de escritura de datos se lleve a cabo
                nuevaConfiguracionIni.Flush()

            End Using

        Catch ex As Exception

            ' Same report as in LeerDatosVentanaDeIni, labelled as a write failure.
            Dim sMensaje As String

            Using ficheroSwTrace As New StringWriter(Globalization.CultureInfo.CurrentCulture)

                ficheroSwTrace.WriteLine("----")
                ficheroSwTrace.WriteLine(
                                         "{0,-16} [{1}]",
                                         "Fecha local ",
                                         DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture)
                                        )

                ficheroSwTrace.WriteLine("ERROR {0} > {1} > {2}",
                                          System.Reflection.MethodInfo.GetCurrentMethod.Module.Name,
                                          System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
                                          System.Reflection.MethodInfo.GetCurrentMethod.Name)

                ficheroSwTrace.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                ficheroSwTrace.WriteLine("----")

                ficheroSwTrace.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    ficheroSwTrace.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType] Is Nothing Then
                        ficheroSwTrace.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ficheroSwTrace.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If

                    ficheroSwTrace.WriteLine("Message: [{0}]", ex.Message)
                End If

                ficheroSwTrace.WriteLine("/ Eof")

                ficheroSwTrace.Flush()

                sMensaje = ficheroSwTrace.ToString()
            End Using

            Throw New InvalidOperationException(sMensaje, ex)


        End Try
    End Sub

    Private Sub ButtonTerminar_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub HiperlinkMyGueb_Click(sender As Object, e As RoutedEventArgs)
        ExecuteHypeLink(sender)
    End Sub

    Private Sub ExecuteHypeLink(sender As Object)
        Try
            ' DirectCast throws on a sender that is not a Hyperlink, so the check below only
            ' covers a null sender.
            Dim hyperlink As Documents.Hyperlink = DirectCast(sender, Documents.Hyperlink)

            If hyperlink IsNot Nothing Then
                Dim uri As New Uri(hyperlink.NavigateUri.AbsoluteUri)

                ' A URI whose original string is not well formed disables the link instead of
                ' opening it, and the link stays disabled for the life of the window.
                If uri.IsWellFormedOriginalString() Then
                    Using ps As New Process  'MSDN background information:The Dispose method leaves the Process component in an unusable state. After calling Dispose
                        With ps
                            .StartInfo.FileName = uri.AbsoluteUri
                            ' UseShellExecute must be True for a URL to open in the default
                            ' browser. On .NET its default is False, and Start would then try to
                            ' run the URL as an executable.
                            .StartInfo.UseShellExecute = True
                            .StartInfo.CreateNoWindow = True
                            .Start()
                        End With
                    End Using
                Else
                    hyperlink.IsEnabled = False
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same shell launch as ExecuteHypeLink, but the address comes from the event arguments and
    ''' nothing here catches an exception from Start.
    ''' </summary>
    Private Sub Hyperlink_RequestNavigate(sender As Object, e As Navigation.RequestNavigateEventArgs)

        ' Ejecutamos el hipervínculo
        Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri) With {.UseShellExecute = True})
    End Sub


End Class
