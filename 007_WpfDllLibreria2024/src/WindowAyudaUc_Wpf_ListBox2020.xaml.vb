' Saves this help window's position, size, topmost flag, window state and visibility between runs,
' using an IniFileXml store. When the window is initialized, an empty field setup step runs first
' and then the saved values are read. When the window is closing, the values are written back.
' Both paths build the store name from the running module's file name and use the declaring class
' name as the section, so reading and writing use the same keys. A failure in either path is
' rethrown as an InvalidOperationException with a formatted report as its message and the original
' exception as its inner exception.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.Ini
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Controls

Class WindowAyudaUc_Wpf_ListBox2020
    ''' <summary>
    ''' These are the key names inside the section, and the reader and the writer share them. If one
    ''' of them is renamed, values saved under the old key are no longer read.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left" 'NOMBRE angular Izquierdo 
    Private Const CADENA_WIN_TOP As String = "Top" '       "  vertical superior
    Private Const CADENA_WIN_WIDTH As String = "Width" '   "       ancho
    Private Const CADENA_WIN_HEIGHT As String = "Height" '   "       alto
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost" '(True, false)
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState" '(maximizado, minimizado...)
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility" '(si visible o no)

    ''' <summary>
    ''' The saver writes these only when a RestoreBounds value is infinite. The reader passes its
    ''' own 450 for width and height instead, so the two sets of numbers are independent.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20 'Valores por defecto.
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

    Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Field setup runs before the saved settings are applied, and any read failure leaves this
    ''' handler as an InvalidOperationException.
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

            ' A module named, for example, Libreria.dll gives the store name Libreria. The section
            ' is this class's name because GetCurrentMethod is called inside it.
            Dim nombreArchivo As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using dataIni As New IniFileXml(nombreArchivo)


                'Posiciones Relativas en pantalla.
                If dataIni.GetDouble(nombreSeccion, CADENA_WIN_LEFT, Nothing) > Nothing AndAlso
                    Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen Then

                    ' This line runs only when two things hold: the stored left is greater than
                    ' Nothing, which is zero for a Double, and the window does not start at
                    ' CenterScreen. A saved left of zero or less keeps the default position, and
                    ' in that case Top is not read either.
                    Me.Left = dataIni.GetDouble(nombreSeccion, CADENA_WIN_LEFT, Nothing)
                    Me.Top = dataIni.GetDouble(nombreSeccion, CADENA_WIN_TOP, Nothing)

                End If

                ' Width and height are applied even when the position was skipped.
                Me.Width = dataIni.GetDouble(nombreSeccion, CADENA_WIN_WIDTH, 450)
                Me.Height = dataIni.GetDouble(nombreSeccion, CADENA_WIN_HEIGHT, 450)

                Me.Topmost = dataIni.GetBoolean(nombreSeccion, CADENA_WIN_TOP_MOST, False)

                ' The stored integer maps onto the WPF enum: 0 is Normal, 1 is Minimized and 2 is
                ' Maximized. A saved Minimized state is turned back into Normal so the window does
                ' not reopen minimized.
                Me.WindowState = dataIni.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_STATE, 0)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' Visibility comes back as its enum number, where 0 is Visible, 1 is Hidden and 2
                ' is Collapsed. The value stored at closing is reapplied unchanged.
                Me.Visibility = CType(dataIni.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)


            End Using

        Catch ex As Exception
            ' The report is built in memory and holds the local time, the module, class and
            ' method, a description of the step, and the exception's type and message.
            Dim mensajeError As String
            Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))

                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")

                sw.WriteLine("----")

                '--------------------------
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                mensajeError = sw.ToString()
            End Using

            ' Rethrowing keeps the original exception as InnerException, so the cause stays
            ' available to whoever handles the error raised from the Initialized handler.
            Throw New InvalidOperationException(mensajeError, ex)

        End Try

    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try

            Dim nombreArchivo As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using dataIni As New IniFileXml(nombreArchivo)

                ' In the Normal state the live bounds are the ones to restore, so they are saved
                ' as they are.
                If Me.WindowState = WindowState.Normal Then

                    dataIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    dataIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.Top)
                    dataIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    dataIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.Height)

                Else

                    ' When the window is maximized or minimized, RestoreBounds holds the
                    ' normal-state rectangle. If it is Rect.Empty, X and Y are positive infinity
                    ' and Width and Height are negative infinity, so each value falls back to its
                    ' constant. An empty rectangle therefore saves 20, 20, 700 and 400.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse
                        Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then

                        dataIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)

                    Else

                        dataIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)

                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse
                        Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then

                        dataIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)

                    Else

                        dataIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)

                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse
                        Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then

                        dataIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)

                    Else

                        dataIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse
                        Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then

                        dataIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                    Else

                        dataIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)

                    End If

                End If

                dataIni.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' State and visibility are stored as their integer enum values, which match the
                ' GetInt32 reads on loading.
                Dim ventana As Integer = Me.WindowState
                dataIni.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, ventana)
                Dim visible As Integer = Me.Visibility
                dataIni.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, visible)
                ' Flush is called before the Using block disposes the store.
                dataIni.Flush()

            End Using

        Catch ex As Exception
            Dim mensajeError As String
            Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))

                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")

                sw.WriteLine("----")

                '--------------------------
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                mensajeError = sw.ToString()
            End Using

            ' This wraps the error the same way as on loading, but here it is raised from the
            ' Closing handler.
            Throw New InvalidOperationException(mensajeError, ex)

        End Try
    End Sub

    Private Sub ButtonCerrarVentana_Click(sender As Object, e As RoutedEventArgs)
        ' Close raises Closing, so the window settings are saved before the window closes.
        Me.Close()
    End Sub

End Class
