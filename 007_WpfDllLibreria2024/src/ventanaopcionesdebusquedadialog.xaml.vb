' Keeps the options of a file and directory search dialog: which kinds of directories and files a
' search may include, plus a minimum and a maximum size filter. On Initialized, the window
' geometry and every option are read from an INI store named after the module, under a section
' named after this class. On Closing, they are written back and flushed, so they persist whichever
' way the dialog was closed. Two menu actions reset the controls, either all off or to the same
' defaults the INI load uses. ToVO and FromVO copy the checkbox and size values to and from an
' OpcionesDeBusquedaVO, and INI read or write failures are rethrown as InvalidOperationException
' carrying a text report.
Imports System.IO
Imports System.Reflection
Imports System.Windows

Partial Friend Class VentanaOpcionesDeBusquedaDialog

    ''' <summary>
    ''' Key names under the class section, shared by LeerDatosVentanaDeIni and
    ''' GuardarDatosVentanaEnIni; renaming one leaves values saved under the old key unread.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"
    ''' <summary>
    ''' Fallback geometry written on save only when RestoreBounds has infinite coordinates; loading
    ''' uses its own defaults (Left/Top 0, Width/Height 450) instead of these.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 550
    Private Const VALOR_WIN_HEIGHT As Integer = 400


    ''' <summary>
    ''' Form setup runs before the INI load, so INI values override anything
    ''' InicializacionCamposFormulario sets; an INI failure escapes this handler as the
    ''' InvalidOperationException built in LeerDatosVentanaDeIni.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        InicializacionCamposFormulario()

        LeerDatosVentanaDeIni()
    End Sub


    ''' <summary>
    ''' Saves on every close, whether Aceptar, Cancelar or another route closed the window, so the
    ''' checkbox states are kept even when the user cancels.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        GuardarDatosVentanaEnIni()

    End Sub


    Private Sub InicializacionCamposFormulario()


    End Sub


    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The store is identified by the module name without its extension and the section by
            ' this class name, so every instance of this dialog shares one section.
            Dim NombreCortoDeEstaDll As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreCortoDeEstaClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using MiIni As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreCortoDeEstaDll)
                ' 28/08/20123
                ' a) MODIFICACIÓN preventiva OpenFolderDialog2026.
                ' Situar correctamete la ventana, a veces situaba la ventana fuera
                ' de los limites visibles de la imagen, y dejaba una parte muy pequeña visible
                ' (Se dejaba colgado de la esquina)
                ' Es posible que el valor importado es la esquina superior del monitor 1
                ' y no el del monitor 2 (o 3), que coincide con las coordenadas normales 0,0
                If (MiIni.GetDouble(NombreCortoDeEstaClase, CADENA_WIN_LEFT, 0) > 0 AndAlso Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner) Then
                    ' Position is applied only when the stored Left is greater than 0 and the
                    ' window is not set to centre on its owner; a stored Left of 0 or below, e.g.
                    ' -1200, keeps the XAML startup location, and Top is then ignored even if it
                    ' is valid.
                    Me.Left = MiIni.GetDouble(NombreCortoDeEstaClase, CADENA_WIN_LEFT, 0)
                    Me.Top = MiIni.GetDouble(NombreCortoDeEstaClase, CADENA_WIN_TOP, 0)
                End If
                ' Size is always applied; with no stored value it falls back to 450 x 450.
                Me.Width = MiIni.GetDouble(NombreCortoDeEstaClase, CADENA_WIN_WIDTH, 450)
                Me.Height = MiIni.GetDouble(NombreCortoDeEstaClase, CADENA_WIN_HEIGHT, 450)
                Me.Topmost = MiIni.GetBoolean(NombreCortoDeEstaClase, CADENA_WIN_TOP_MOST, False)
                ' The stored integer is converted to WindowState: 0 Normal, 1 Minimized, 2
                ' Maximized, with 0 the default.
                Me.WindowState = MiIni.GetInt32(NombreCortoDeEstaClase, CADENA_WIN_WINDOW_STATE, 0)
                ' A saved minimized state is reopened as Normal, so the dialog does not start
                ' minimized.
                If Me.WindowState = Windows.WindowState.Minimized Then Me.WindowState = Windows.WindowState.Normal
                ' The stored integer is converted to Visibility, where 0 is Visible, the default
                ' when absent.
                Me.Visibility = MiIni.GetInt32(NombreCortoDeEstaClase, CADENA_WIN_WINDOW_VISIBILITY, 0)

                ' These defaults match MenuHerramientasValoresPorDefecto (all True except the two
                ' hidden-item options), so a first run shows the same values as that menu; keep
                ' them in step.
                Me.CheckBoxBuscarEnSubdirectorios.IsChecked = MiIni.GetBoolean(NombreCortoDeEstaClase, "PermitirBusquedasRecursivasEnSubdirectorios", True)
                Me.CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked = MiIni.GetBoolean(NombreCortoDeEstaClase, "PermitirDirectoriosRaizDeUnidades", True)
                Me.CheckBoxPermitirDirectoriosVacios.IsChecked = MiIni.GetBoolean(NombreCortoDeEstaClase, "PermitirDirectoriosVacios", True)
                Me.CheckBoxPermitirDirectoriosReadOnly.IsChecked = MiIni.GetBoolean(NombreCortoDeEstaClase, "PermitirDirectoriosReadOnly", True)
                Me.CheckBoxPermitirDirectoriosOcultos.IsChecked = MiIni.GetBoolean(NombreCortoDeEstaClase, "PermitirDirectoriosOcultos", False)
                Me.CheckBoxPermitirFicherosVacios.IsChecked = MiIni.GetBoolean(NombreCortoDeEstaClase, "PermitirFicherosVacios", True)
                Me.CheckBoxPermitirFicherosReadOnly.IsChecked = MiIni.GetBoolean(NombreCortoDeEstaClase, "PermitirFicherosReadOnly", True)
                ' The key text, trailing space included, must stay identical to the one written in
                ' GuardarDatosVentanaEnIni or the saved value is not found.
                Me.CheckBoxPermitirFicherosOcultos.IsChecked = MiIni.GetBoolean(NombreCortoDeEstaClase, "PermitirFicherosOcultos ", False)

                ' Each size control is read from the same key it is written to in
                ' GuardarDatosVentanaEnIni, so a value returns to the control it came from; change
                ' both places together.
                Me.UCFiltroTamañoMinimo.ZValor = MiIni.GetInt32(NombreCortoDeEstaClase, "TamañoMaximo", 0)
                Me.UCFiltroTamañoMaximo.ZValor = MiIni.GetInt32(NombreCortoDeEstaClase, "TamañoMinimo", 0)

            End Using

        Catch ex As Exception
            ' Builds a text report (separator, local time, module > class > method, a context
            ' line, exception type and message) and rethrows it as InvalidOperationException with
            ' the original exception as InnerException.
            Using MiStrWriter As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                ' Usar "CurrentCulture" por que si no sale "culture-less" no piden el fichero
                ' de recursos ... msgs.DLLInfraestructura2024.resources'
                ' o bien: msgs.DLLInfraestructura2024.pl-PL.resources porque
                ' con Windows-polaco o ingles (USA), si no pongo "CurrentCulture" se enfada!!!
                ' Los ficheros de recursos si no pongo "CurrentCulture" los busca en:
                ' c:\x64\Debug\DLLProcesadorComandosExternosVersion2018.resources.DLL ya que
                MiStrWriter.WriteLine("----")
                ' The "F" format with CurrentCulture gives the full date and long time in the
                ' user's language; {0,-16} left-aligns the label in 16 characters.
                MiStrWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                MiStrWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                MiStrWriter.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")

                MiStrWriter.WriteLine("----")
                MiStrWriter.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    MiStrWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        MiStrWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        MiStrWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    MiStrWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                MiStrWriter.WriteLine("/ Eof")
                MiStrWriter.Flush()
                ' Thrown inside the Using block; the writer is disposed as the exception leaves
                ' the block, after ToString has already copied its text.
                Throw New System.InvalidOperationException(MiStrWriter.ToString, ex)
            End Using
        End Try
    End Sub


    Private Sub GuardarDatosVentanaEnIni()

        Try
            ' Same store and section naming as LeerDatosVentanaDeIni; they must match for saved
            ' values to be read back.
            Dim NombreCortoDeEstaDll As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreCortoDeEstaClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using MiIni As Dll_Infraestructura2024.Util.Ini.IIniFile = New Dll_Infraestructura2024.Util.Ini.IniFileXml(NombreCortoDeEstaDll)
                ' In Normal state the live bounds are kept; otherwise RestoreBounds, the rectangle
                ' the window returns to from minimized or maximized, is saved instead.
                If Me.WindowState = Windows.WindowState.Normal Then
                    MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_LEFT, Me.Left)
                    MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_TOP, Me.Top)
                    MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_WIDTH, Me.Width)
                    MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' Validar que está dentro de los limites
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left)) Then
                        ' RestoreBounds is Rect.Empty when no restore rectangle is available, and
                        ' Rect.Empty has infinite X, Y, Width and Height, which would be unusable
                        ' on load; the VALOR_WIN_* constants replace them, e.g. Left becomes 20.
                        MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top)) Then
                        MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width)) Then
                        MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height)) Then
                        MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                ' WindowState is saved even when Maximized, so the next load applies the saved
                ' normal bounds and then maximizes, leaving the user a sensible size to restore
                ' to.
                MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim EstadoVentana As Integer = Me.WindowState
                MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_WINDOW_STATE, EstadoVentana)
                ' Enum values are stored as integers and cast back by LeerDatosVentanaDeIni.
                Dim VisibilidadVentana As Integer = Me.Visibility
                MiIni.WriteValue(NombreCortoDeEstaClase, CADENA_WIN_WINDOW_VISIBILITY, VisibilidadVentana)

                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirBusquedasRecursivasEnSubdirectorios", Me.CheckBoxBuscarEnSubdirectorios.IsChecked.Value)
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirDirectoriosRaizDeUnidades", Me.CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked.Value)
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirDirectoriosVacios", Me.CheckBoxPermitirDirectoriosVacios.IsChecked.Value)
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirDirectoriosReadOnly", Me.CheckBoxPermitirDirectoriosReadOnly.IsChecked.Value)
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirDirectoriosOcultos", Me.CheckBoxPermitirDirectoriosOcultos.IsChecked.Value)
                ' These two flags have no control; False is written here and set in ToVO, and
                ' nothing in this class reads them back.
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirDirectoriosQueNoExistenEnDisco", False) ' Puede configurarglo el usuario
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirFicherosVacios", Me.CheckBoxPermitirFicherosVacios.IsChecked.Value)
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirFicherosReadOnly", Me.CheckBoxPermitirFicherosReadOnly.IsChecked.Value)
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirFicherosOcultos ", Me.CheckBoxPermitirFicherosOcultos.IsChecked.Value)
                MiIni.WriteValue(NombreCortoDeEstaClase, "PermitirFicherosQueNoExistenEnDisco", False) ' Puede configurarglo el usuario

                MiIni.WriteValue(NombreCortoDeEstaClase, "TamañoMaximo", Me.UCFiltroTamañoMinimo.ZValor)
                MiIni.WriteValue(NombreCortoDeEstaClase, "TamañoMinimo", Me.UCFiltroTamañoMaximo.ZValor)

                ' Volcar los datos del fichero 'Ini' a disco
                MiIni.Flush()
            End Using
        Catch ex As Exception
            ' Same report format as the read path, with a context line marking a write failure;
            ' the exception leaves the Closing handler.
            Using MiStrWriter As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                ' Usar "CurrentCulture" por que si no sale "culture-less" no piden el fichero
                ' de recursos ... msgs.DLLInfraestructura2024.resources'
                ' o bien: msgs.DLLInfraestructura2024.pl-PL.resources porque
                ' con Windows-polaco o ingles (USA), si no pongo "CurrentCulture" se enfada!!!
                ' Los ficheros de recursos si no pongo "CurrentCulture" los busca en:
                ' c:\x64\Debug\DLLProcesadorComandosExternosVersion2018.resources.DLL ya que
                MiStrWriter.WriteLine("----")
                MiStrWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                MiStrWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                MiStrWriter.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")

                MiStrWriter.WriteLine("----")
                MiStrWriter.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    MiStrWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        MiStrWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        MiStrWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    MiStrWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                MiStrWriter.WriteLine("/ Eof")
                MiStrWriter.Flush()
                Throw New System.InvalidOperationException(MiStrWriter.ToString, ex)
            End Using
        End Try

    End Sub


    ''' <summary>
    ''' Setting DialogResult on a window shown with ShowDialog closes it and makes ShowDialog return
    ''' True, which then runs the Closing save.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        DialogResult = True

    End Sub


    ''' <summary>
    ''' Always enabled; accepting needs no prior validation of the options.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True

    End Sub


    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        ' Closes with False; the options are still saved to the INI by the Closing handler.
        DialogResult = False

    End Sub


    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True

    End Sub


    ''' <summary>
    ''' Clears every option to False and resets both size filters through ZReset, unlike
    ''' MenuHerramientasValoresPorDefecto, which restores the load defaults.
    ''' </summary>
    Private Sub FileNewCmd_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)

        Me.CheckBoxBuscarEnSubdirectorios.IsChecked = False
        Me.CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked = False
        Me.CheckBoxPermitirDirectoriosVacios.IsChecked = False
        Me.CheckBoxPermitirDirectoriosReadOnly.IsChecked = False
        Me.CheckBoxPermitirDirectoriosOcultos.IsChecked = False
        Me.CheckBoxPermitirFicherosVacios.IsChecked = False
        Me.CheckBoxPermitirFicherosReadOnly.IsChecked = False
        Me.CheckBoxPermitirFicherosOcultos.IsChecked = False

        Me.UCFiltroTamañoMinimo.ZReset()
        Me.UCFiltroTamañoMaximo.ZReset()
    End Sub


    Private Sub FileNewCmd_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True

    End Sub


    Private Sub MenuHerramientasValoresPorDefecto_Click(sender As Object, e As RoutedEventArgs)

        ' Same values as the GetBoolean defaults in LeerDatosVentanaDeIni.
        Me.CheckBoxBuscarEnSubdirectorios.IsChecked = True
        Me.CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked = True
        Me.CheckBoxPermitirDirectoriosVacios.IsChecked = True
        Me.CheckBoxPermitirDirectoriosReadOnly.IsChecked = True
        Me.CheckBoxPermitirDirectoriosOcultos.IsChecked = False
        Me.CheckBoxPermitirFicherosVacios.IsChecked = True
        Me.CheckBoxPermitirFicherosReadOnly.IsChecked = True
        Me.CheckBoxPermitirFicherosOcultos.IsChecked = False

        Me.UCFiltroTamañoMinimo.ZReset()
        Me.UCFiltroTamañoMaximo.ZReset()
    End Sub


    ''' <summary>
    ''' Takes a snapshot of the controls at call time; the two not-on-disk flags are fixed at False,
    ''' and the sizes come straight from each control's ZValor.
    ''' </summary>
    Public Function ToVO() As Wpf_Dll_Libreria_2024.Util.Ficheros.Busquedas.OpcionesDeBusquedaVO


        Dim o As New Wpf_Dll_Libreria_2024.Util.Ficheros.Busquedas.OpcionesDeBusquedaVO
        o.PermitirBusquedasRecursivasEnSubdirectorios = Me.CheckBoxBuscarEnSubdirectorios.IsChecked.Value
        o.PermitirDirectoriosRaizDeUnidades = Me.CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked.Value
        o.PermitirDirectoriosVacios = Me.CheckBoxPermitirDirectoriosVacios.IsChecked.Value
        o.PermitirDirectoriosReadOnly = Me.CheckBoxPermitirDirectoriosReadOnly.IsChecked.Value
        o.PermitirDirectoriosOcultos = Me.CheckBoxPermitirDirectoriosOcultos.IsChecked.Value
        o.PermitirDirectoriosQueNoExistenEnDisco = False ' Puede configurarglo el usuario
        o.PermitirFicherosVacios = Me.CheckBoxPermitirFicherosVacios.IsChecked.Value
        o.PermitirFicherosReadOnly = Me.CheckBoxPermitirFicherosReadOnly.IsChecked.Value
        o.PermitirFicherosOcultos = Me.CheckBoxPermitirFicherosOcultos.IsChecked.Value
        o.PermitirFicherosQueNoExistenEnDisco = False ' Puede configurarglo el usuario

        o.TamañoMinimo = Me.UCFiltroTamañoMinimo.ZValor
        o.TamañoMaximo = Me.UCFiltroTamañoMaximo.ZValor

        Return o
    End Function


    ''' <summary>
    ''' Nothing leaves the controls unchanged, and the VO's not-on-disk flags are ignored. Calling
    ''' this after Initialized replaces the values loaded from the INI, and these are then saved on
    ''' close.
    ''' </summary>
    Public Sub FromVO(paramObjetoVentanaOpcionesDeBusquedaVO As Wpf_Dll_Libreria_2024.Util.Ficheros.Busquedas.OpcionesDeBusquedaVO)
        If paramObjetoVentanaOpcionesDeBusquedaVO IsNot Nothing Then
            Me.CheckBoxBuscarEnSubdirectorios.IsChecked = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirBusquedasRecursivasEnSubdirectorios
            Me.CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosRaizDeUnidades
            Me.CheckBoxPermitirDirectoriosVacios.IsChecked = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosVacios
            Me.CheckBoxPermitirDirectoriosReadOnly.IsChecked = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosReadOnly
            Me.CheckBoxPermitirDirectoriosOcultos.IsChecked = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosOcultos
            Me.CheckBoxPermitirFicherosVacios.IsChecked = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosVacios
            Me.CheckBoxPermitirFicherosReadOnly.IsChecked = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosReadOnly
            Me.CheckBoxPermitirFicherosOcultos.IsChecked = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosOcultos

            Me.UCFiltroTamañoMinimo.ZValor = paramObjetoVentanaOpcionesDeBusquedaVO.TamañoMinimo
            Me.UCFiltroTamañoMaximo.ZValor = paramObjetoVentanaOpcionesDeBusquedaVO.TamañoMaximo

        End If
    End Sub

End Class
