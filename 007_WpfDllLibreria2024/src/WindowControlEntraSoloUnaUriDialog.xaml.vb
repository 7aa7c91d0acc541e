' A WPF dialog that hosts a child URI-entry control named ControlEntraUri2024, remembers its own
' position, size and state between runs, and ends with an accept or cancel result. On Initialized
' it reads bounds, Topmost, WindowState and Visibility from an XML INI store. On Closing it writes
' the same keys back. The INI file name comes from the containing module's file name and the
' section from the class name, so reading and saving meet in the same place. Its public properties
' forward to the child control, and the two UnaUriVO methods copy values between the control and a
' value object.
Imports Wpf_Dll_Libreria_2024.LayerModelo

Public Class WindowControlEntraSoloUnaUriDialog

#Region "inicio datos de posicion de la ventana desde Arch.INI"

    ' http://msdn.microsoft.com/en-us/library/microsoft.visualbasic.compilerservices.projectdata.setprojecterror            http://msdn.microsoft.com/en-us/library/microsoft.visualbasic.compilerservices.projectdata.setprojecterror(v=vs.110).aspx
    ' http://msdn.microsoft.com/es-mx/library/microsoft.visualbasic.compilerservices.projectdata.clearprojecterror.aspx   http://msdn.microsoft.com/es-mx/library/microsoft.visualbasic.compilerservices.projectdata.clearprojecterror(v=vs.110).aspx


#Region "Constantes Win ancho , alto , etc en INI"

    ' Usado para recordar ultima posicion de cada ventana
    ' Ventana cascada, el pixel inicio top-left     Pixel inicio para ventana maximized
    Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' These keys name the entries inside this class's section of the INI store; the reading and
    ''' saving code must use the same strings or saved values are never found.
    ''' </summary>
    Const CADENA_WIN_TOP As String = "Top"

    Const CADENA_WIN_WIDTH As String = "Width"
    Const CADENA_WIN_HEIGHT As String = "Height"

    Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallback bounds written only when saving from a non-Normal state whose RestoreBounds are
    ''' infinite; reading uses its own defaults instead (0 for position, 450 for size).
    ''' </summary>
    Const VALOR_WIN_LEFT As Integer = 20
    Const VALOR_WIN_TOP As Integer = 20

    Const VALOR_WIN_WIDTH As Integer = 700
    Const VALOR_WIN_HEIGHT As Integer = 400

#End Region

#End Region

#Region "Constructor de la Clase"

