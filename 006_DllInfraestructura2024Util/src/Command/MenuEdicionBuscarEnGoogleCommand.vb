#Region "Framework"
#End Region
Imports System.IO
Imports System.Windows

Namespace Command
''' <summary>
''' Recojer el texto que este seleccionado,
''' Cargar el [Process] del navegador de internet [google]
''' </summary>
Public NotInheritable Class MenuEdicionBuscarEnGoogleCommand
    Inherits DelegateCommand
    ''' <summary>
    ''' KeyGesture is Nothing, so this command has no shortcut.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        campoExecuteAction = AddressOf CmdExecute
        campoCanExecuteAction = AddressOf CmdCanExecute
        ComandoNombre = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        ComandoDescripcion = "Buscar el texto seleccionado en Google"
        DispararEventosExecuterStartCompleted = False
        KeyGesture = Nothing
        TextoParaInterfazUsuario = "Buscar en Google"
    End Sub

    Private Sub CmdExecute(parameter As Object)
        If parameter IsNot Nothing Then
            Dim pantallaText As System.Windows.Controls.TextBox = Nothing
            Try
                pantallaText = TryCast(parameter, System.Windows.Controls.TextBox)
                If pantallaText IsNot Nothing Then
                    If pantallaText.Text.Length > 0 Then
                        ' Nothing happens without a selection, although CanExecute enables the
                        ' command for any non-empty text.
                        If pantallaText.SelectionLength > 0 Then
                            '----------------------------------------------
                            'Hay [Texto] seleccionado en el [TextBox]
                            '----------------------------------------------
                            AuxMenuEdicionBuscarEnGoogle(pantallaText.SelectedText)
                        End If
                    End If
                End If
            Catch ex As Exception
                '----------------------------------------------
                'ALGUN IDIOTA DIJO
                ' NO VAYAS AL INFIERNO, NO OLVIDES DEJAR VACIO EL CATCH 
                'QUE EL DIOS DEL AMOR TE PERDONARÁ TODOS TUS PECADOS
                '----------------------------------------------
            Finally
                '"Destruir" el TextBox
                If pantallaText IsNot Nothing Then
                    pantallaText = Nothing
                End If
            End Try
        End If
    End Sub
    Private Shared Sub AuxMenuEdicionBuscarEnGoogle(paramCadenaQueSeBusca As String)
        '----------------------------
        'Lanzar el proceso del buscador
        'GOOGLE.ES , ,Bing ,etc
        '----------------------------

        'Aqui le damos la direccion de busqueda con el boton pulsado por el cliente.
        'IMPORTANTE, REEMPLAZAR LOS ESPACIOS BLANCOS POR EL SIGNO [+]
        Try
            Dim dadosWebSearch As String = paramCadenaQueSeBusca
            ' Trim comes first, so leading and trailing spaces never turn into plus signs.
            dadosWebSearch = dadosWebSearch.Trim
            ' EscapeDataString turns each space into %20, which then becomes "+". For example, "
            ' hola mundo " gives "hola+mundo", and "a&b c" gives "a%26b+c".
            dadosWebSearch = Uri.EscapeDataString(dadosWebSearch).Replace("%20", "+")
            ' The same escaped query is used for both searches below.
            Dim stringDadosWebSearch As String = String.Format("https://www.bing.com/search?q={0}&form=NPCTXT", dadosWebSearch)
            '------------------------------------------------
            'OJO AL PARCHE: AQUI ESTAMOS ABRIENDO bing.com
            'PARA INICIAR EL PORTAL Y ACEPTAR LAS COOKIES
            '------------------------------------------------
            Using webPostSearch As New Util.Command.InternetProcessStartUrlCommnad
                ' This is the first of two browser launches. If it throws, the second one never
                ' runs.
                webPostSearch.Execute(stringDadosWebSearch)
            End Using
            '------------------------------------------------
            'Abrirlo de nuevo, pero con el valor del URL BUSCADO
            '------------------------------------------------
            stringDadosWebSearch = String.Format("https://www.google.es/search?q={0}", dadosWebSearch)
            ' The second launch uses the same query with the other search address.
            Using webPostSearch As New Util.Command.InternetProcessStartUrlCommnad
                webPostSearch.Execute(stringDadosWebSearch)
            End Using
        Catch ex As Exception
            ' Any failure in either launch shows an error box. The box gives the module, class and
            ' method names taken by reflection, the UTC time and the exception message.
            Const tituloAviso As String = "Error"
            Dim mensajeAviso As String
            Using sw As New StringWriter
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                ' The local time is converted to UTC before it is shown.
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("El proceso de búsqueda en BING ha fallado.")
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)

                sw.WriteLine("/Eof")
                sw.Flush()
                mensajeAviso = sw.ToString
            End Using
            Dim resultadoMensaje As MessageBoxResult = MessageBox.Show(mensajeAviso, tituloAviso, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub
    ''' <summary>
    ''' The command is enabled for any non-empty text, even with no selection. In that case
    ''' CmdExecute does nothing.
    ''' </summary>
    Private Function CmdCanExecute(parameter As Object) As Boolean
        Dim laRespuesta As Boolean = False
        If parameter IsNot Nothing Then
            Dim pantallaText As System.Windows.Controls.TextBox = TryCast(parameter, Windows.Controls.TextBox)
            If pantallaText IsNot Nothing Then
                If pantallaText.Text.Length > 0 Then
                    laRespuesta = True
                End If
            End If
        End If
        Return laRespuesta
    End Function
    'To detect redundant calls
    Private _disposedValue As Boolean
    '/' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            _disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub
End Class
End Namespace
