' Restores this dialog's size, position, topmost flag and window state from an INI file when it
' initializes, and saves them back when it closes. The file name comes from the module and the
' section from the class name. Accept and Cancel command bindings set the dialog result and hide
' the window, and Accept is enabled only while the embedded author control reports valid data. The
' author type, loading and reading of the author's data are passed straight through to that
' embedded control.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports Wpf_Dll_Libreria_2024.LayerModelo


Friend Class Uc_Wpf_Autor_WinEntradaDatosDialog

#Region "CONSTRUCTOR"

    Public Sub New()


        MyBase.New()

        InitializeComponent()


    End Sub

#End Region


#Region "GESTIO DE EVENTOS"

    ''' <summary>
    ''' Restoring the saved geometry here means it runs as soon as the window finishes initializing.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        LeerDatosVentanaDeIni()
    End Sub


    ''' <summary>
    ''' Closing is also raised when a modal dialog closes because its result was set, so both Accept
    ''' and Cancel save the geometry.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub


    ''' <summary>
    ''' -->> lectura de datos <<--
    ''' En Funcion De Los Datos Grabados En Fichero 'INI', Se Establece 
    ''' El Tamaño, La Posicion Y El Modo Inicial De Funcionamiento 
    ''' En Pantalla, (Normal, Maximizada, Minimizada ).
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try

            ' Takes the module's file name without its extension as the INI name, so a module
            ' "Libreria.dll" uses "Libreria".
            Dim NombreFichero As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            ' The section is the declaring class name, so every instance of this dialog shares one
            ' section.
            Dim NombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name

            Using pCfg As New Dll_Infraestructura2024.Util.Ini.IniFile(NombreFichero)

                ' A stored Left greater than 0 is the sign that geometry was saved. A missing key
                ' reads 0, and so does a window saved at Left 0 or further left, and in both cases
                ' the XAML size and position stay as they are.
                If pCfg.GetDouble(NombreSeccion, "Left", 0) > 0 Then

                    ' Position is restored only when the window is not set to open centred; the
                    ' size is restored either way.
                    If Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterScreen Then
                        Me.Left = pCfg.GetDouble(NombreSeccion, "Left", 0)
                        Me.Top = pCfg.GetDouble(NombreSeccion, "Top", 0)
                    End If

                    Me.Width = pCfg.GetDouble(NombreSeccion, "Width", 0)
                    Me.Height = pCfg.GetDouble(NombreSeccion, "Height", 0)
                End If

                ' Topmost and WindowState are read even when no geometry was saved; missing keys
                ' give False and 0, which is WindowState.Normal.
                Me.Topmost = pCfg.GetBoolean(NombreSeccion, "Topmost", False)
                Me.WindowState = CType(pCfg.GetInt32(NombreSeccion, "WindowState", 0), WindowState)
                ' A dialog reopened minimized would be hard to find, so a saved Minimized state
                ' opens as Normal instead.
                If Me.WindowState = Windows.WindowState.Minimized Then Me.WindowState = Windows.WindowState.Normal

            End Using

        Catch ex As Exception
            ' A read failure only shows this message; the window still opens with whatever values
            ' were applied before the error.
            Dim CajonMensaje As String = "Error"
            Dim pTextoMensaje As String
            Dim BotonMensaje As MessageBoxButton
            Dim IconoMensaje As MessageBoxImage
            Dim ResultadoMensaje As MessageBoxResult
            Dim Opciones As MessageBoxOptions

            Using pEscritor As New IO.StringWriter()
                pEscritor.WriteLine("ERROR EN: >{0}>{1}>{2}",
                                    System.Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                                    System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                                    System.Reflection.MethodInfo.GetCurrentMethod().Name)
                ' Now is local time, so it is converted to UTC for the report.
                pEscritor.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                pEscritor.WriteLine("Error no previsto.")
                pEscritor.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                pEscritor.WriteLine("En principio, se puede ignorar este error ")
                pEscritor.WriteLine("Mensaje de error del sistema:")
                pEscritor.WriteLine("[{0}]", ex.Message)
                pEscritor.WriteLine("/Eof")
                pEscritor.Flush()
                pTextoMensaje = pEscritor.ToString
            End Using

            BotonMensaje = MessageBoxButton.OK
            IconoMensaje = MessageBoxImage.Error
            ResultadoMensaje = MessageBoxResult.OK
            Opciones = MessageBoxOptions.None

            MessageBox.Show(pTextoMensaje, CajonMensaje, BotonMensaje,
                            IconoMensaje, ResultadoMensaje, Opciones)
        End Try
    End Sub

    ''' <summary>
    ''' -->> grabacion de datos <<--
    ''' Almacena En Un Fichero 'INI', La Posicion, Tamaño Y Modo De 
    ''' Funcionamiento De La Pantalla (Normal, Maximizada, Minimizada ).
    ''' Util Para Grabar La Configuracion De La Ultima Sesion Del Programa.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim NombreFichero As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            Dim NombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name


            Using pCfg As New Dll_Infraestructura2024.Util.Ini.IniFile(NombreFichero)

                ' grabamos siempre en coordenadas "normalizadas", como si la ventana estuviese restaurada
                If Me.WindowState = Windows.WindowState.Normal Then
                    pCfg.WriteValue(NombreSeccion, "Left", Me.Left)
                    pCfg.WriteValue(NombreSeccion, "Top", Me.Top)
                    pCfg.WriteValue(NombreSeccion, "Width", Me.Width)
                    pCfg.WriteValue(NombreSeccion, "Height", Me.Height)
                Else
                    ' When maximized or minimized, RestoreBounds holds the normal-state rectangle,
                    ' so the next read always gets a usable restored size.
                    pCfg.WriteValue(NombreSeccion, "Left", Me.RestoreBounds.Left)
                    pCfg.WriteValue(NombreSeccion, "Top", Me.RestoreBounds.Top)
                    pCfg.WriteValue(NombreSeccion, "Width", Me.RestoreBounds.Width)
                    pCfg.WriteValue(NombreSeccion, "Height", Me.RestoreBounds.Height)
                End If

                pCfg.WriteValue(NombreSeccion, "Topmost", Me.Topmost)
                ' The state is stored as its integer value (0 Normal, 1 Minimized, 2 Maximized)
                ' and read back with GetInt32.
                pCfg.WriteValue(NombreSeccion, "WindowState", CInt(Me.WindowState).ToString)
                pCfg.Flush()

            End Using


        Catch ex As Exception

            ' A write failure is reported but does not stop the window from closing.
            Dim CajonMensaje As String = "Error"
            Dim pTextoMensaje As String
            Dim BotonMensaje As MessageBoxButton
            Dim IconoMensaje As MessageBoxImage
            Dim ResultadoMensaje As MessageBoxResult
            Dim Opciones As MessageBoxOptions

            Using pEscritor As New IO.StringWriter()
                pEscritor.WriteLine("ERROR EN: >{0}>{1}>{2}",
                                    System.Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                                    System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                                    System.Reflection.MethodInfo.GetCurrentMethod().Name)
                pEscritor.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                pEscritor.WriteLine("Error no previsto.")
                pEscritor.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                pEscritor.WriteLine("En principio, se puede ignorar este error ")
                pEscritor.WriteLine("Mensaje de error del sistema:")
                pEscritor.WriteLine("[{0}]", ex.Message)
                pEscritor.WriteLine("/Eof")
                pEscritor.Flush()
                pTextoMensaje = pEscritor.ToString
            End Using

            BotonMensaje = MessageBoxButton.OK
            IconoMensaje = MessageBoxImage.Error
            ResultadoMensaje = MessageBoxResult.OK
            Opciones = MessageBoxOptions.None

            MessageBox.Show(pTextoMensaje, CajonMensaje, BotonMensaje,
                            IconoMensaje, ResultadoMensaje, Opciones)

        End Try

    End Sub

#Region "COMMAND BINDINGS"

    ''' <summary>
    ''' Setting DialogResult to True makes the ShowDialog call of the caller return True.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        DialogResult = True
        MyBase.Hide()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' WPF re-queries this as input changes, so Accept stays disabled until the embedded author
    ''' control reports IsValid.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.Uc_EntraUnAutor.IsValid
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A False result makes the caller's ShowDialog return False, so callers discard any edits.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        DialogResult = False
        Me.Hide()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Cancel is always available, even when the entered data is invalid.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub


#End Region

#End Region

#Region "PROPIEDADES"

#Region "PROPIEDAD PUBLICA TIPODEAUTOR"

    ''' <summary>
    ''' The type lives in the embedded control. Setting it also rebuilds the window title from the
    ''' group box header as it stands after the assignment, so a header "Autor" gives " Datos Autor
    ''' Dialog ".
    ''' </summary>
    Public Property ZTipoDeAutor As EnumTipoAutor
        Get
            Return Me.Uc_EntraUnAutor.ZTipoDeAutor
        End Get
        Set(value As EnumTipoAutor)
            Me.Uc_EntraUnAutor.ZTipoDeAutor = value
            Me.Title = $" Datos {CType(Me.Uc_EntraUnAutor.GroupBoxDatosPersonales, HeaderedContentControl).Header} Dialog "
        End Set

    End Property


#End Region

#End Region

#Region "MÉTODOS PUBLICOS EXPUESTOS"

    ''' <summary>
    ''' Loads an existing author into the embedded control for editing.
    ''' </summary>
    Public Sub ZFromVO(pObjVO As UnAutorVO)
        Me.Uc_EntraUnAutor.ZFromVO(pObjVO)
    End Sub

    ''' <summary>
    ''' Builds the author value object from what is currently entered in the embedded control.
    ''' </summary>
    Public Function ZToVO() As UnAutorVO
        Return Me.Uc_EntraUnAutor.ZToVO
    End Function


#End Region

End Class
