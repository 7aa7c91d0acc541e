' Hosts ControlOpenFolderFile in a dialog window that restores and saves its own placement. The
' control's accept and cancel events set DialogResult and hide the window, and ZText passes the
' selected text to and from the control. On Initialized the window reads position, size, topmost
' flag, state and visibility from an XML-backed INI store, and on Closing it writes them back,
' both under a file named after the module and a section named after the class. Failures in either
' step are rethrown as InvalidOperationException carrying a formatted text report.
Imports System.ComponentModel
Imports System.IO
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Threading


Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Ini


Public Class Window_OpenFolderMasFileDialog
    Inherits Window

#Region "CAMPOS DE LA CLASE "

    ' Windows posición en pantalla  
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Key names inside the window's section; reading and saving use the same keys, so renaming one
    ''' orphans values already stored.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ' Constantes para valores por defectos 
    Private Const VALOR_WIN_LEFT As Integer = 20
    ''' <summary>
    ''' Fallbacks written on save when RestoreBounds holds infinite values; reading has its own
    ''' defaults of 0 for position and 450 for size, which apply only when a key is missing.
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460


#End Region

#Region "CONSTRUCTOR/FINALIZAR "

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub


#End Region

#Region "METODOS PUBLICOS DE LA CLASE "


    ''' <summary>
    ''' Setting DialogResult makes a pending ShowDialog call return True, after which the caller can
    ''' read ZText.
    ''' </summary>
    Private Sub ControlOpenFolderFile_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderFile.ZBotonAceptarPulsado
        Me.DialogResult = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same path with DialogResult False, so ShowDialog returns False.
    ''' </summary>
    Private Sub ControlOpenFolderFile_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderFile.ZBotonCancelarPulsado
        Me.DialogResult = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The getter returns an empty string and the setter does nothing while the hosted control is
    ''' not built; otherwise the value goes to the control's ZSetSelectedItem.
    ''' </summary>
    Public Property ZText As String
        Get
            If ControlOpenFolderFile Is Nothing Then
                Return String.Empty
            Else
                Return ControlOpenFolderFile.ZText
            End If
        End Get
        Set(value As String)
            If ControlOpenFolderFile Is Nothing = False Then
                ControlOpenFolderFile.ZSetSelectedItem = value
            End If
        End Set
    End Property


#End Region

#Region "METODOS PRIVADOS DE LA CLASE"

    ''' <summary>
    ''' Settings are read at initialization, before the window is first shown, so the restored size
    ''' and position apply from the start; each close writes them back once.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

    Private Sub LeerDatosVentanaDeIni()

        Try
            ' The file name is the module name without extension, for example a module X.dll gives
            ' X, and the section is the class name, so reading and saving address the same entry.
            Dim NombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreSeccionMetodo As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFile As IIniFile = New IniFileXml(NombreFichero)

                ' Position is restored only when a stored Left is greater than 0, so a saved Left
                ' of 0 or less leaves both Left and Top unchanged; a CenterOwner startup also
                ' keeps its own placement.
                If iniFile.GetDouble(NombreSeccionMetodo, CADENA_WIN_LEFT, 0) > 0 Then
                    ' logica para leer fichero y existen datos 
                    If Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterOwner Then
                        Me.Left = iniFile.GetDouble(NombreSeccionMetodo, CADENA_WIN_LEFT, 0)
                        Me.Top = iniFile.GetDouble(NombreSeccionMetodo, CADENA_WIN_TOP, 0)
                    End If
                End If


                ' Missing size keys give 450 by 450.
                Me.Width = iniFile.GetDouble(NombreSeccionMetodo, CADENA_WIN_WIDTH, 450)
                Me.Height = iniFile.GetDouble(NombreSeccionMetodo, CADENA_WIN_HEIGHT, 450)
                Me.Topmost = iniFile.GetBoolean(NombreSeccionMetodo, CADENA_WIN_TOP_MOST, False)
                Me.WindowState = CType(iniFile.GetInt32(NombreSeccionMetodo, CADENA_WIN_WINDOW_STATE, CInt(WindowState.Normal)), WindowState)
                ' A window closed while minimized reopens in Normal state instead of starting
                ' minimized.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' Visibility is stored as its integer value and narrowed with CByte because
                ' the Visibility enum is byte based.
                ' Visible is not applied here: the window is shown later by Show or ShowDialog.
                Dim VisibilidadLeida As Windows.Visibility = CType(CByte(iniFile.GetInt32(NombreSeccionMetodo, CADENA_WIN_WINDOW_VISIBILITY, Windows.Visibility.Visible)), Windows.Visibility)
                If VisibilidadLeida <> Windows.Visibility.Visible Then
                    Me.Visibility = VisibilidadLeida
                End If

            End Using
        Catch ex As Exception
            Dim descripcion_error As String
            Using writer As StringWriter = New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                ' añadiendo mas información 
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                descripcion_error = writer.ToString()
            End Using
            Throw New InvalidOperationException(descripcion_error, ex)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try

            Dim NombreFichero As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreSeccionMetodo As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using iniFile As IIniFile = New IniFileXml(NombreFichero)

                ' In Normal state the live bounds are the ones to keep; when maximized or
                ' minimized they describe that state, so the restore bounds are saved instead.
                If Me.WindowState = WindowState.Normal Then
                    iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_LEFT, Me.Left)
                    iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_TOP, Me.Top)
                    iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_WIDTH, Me.Width)
                    iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds is Rect.Empty when no restore rectangle is known, whose X and
                    ' Y are positive infinity and Width and Height negative infinity; each such
                    ' value is replaced by its VALOR_WIN_ constant, e.g. Left becomes 20 and Width
                    ' 460.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' State and visibility are stored as their integer enum values, matching the
                ' GetInt32 reads in LeerDatosVentanaDeIni.
                Dim CadenaWindowState = CInt(Me.WindowState)
                iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_WINDOW_STATE, CadenaWindowState)
                Dim MeVisibility = CInt(Me.Visibility)
                iniFile.WriteValue(NombreSeccionMetodo, CADENA_WIN_WINDOW_VISIBILITY, MeVisibility)
                ' Flush writes the collected values before the Using block disposes the store.
                iniFile.Flush()

            End Using

        Catch ex As Exception
            ' Same report as on reading but with the write message; the wrapped exception leaves
            ' the Closing handler.
            Dim descripcion_error As String
            Using writer As StringWriter = New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                ' añadiendo mas información 
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                descripcion_error = writer.ToString()
            End Using
            Throw New InvalidOperationException(descripcion_error, ex)
        End Try
    End Sub

#End Region


End Class
