' Help dialog for the author form that fills a read-only help text box and remembers its own
' placement between runs. When the window is initialized, its position, size, topmost flag and
' window state are read from an INI file; when it is closing, they are written back. Both methods
' use the same file name (the module name without its extension) and the same section (this type's
' name), so every value written on close is read back on the next open. INI errors are shown in a
' message box and swallowed, so the window still opens or closes. The close command handlers shut
' the window, which in turn triggers the save on closing.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Ini

''' <summary>
''' Ventana de ayuda
''' </summary>
''' <remarks>Creado 16/09/2020 Modificado 25/09/2020</remarks>
Friend Class Uc_Wpf_Autor_WinAyudaDialog

    ''' <summary>
    ''' Runs after Initialized, so the INI placement is already applied when the help text is
    ''' loaded. Setting the selection start and length to 0 leaves the caret at the top with nothing
    ''' selected, so the text opens scrolled to its first line.
    ''' </summary>
    Private Sub UC_AutorAyudaForm_Load(sender As Object, e As EventArgs) Handles Me.Loaded
        TextBoxAyuda.Text = AyudaContenidosMontarTexto()
        TextBoxAyuda.SelectionStart = 0
        TextBoxAyuda.SelectionLength = 0

    End Sub

#Region "Gestion_INI_Ventana"

    ''' <summary>
    ''' Initialized fires before Loaded, so the stored size and position are applied before the
    ''' window is first rendered. The field setup runs before the INI read so that the read values
    ''' are applied last.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()

        'Aquí leo el fichero Ini
        '*******************************
        LeerDatosVentanaDeIni()

    End Sub

    'Este método se lanza cuando se cierra el formulario 
    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        'Aquí guardo el fichero Ini
        '*******************************
        GuardarDatosVentanaEnIni()

    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try
            ' For a module named "X.dll" this yields "X". The save method builds the same name, so
            ' both methods open the same file.
            Dim NombreFicheroIni As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name) 'Cojo solo el nombre no la extensión
            Dim SeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using objIniFile As New IniFile(NombreFicheroIni)
                ' Restores the size and position only when the stored Left is greater than 0, with
                ' 0 passed as the default. For example, Left=120 restores all four values, but
                ' Left=0 or a negative Left leaves Width and Height at their XAML values as well.
                If objIniFile.GetDouble(SeccionIni, "Left", 0) > 0 Then
                    ' When the window is centred on its owner, the stored Left and Top are skipped
                    ' so that WPF centring decides the position; the width and height are still
                    ' restored.
                    If Not WindowStartupLocation = WindowStartupLocation.CenterOwner Then
                        Left = objIniFile.GetDouble(SeccionIni, "Left", 0)
                        Top = objIniFile.GetDouble(SeccionIni, "Top", 0)
                    End If
                    Width = objIniFile.GetDouble(SeccionIni, "Width", 0)
                    Height = objIniFile.GetDouble(SeccionIni, "Height", 0)
                End If
                Topmost = objIniFile.GetBoolean(SeccionIni, "Topmost", False)
                ' The state is stored as the integer value of the WindowState enum (Normal=0,
                ' Minimized=1, Maximized=2), matching how the save method writes it; 0 is the
                ' default, so a missing key gives Normal.
                WindowState = CType(objIniFile.GetInt32(SeccionIni, "WindowState", 0), WindowState)
                ' A dialog saved while minimized is reopened as Normal so that it does not start
                ' out of sight.
                If WindowState = WindowState.Minimized Then WindowState = WindowState.Normal
            End Using

        Catch ex As Exception
            '01/01/2016 --> Mensaje de error
            '************************************
            Dim strMensaje As String
            Dim strTituloMensaje As String
            Dim MessageBoxButton As MessageBoxButton
            Dim MessageBoxImage As MessageBoxImage
            Dim MessageBoxResult As MessageBoxResult
            Dim MessageBoxOptions As MessageBoxOptions

            strTituloMensaje = "Error"
            Using swMensaje = New StringWriter
                ' GetCurrentMethod here still reports this method, so the message names
                ' module>type>LeerDatosVentanaDeIni. The exception is not rethrown, so the window
                ' keeps its XAML defaults and carries on loading.
                swMensaje.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                swMensaje.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                swMensaje.WriteLine("Error no previsto.")
                swMensaje.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                swMensaje.WriteLine("En principio, se puede ignorar este error ")
                swMensaje.WriteLine("Mensaje de error del sistema:")
                swMensaje.WriteLine("[{0}]", ex.Message)
                swMensaje.WriteLine("/Eof")
                swMensaje.Flush()
                strMensaje = swMensaje.ToString()
            End Using
            MessageBoxButton = MessageBoxButton.OK
            MessageBoxImage = MessageBoxImage.Error
            MessageBoxResult = MessageBoxResult.OK
            MessageBoxOptions = MessageBoxOptions.None
            MessageBox.Show(strMensaje, strTituloMensaje, MessageBoxButton, MessageBoxImage, MessageBoxResult, MessageBoxOptions)
        End Try
    End Sub

    ''' <summary>
    ''' Called from Closing on every close, so the last placement always overwrites the previous one
    ''' in the same section.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim NombreFicheroIni As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name) 'Cojo solo el nombre no la extensión
            Dim SeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using objIniFile As New IniFile(NombreFicheroIni)
                ' In the Normal state the live bounds are saved. In any other state RestoreBounds
                ' is saved instead, so a maximized window stores its normal-size rectangle. On the
                ' next open that rectangle is restored first and then WindowState=2 maximizes it,
                ' which means un-maximizing returns the window to its earlier size.
                If Me.WindowState = WindowState.Normal Then
                    objIniFile.WriteValue(SeccionIni, "Left", Me.Left)
                    objIniFile.WriteValue(SeccionIni, "Top", Me.Top)
                    objIniFile.WriteValue(SeccionIni, "Width", Me.Width)
                    objIniFile.WriteValue(SeccionIni, "Height", Me.Height)
                Else
                    objIniFile.WriteValue(SeccionIni, "Left", Me.RestoreBounds.Left)
                    objIniFile.WriteValue(SeccionIni, "Top", Me.RestoreBounds.Top)
                    objIniFile.WriteValue(SeccionIni, "Width", Me.RestoreBounds.Width)
                    objIniFile.WriteValue(SeccionIni, "Height", Me.RestoreBounds.Height)
                End If

                objIniFile.WriteValue(SeccionIni, "Topmost", Me.Topmost)
                ' The state is written as an integer string so that it can be read back with
                ' GetInt32 and cast to WindowState.
                objIniFile.WriteValue(SeccionIni, "WindowState", CInt(Me.WindowState).ToString())

                ' The values are flushed explicitly before the Using block disposes the INI
                ' object.
                objIniFile.Flush()
            End Using

        Catch ex As Exception
            '01/01/2016 --> Mensaje de error
            '************************************
            Dim strMensaje As String
            Dim strTituloMensaje As String
            Dim MessageBoxButton As MessageBoxButton
            Dim MessageBoxImage As MessageBoxImage
            Dim MessageBoxResult As MessageBoxResult
            Dim MessageBoxOptions As MessageBoxOptions

            strTituloMensaje = "Error"
            Using swMensaje = New StringWriter
                ' Same report as the read path, but labelled ESCRITURA. The exception is swallowed
                ' so that closing the window is never blocked by an INI failure.
                swMensaje.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                swMensaje.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                swMensaje.WriteLine("Error no previsto.")
                swMensaje.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                swMensaje.WriteLine("En principio, se puede ignorar este error ")
                swMensaje.WriteLine("Mensaje de error del sistema:")
                swMensaje.WriteLine("[{0}]", ex.Message)
                swMensaje.WriteLine("/Eof")
                swMensaje.Flush()
                strMensaje = swMensaje.ToString()
            End Using
            MessageBoxButton = MessageBoxButton.OK
            MessageBoxImage = MessageBoxImage.Error
            MessageBoxResult = MessageBoxResult.OK
            MessageBoxOptions = MessageBoxOptions.None
            MessageBox.Show(strMensaje, strTituloMensaje, MessageBoxButton, MessageBoxImage, MessageBoxResult, MessageBoxOptions)
        End Try
    End Sub
