Imports System.Globalization
Imports System.IO
Imports System.Windows

Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Effects

Imports System.Windows.Media.Animation

Imports Dll_Infraestructura2024
Imports Dll_Infraestructura2024.Util.Ini



''' <summary>
''' Modal text dialog that accepts only non-blank text, reports True or False through DialogResult,
''' and keeps its geometry per class in the settings file.
''' </summary>
Public Class WindowsVisorDeUnTextoDialog

    '/ gestionar los datos de la ventana en el fichero 'INI'
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' These names are the stored entry keys. Renaming one loses values saved under the old name.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    '/ Valores por defecto de la ubicación de la ventana, geometría Ancho y Alto
    '/ para el caso de si se abre pïneticamente fuera del área de trabajo de
    '/ las pantallas que tiene el usuario ahora
    Private Const VALOR_WIN_LEFT As Integer = 20
    ''' <summary>
    ''' These defaults are used only when saving a non-normal state whose RestoreBounds is infinite.
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20
    '/
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

    Sub New()

        '// Esta llamada es exigida por el diseñador. 
        InitializeComponent()

        '// Añada cualquier otra inicialización después de la llamada a 
        '// InitializeComponent() .

    End Sub

    ''' <summary>
    ''' Geometry is applied during initialization, before the dialog is first shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        InicializacionCamposFormulario()

        '// ---------------------------------------------------------    
        '// recuperar valor del fichero INI >>
        LeerDatosVentanaDeIni()

        '// ---------------------------------------------------------    
        '// << recuperar valor del fichero INI 



    End Sub


    ''' <summary>
    ''' This runs for Aceptar, Cancelar and the title-bar close alike, since each ends in Closing.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        '// Guardar los parámetros de la ventana 
        GuardarDatosVentanaEnIni()


    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub


    '/ Cargar del fichero "Ini" unos datos del propio formulario, 
    '/ ancho y alto, ultima ubicación arrastrada
    Private Sub LeerDatosVentanaDeIni()
        '/

        Try

            '// abrir el fichero y cargar los datos de la ventana
            Dim clave_Seccion As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            ' The class name is the entry key, which keeps this dialog's values apart from
            ' WindowsVisorDeUnTexto. The section is the module file name without extension.
            Dim datos_clave_Entrada As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            Using iniXml As IniFileXml = New IniFileXml(clave_Seccion)

                '// Comprobar apertura de la ventana en la ultima localizacion, o centrado
                If iniXml.GetDouble(datos_clave_Entrada, CADENA_WIN_LEFT, defaultValue:=0.0) > 0 AndAlso Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterScreen Then
                    Me.Left = iniXml.GetDouble(datos_clave_Entrada, CADENA_WIN_LEFT, defaultValue:=0.0)
                    Me.Top = iniXml.GetDouble(datos_clave_Entrada, CADENA_WIN_TOP, defaultValue:=0.0)
                End If

                ' Missing size entries give 450 by 450, which differs from the 700 by 400 fallback
                ' written on save.
                Me.Width = iniXml.GetDouble(datos_clave_Entrada, CADENA_WIN_WIDTH, defaultValue:=450.0)
                Me.Height = iniXml.GetDouble(datos_clave_Entrada, CADENA_WIN_HEIGHT, defaultValue:=450.0)

                Me.Topmost = iniXml.GetBoolean(datos_clave_Entrada, CADENA_WIN_TOP_MOST, False)

                ' WindowState is stored as its integer value (Normal 0, Minimized 1, Maximized 2).
                ' A missing entry gives Normal.
                Me.WindowState = iniXml.GetInt32(datos_clave_Entrada, CADENA_WIN_WINDOW_STATE, defaultValue:=Windows.WindowState.Normal)
                If Me.WindowState = Windows.WindowState.Minimized Then Me.WindowState = Windows.WindowState.Normal
                ' Visibility is stored as an integer (Visible 0, Hidden 1, Collapsed 2). A missing
                ' entry gives Visible; Visible is not applied here, since ShowDialog shows the window.
                Dim visibilidadVentana As Integer = iniXml.GetInt32(datos_clave_Entrada, CADENA_WIN_WINDOW_VISIBILITY, defaultValue:=Windows.Visibility.Visible)
                If visibilidadVentana <> Windows.Visibility.Visible Then Me.Visibility = visibilidadVentana

            End Using  '/ Cerrar automaticamente el archivo al acabar el proceso

        Catch ex As Exception

            Dim mensajeError As String
            Using stringWriter As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                stringWriter.WriteLine("----")
                stringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                stringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                stringWriter.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                stringWriter.WriteLine("----")
                stringWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    stringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        stringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        stringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    stringWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                stringWriter.WriteLine("/ Eof")
                stringWriter.Flush()
                mensajeError = stringWriter.ToString()
            End Using

            ' Read failures become InvalidOperationException with time, location and original
            ' message, keeping the original as the inner exception.
            Throw New InvalidOperationException(mensajeError, ex)

        End Try

    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        '/

        Try

            '// abrir el fichero y guardar los datos de la ventana
            Dim clave_Seccion As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim datos_clave_Entrada As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            Using iniXml As IniFileXml = New IniFileXml(clave_Seccion)

                '// Nota, si el estado de la ventana es 'Maximizado' , 
                '// necesitamos recuperar los datos de las propiedades de restauración.

                If Me.WindowState = Windows.WindowState.Normal Then

                    iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_LEFT, Me.Left)
                    iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_TOP, Me.Top)
                    iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_WIDTH, Me.Width)
                    iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_HEIGHT, Me.Height)

                Else


                    '/ Comprobar si los valores son correctos
                    '/ por si acaso se ha dañado el fichero INI en alguno de sus
                    '/ posibles valores
                    ' ReSharper disable once ConvertIfStatementToConditionalTernaryExpression
                    If Double.IsInfinity(Me.RestoreBounds.Left) Then
                        ' When RestoreBounds is Rect.Empty its fields are infinite, so the
                        ' defaults 20, 20, 700 and 400 are written instead.
                        iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        ' RestoreBounds keeps the normal-state rectangle, so a maximized dialog
                        ' saves its restore size.
                        iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    ' ReSharper disable once ConvertIfStatementToConditionalTernaryExpression
                    '/ Comprobar si los valores son correctos
                    If Double.IsInfinity(Me.RestoreBounds.Top) Then
                        iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    ' ReSharper disable once ConvertIfStatementToConditionalTernaryExpression
                    '/ Comprobar si los valores son correctos
                    If Double.IsInfinity(Me.RestoreBounds.Width) Then
                        iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    ' ReSharper disable once ConvertIfStatementToConditionalTernaryExpression
                    '/ Comprobar si los valores son correctos
                    If Double.IsInfinity(Me.RestoreBounds.Height) Then
                        iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If

                iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' The state is written in every branch, so a dialog closed maximized reopens
                ' maximized.
                Dim valorRecuperadoEstadoVentana As Integer = CType(Me.WindowState, Integer)
                iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_WINDOW_STATE, valorRecuperadoEstadoVentana)

                Dim valorRecuperadoVisibilidadVentana As Integer = CType(Me.Visibility, Integer)
                iniXml.WriteValue(datos_clave_Entrada, CADENA_WIN_WINDOW_VISIBILITY, valorRecuperadoVisibilidadVentana)

                iniXml.Flush()

            End Using  '/ Cerrar automaticamente el archivo al acabar el proceso

        Catch ex As Exception

            Dim mensajeError As String
            Using stringWriter As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                stringWriter.WriteLine("----")
                stringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                stringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                stringWriter.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                stringWriter.WriteLine("----")
                stringWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    stringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        stringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        stringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    stringWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                stringWriter.WriteLine("/ Eof")
                stringWriter.Flush()
                mensajeError = stringWriter.ToString()
            End Using

            ' This is raised from Closing, so a failed save surfaces at whichever action closed
            ' the dialog.
            Throw New InvalidOperationException(mensajeError, ex)

        End Try

    End Sub


    Public Property ZText As String
        Get
            ' Text lives in the inner multi-line control, so setting it here also changes whether
            ' Aceptar is enabled.
            Return Me.ControlTxtBoxMultiLinea.ZText
        End Get
        Set(value As String)
            Me.ControlTxtBoxMultiLinea.ZText = value
        End Set
    End Property


    Public Property ZSpellCheck As Boolean
        Get
            Return Me.ControlTxtBoxMultiLinea.ZSpellCheck
        End Get
        Set(value As Boolean)
            Me.ControlTxtBoxMultiLinea.ZSpellCheck = value
        End Set
    End Property

    Private Sub BotonAceptarCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Setting DialogResult closes the window and ends ShowDialog with True. This works only
        ' when the window was opened with ShowDialog; otherwise WPF throws
        ' InvalidOperationException.
        Me.DialogResult = True
        e.Handled = True
    End Sub
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Aceptar is enabled only while the text has a non-whitespace character; Nothing, empty or
        ' spaces-only disable it. WPF re-queries this as input changes.
        e.CanExecute = Not String.IsNullOrWhiteSpace(Me.ControlTxtBoxMultiLinea.ZText)
    End Sub
    Private Sub BotonCloseCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Cancelar ends ShowDialog with False. Closing from the title bar also gives False, since
        ' no result was set.
        Me.DialogResult = False
        e.Handled = True
    End Sub
End Class