#End Region


    ''' <summary>
    ''' Inicializar las matrices y los observables, el constructor ya lo ha hecho
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Runs once during initialization, before the window is first shown, so the restored
        ' bounds and state take effect on the first display.
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Preparar para cerrar la ventana, justo cuando se va  a cerrar
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Saving happens on every close, including accept and cancel, and an exception here
        ' propagates out of the Closing handler.
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub


    ''' <summary>
    ''' Leer datos de la ventana de los archivos de configuracion
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        '\ http://msdn.microsoft.com/en-us/library/microsoft.visualbasic.compilerservices.projectdata.setprojecterror
        Try
            ' 1 ) 'Objetivo: abrir y leer el archivo de configuracion Y devolver los datos de la ventana
            '\\ @ http://www.dotnetperls.com/file-readalllines
            Dim NombreCortoDeLArchivo As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' Module.Name is the file name of the module that holds this code, with the extension
            ' removed for the file name; DeclaringType.Name gives the section, so each window
            ' class keeps its own block of keys.
            Dim NombreActualClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' using(RECURSO)      Cuando salga del bloque libera automáticamente el recurso y llama a Dispose() si es preciso
            Using IniFile As Dll_Infraestructura2024.Util.Ini.IniFileXml = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreCortoDeLArchivo)

                ' Worning  : si no existe el archivo no hara falta inicializar las variables 
                If IniFile.GetDouble(NombreActualClase, CADENA_WIN_LEFT, 0) > 0 AndAlso Not Me.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner Then
                    Me.Left = IniFile.GetDouble(NombreActualClase, CADENA_WIN_LEFT, 0)
                    Me.Top = IniFile.GetDouble(NombreActualClase, CADENA_WIN_TOP, 0)
                End If

                ' Recuperar  Width, Height
                Me.Width = IniFile.GetDouble(NombreActualClase, CADENA_WIN_WIDTH, 450)
                ' Missing keys give a 450 by 450 window, not the 700 by 400 used by the save
                ' fallback.
                Me.Height = IniFile.GetDouble(NombreActualClase, CADENA_WIN_HEIGHT, 450)

                ' Recuperar  TopMost
                Me.Topmost = IniFile.GetBoolean(NombreActualClase, CADENA_WIN_TOP_MOST, False)

                ' The stored integer is cast without a range check. The default 0 is Normal. A
                ' state saved as Maximized is reapplied on the next open; Minimized opens Normal.
                Me.WindowState = CType(IniFile.GetInt32(NombreActualClase, CADENA_WIN_WINDOW_STATE, 0), System.Windows.WindowState)
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal
                ' The stored integer passes through Byte because Visibility has Byte as its
                ' underlying type. A missing key gives 0, Visible; a stored value outside 0 to 255
                ' makes the Byte conversion throw, which lands in the Catch below.
                Me.Visibility = CType(CType(IniFile.GetInt32(NombreActualClase, CADENA_WIN_WINDOW_VISIBILITY, 0), System.Byte), System.Windows.Visibility)

            End Using       ' Fin Using

        Catch ex As Exception
            ' http://msdn.microsoft.com/en-us/library/ms182363%28v=vs.100%29.aspx# 
            Dim MensajeError As String
            ' Builds a multi-line text with the local time, module, class and method name, and the
            ' inner exception's type and message. This text is carried by the rethrown exception.
            Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                Dim ExceptionObj As Exception = ex
                If ExceptionObj Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ExceptionObj.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ExceptionObj.GetType.ToString)
                    End If
                    sw.WriteLine("Message: [{0}]", ExceptionObj.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                MensajeError = sw.ToString
            End Using
            ' The original exception is kept as InnerException, so callers see an
            ' InvalidOperationException from window initialization with the cause still attached.
            Throw New InvalidOperationException(MensajeError, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Objetivo: Guardar las datos de configuracion de la ventana en el archivo de configuración
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try

            ' Must resolve to the same file and section as the reading method, or the next open
            ' will not find what is saved here.
            Dim NombreCortoDeLArchivo As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreActualClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using IniFile As Dll_Infraestructura2024.Util.Ini.IniFileXml = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreCortoDeLArchivo)

                ' In the Normal state the live Left, Top, Width and Height are the bounds to
                ' restore. In the Maximized or Minimized state those values describe the enlarged
                ' or iconised window, so RestoreBounds is used instead.
                If Me.WindowState = System.Windows.WindowState.Normal Then
                    IniFile.WriteValue(NombreActualClase, CADENA_WIN_LEFT, Me.Left)
                    IniFile.WriteValue(NombreActualClase, CADENA_WIN_TOP, Me.Top)

                    IniFile.WriteValue(NombreActualClase, CADENA_WIN_WIDTH, Me.Width)
                    IniFile.WriteValue(NombreActualClase, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds is Rect.Empty when the window has never been in the Normal
                    ' state, for example opened maximized and closed without restoring. Rect.Empty
                    ' has infinite X and Y and negative-infinite size, so those entries are
                    ' replaced by 20, 20, 700 and 400.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        IniFile.WriteValue(NombreActualClase, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        IniFile.WriteValue(NombreActualClase, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        IniFile.WriteValue(NombreActualClase, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        IniFile.WriteValue(NombreActualClase, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        IniFile.WriteValue(NombreActualClase, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        IniFile.WriteValue(NombreActualClase, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        IniFile.WriteValue(NombreActualClase, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        IniFile.WriteValue(NombreActualClase, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                IniFile.WriteValue(NombreActualClase, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' WindowState is stored as its integer value: 0 Normal, 1 Minimized, 2 Maximized.
                ' The reader turns 1 back into Normal.
                Dim valorEstadoVentana As Integer = Me.WindowState
                IniFile.WriteValue(NombreActualClase, CADENA_WIN_WINDOW_STATE, valorEstadoVentana)
                Dim valorVisibilidadDeWin As Integer = Me.Visibility
                IniFile.WriteValue(NombreActualClase, CADENA_WIN_WINDOW_VISIBILITY, valorVisibilidadDeWin)

                ' Pushes the written values to the store before Using disposes it.
                IniFile.Flush()

            End Using       ' Fin usign

        Catch ex As Exception
            ' http://msdn.microsoft.com/en-us/library/ms182363%28v=vs.100%29.aspx# 
            Dim MensajeError As String
            Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                Dim exObj As Exception = ex
                If exObj Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If exObj.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", exObj.GetType.ToString)
                    End If
                    sw.WriteLine("Message: [{0}]", exObj.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                MensajeError = sw.ToString
            End Using
            ' Same wrapping as on reading, so a failure while saving surfaces from Close as an
            ' InvalidOperationException with the original cause inside.
            Throw New InvalidOperationException(MensajeError, ex)
        End Try
    End Sub

    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Setting DialogResult is allowed only when the window was opened with ShowDialog; that
        ' call then returns True to the caller. Handled stops the command from routing further.
        Me.DialogResult = True
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Both commands are always enabled, so the accept and cancel buttons are never greyed out
        ' by this binding.
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Evento para indicar al formulario padre que hubo un cambio de valor en ___
    ''' </summary>
    ''' <remarks> TextChangedEvent no disponible</remarks>
    Public Event ZTextChanged As EventHandler(Of EventArgs)

    ''' <summary>
    ''' The TextChangedEventArgs argument is passed on unchanged as plain EventArgs, because
    ''' ZTextChanged is declared with EventArgs.
    ''' </summary>
    Protected Sub OnTextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        RaiseEvent ZTextChanged(sender, e)
    End Sub

    Protected Sub OnTextChanged()
        RaiseEvent ZTextChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Relays the child control's change notification to listeners of this window and keeps the
    ''' child as sender, so a parent form can subscribe here without reaching into the child.
    ''' </summary>
    Private Sub ControlEntraUri2024_ZTextChanged(sender As Object, e As System.EventArgs) Handles ControlEntraUri2024.ZTextChanged
        RaiseEvent ZTextChanged(sender, e)
    End Sub


    Public Property ZTipoDireccionQueSeGenera As ETipoDireccion
        Get
            ' The getters fall back to Absoluta, an empty string or False when the child control
            ' does not exist yet, so reading a property before the XAML content is built does not
            ' throw.
            If ControlEntraUri2024 Is Nothing Then
                Return ETipoDireccion.Absoluta
            End If
            Return ControlEntraUri2024.ZTipoDireccionQueSeGenera
        End Get

        Set(value As ETipoDireccion)
            ControlEntraUri2024.ZTipoDireccionQueSeGenera = value
        End Set
    End Property

    Public Property ZDireccionSalida As String
        Get
            If ControlEntraUri2024 Is Nothing Then
                Return String.Empty
            End If
            Return ControlEntraUri2024.ZDireccionSalida
        End Get
        Set(value As String)
            ' Null or whitespace is normalised to an empty string before it reaches the child, so
            ' the child never receives Nothing from this setter.
            If String.IsNullOrWhiteSpace(value) Then value = String.Empty
            ControlEntraUri2024.ZDireccionSalida = value
        End Set
    End Property

    Public Property ZDireccionllegada As String
        Get
            If ControlEntraUri2024 Is Nothing Then
                Return String.Empty
            End If
            Return ControlEntraUri2024.ZDireccionllegada
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then value = String.Empty
            ControlEntraUri2024.ZDireccionllegada = value
        End Set
    End Property


    ''' <summary>
    ''' 'Property acceso directo al campo interno, recordar que es la propiedad de salida
    ''' La que se debe tomar en cuenta, contiene el valor de entrada + salida
    ''' </summary>
    Public Property ZUriGenerada As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    Public Overloads Property Text As String
        Get
            ' Text shadows the window's own Text member with Overloads and reads the child's text
            ' instead, so ZUriGenerada and Text are the same value.
            If ControlEntraUri2024 Is Nothing Then Return String.Empty
            Return ControlEntraUri2024.Text
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then value = String.Empty
            ControlEntraUri2024.Text = value

            ' When an absolute address is produced and no arrival address is set yet, the new text
            ' also becomes the arrival address. Example: with Absoluta and an empty
            ' ZDireccionllegada, setting Text to "abc" leaves both Text and ZDireccionllegada as
            ' "abc"; a non-empty arrival address is left as it is.
            If Me.ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta AndAlso String.IsNullOrWhiteSpace(Me.ZDireccionllegada) Then _
                        ZDireccionllegada = value
        End Set
    End Property


    Public Overloads Property ZPermitirModificacionesDelTexto As Boolean
        Get
            If ControlEntraUri2024 Is Nothing Then Return False
            ' Editing is allowed exactly when the child's inner TextBoxEntraFichero is not
            ' read-only; the setter inverts the flag the same way.
            Return Not ControlEntraUri2024.TextBoxEntraFichero.IsReadOnly
        End Get
        Set(value As Boolean)
            If ControlEntraUri2024 Is Nothing Then Return
            ControlEntraUri2024.TextBoxEntraFichero.IsReadOnly = Not value
        End Set
    End Property

#Region "Copiar datos de DireccionVO a ControlWPF y al reves, y Clone"

    ''' <summary>
    ''' Copiar datos desde objeto [UnaUriVO] a los controles, de manera = directa
    ''' </summary>
    ''' <param name="pObjVO"></param>
    Public Sub ZFromUnaUriVO(pObjVO As UnaUriVO)

        If pObjVO Is Nothing Then Return

        ' The order matters: the address type and arrival address are set before ZUriGenerada, so
        ' the Text setter's auto-fill of the arrival address only fires when the value object's
        ' arrival address is blank.
        ZTipoDireccionQueSeGenera = pObjVO.ZTipoDireccionQueSeGenera
        ZDireccionSalida = pObjVO.ZDireccionSalida
        ZDireccionllegada = pObjVO.ZDireccionLlegada
        ZUriGenerada = pObjVO.ZUriGenerada

    End Sub

    ''' <summary>
    ''' Generar a nivel de Objetos VO   , basado en los valores de los controles de UI
    ''' </summary>
    Public Function ZToUnaUriVO() As UnaUriVO

        Dim ObjRetorno As UnaUriVO

        ' Builds a new UnaUriVO with UnaUriVO.CreateNew and copies the four values into it, so
        ' later edits to the dialog do not change the returned object through these properties.
        ObjRetorno = UnaUriVO.CreateNew

        ObjRetorno.ZDireccionSalida = Me.ZDireccionSalida
        ObjRetorno.ZDireccionLlegada = Me.ZDireccionllegada
        ObjRetorno.ZUriGenerada = ZUriGenerada
        ObjRetorno.ZTipoDireccionQueSeGenera = ZTipoDireccionQueSeGenera

        Return ObjRetorno

    End Function

#End Region


End Class