#End Region

#Region "Montar_el_texto_a_visualizar_en_ayuda"

    ''' <summary>
    ''' Montar el texto a visualizar en ayuda
    ''' </summary>
    ''' <returns>
    ''' Devuelve una cadena de texto con el contenido de la ayuda
    ''' </returns>
    ''' <remarks>Creado 06/02/2017 Modificado 06/02/2017</remarks>
    Protected Function AyudaContenidosMontarTexto() As String

        ' Builds the whole help text in memory. Each field section is a title, an underline and
        ' its description, followed by two blank lines. To change what the dialog shows, edit only
        ' this method, since the Loaded handler copies its return value into the text box
        ' unchanged.
        Using swAyuda = New StringWriter
            'Explicación de las propiedades
            swAyuda.WriteLine("El autor ( o publicador)")
            swAyuda.WriteLine("=============")
            swAyuda.WriteLine("El autor,  es la persona (o la organización) que crea el documento")
            swAyuda.WriteLine("El publicador,  es la persona (o la organización) que coloca el documento en la Red")
            swAyuda.WriteLine()
            swAyuda.WriteLine()

            swAyuda.WriteLine("Nombre")
            swAyuda.WriteLine("=============")
            swAyuda.WriteLine("El nombre del autor ( o publicador)")
            swAyuda.WriteLine()
            swAyuda.WriteLine()

            swAyuda.WriteLine("Compañía")
            swAyuda.WriteLine("=============")
            swAyuda.WriteLine("La compañía donde trabaja o a la que pertenece el autor")
            swAyuda.WriteLine("Puede dejarse en blanco")
            swAyuda.WriteLine()
            swAyuda.WriteLine()

            swAyuda.WriteLine("Web personal")
            swAyuda.WriteLine("=============")
            swAyuda.WriteLine("La Web personal del autor ( o publicador)")
            swAyuda.WriteLine("Puede dejarse en blanco")
            swAyuda.WriteLine()
            swAyuda.WriteLine()

            swAyuda.WriteLine("Correo")
            swAyuda.WriteLine("=============")
            swAyuda.WriteLine("El correo electrónico del autor ( o publicador)")
            swAyuda.WriteLine("Puede dejarse en blanco")
            swAyuda.WriteLine()
            swAyuda.WriteLine()

            swAyuda.WriteLine("Comentarios")
            swAyuda.WriteLine("=============")
            swAyuda.WriteLine("Algún comentario sobre el autor")
            swAyuda.WriteLine("Por ejemplo:")
            swAyuda.WriteLine(" * Desarrollador 5 estrellas de Microsoft")
            swAyuda.WriteLine(" * Fundador de la agrupación amigos de la música")
            swAyuda.WriteLine("Puede dejarse en blanco")
            swAyuda.WriteLine()
            swAyuda.WriteLine()

            ' After the field sections comes the button menu. Each button entry is separated by a
            ' single blank line rather than two.
            swAyuda.WriteLine("================")
            swAyuda.WriteLine("Menú de botones")
            swAyuda.WriteLine("================")
            swAyuda.WriteLine()
            '================
            'Botón de "Nuevo"
            swAyuda.WriteLine("Nuevo")
            swAyuda.WriteLine("==============")
            swAyuda.WriteLine("Borra TODO, es decir, borra todo el contenido de los cuadros de texto de la pantalla")
            swAyuda.WriteLine()
            '================
            'Botón de "Grabar" fichero
            swAyuda.WriteLine("Grabar")
            swAyuda.WriteLine("==============")
            swAyuda.WriteLine("Permite guardar en un fichero en disco, los datos del autor.")
            swAyuda.WriteLine("La idea es poder recuperarlos mas adelante")
            swAyuda.WriteLine()
            '================
            'Botón de "Abrir" fichero
            swAyuda.WriteLine("Abrir ")
            swAyuda.WriteLine("==============")
            swAyuda.WriteLine("Permite acceder a los datos de un autor que estén grabados en un fichero en disco")
            swAyuda.WriteLine()
            '================
            'Botón de "Copiar"
            swAyuda.WriteLine("Copiar")
            swAyuda.WriteLine("==============")
            swAyuda.WriteLine("Copia el contenido del control en el portapapeles")
            swAyuda.WriteLine()
            '================
            'Botón de "Pegar"
            swAyuda.WriteLine("Pegar")
            swAyuda.WriteLine("==============")
            swAyuda.WriteLine("Pega el contenido del portapapeles en la ficha")
            swAyuda.WriteLine()
            '================
            'Botón de "Ayuda"
            swAyuda.WriteLine("Ayuda.")
            swAyuda.WriteLine("==============")
            swAyuda.WriteLine("Muestra esta pantalla de ayuda, que estas leyendo ahora mismo.")
            swAyuda.WriteLine()
            swAyuda.Flush()
            Return swAyuda.ToString()
        End Using

    End Function

#End Region

#Region "Cierra_la_ventana"

    ''' <summary>
    ''' Always returns true, so the close command is never disabled for this window.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True

    End Sub

    ''' <summary>
    ''' Close raises Closing, so the window placement is saved to the INI file before the dialog
    ''' goes away.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Close()

    End Sub

#End Region

End Class
