Imports System.IO
Imports System.Windows
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Command


''' <summary>
''' Clase auxiliar para mover/administrar todo lo relacioando con el menu de Ayuda.
''' </summary>
Friend NotInheritable Class WpfMenuAyuda
    Implements IDisposable

#Region "BLOQUE MENU HELP"

#Region "  Atributo ' Semáforos '  "

    ''' <summary>
    ''' Semaforo de comportamiento del sonido
    ''' </summary>
    Private Shared SEMAFORO_SUENA_HELP As Boolean = True

#End Region

#Region "  Porpiedades "

    ''' <summary>
    ''' Owner que guardaré para que cuando lance las ventanas/Dialog esten activas en el taskBar
    ''' </summary>
    ''' <value>Ventana que saca pantalla</value>
    ''' <returns>La ventana que es el owner (ventana principal)</returns>
    Private Property Owner As Window = Nothing

#End Region

#Region "  Constructor con Parámetros"

    ''' <summary>Contructor con Parámetros. </summary>
    ''' <param name="paramVentanaPadre">La ventana Padre, yo quiero que desde la ventana Monitor(s)</param>
    Public Sub New(paramVentanaPadre As Window)
        ' The owner may be Nothing, in which case the help windows open without an owner.
        MyBase.New()
        Me.Owner = Nothing
        Me.Owner = paramVentanaPadre
    End Sub

#End Region

#Region "Método Privados"

    ''' <summary>
    ''' Lanza de forma controlada las ventanas, controlando la ventana y su padre
    ''' </summary>
    ''' <param name="paramVentanaQueSeMuestra">Ventana que se debe pintar</param>
    Private Sub AccionLanzaVentana(paramVentanaQueSeMuestra As Window)
        ' A window given as Nothing is ignored without any message.
        If (paramVentanaQueSeMuestra Is Nothing) Then
            ' No hago nada , de forma que no saco ninguna ventana 
        Else
            Dim ventana As Window = paramVentanaQueSeMuestra
            If (Me.Owner Is Nothing) Then
            Else
                ' An owned window stays above the main window and minimizes with it.
                ventana.Owner = Me.Owner
            End If
            ' Me lanzo para que cuando operando en esta ventana se termine...
            ventana.ShowDialog()
            ' Once ShowDialog has returned, the dialog has ended. A closed WPF window cannot be
            ' shown again, so each menu action creates a new one.
            ventana.Close()
        End If
    End Sub

#End Region

#Region "Menú Ayuda "

    ''' <summary>
    ''' Lanza la ventana de la Ayuda
    ''' </summary>
    Friend Sub AccionMenuAyudaContenidos()
        ' Evitamos activar el sonido del helo, al hacerlo por código ¿¿??
        If (WpfMenuAyuda.SEMAFORO_SUENA_HELP = True) Then
            ' This flag is shared by all instances. Once Help contents has been opened it stays
            ' False for the rest of the process, since nothing here sets it back.
            WpfMenuAyuda.SEMAFORO_SUENA_HELP = False
        End If

        Dim windowAyudaContenidos As WindowAyudaContenidos = New WindowAyudaContenidos()
        Me.AccionLanzaVentana(windowAyudaContenidos)
    End Sub

    ''' <summary>
    ''' El menu ayuda lanza una página de internet.
    ''' </summary>
    ''' <remarks>
    ''' Por defecto es Google con la información exacta.
    ''' Yo le voy a poner que sea la Wikypedia
    ''' </remarks>
    Friend Shared Sub AccionMenuAyudaWikypedia()
        Try
            ' Using disposes the launcher right after Execute.
            Using navegador As InternetProcessStartUrlCommnad = New InternetProcessStartUrlCommnad()
                navegador.Execute("https://es.wikipedia.org/")
            End Using

        Catch ex As Exception
            ' Failures are only logged, under the module name, and the user sees no message.
            Using log As LogAplicacion2020 = New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                log.WriteEntryError(ex.Message,)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Muestra la Pantalla de Ayuda Licencia
    ''' </summary>
    Friend Sub AccionMenuAyudaLicencia()
        Dim windowAyudaLicencia As New WindowAyudaLicencia()
        Me.AccionLanzaVentana(windowAyudaLicencia)
    End Sub

    ''' <summary>
    ''' Muestra la Pantalla de Ayuda Soporte Técnico
    ''' </summary>
    Friend Sub AccionMenuAyudaSoporteTecnico()
        Dim windowAyudaSiHaySoporteTecnico As New WindowAyudaSiHaySoporteTecnico()
        Me.AccionLanzaVentana(windowAyudaSiHaySoporteTecnico)
    End Sub

    Friend Sub AccionMenuAyudaAcercaDe()
        Dim windowAyudaAcercaDe As New WindowAyudaAcercaDe()
        Me.AccionLanzaVentana(windowAyudaAcercaDe)
    End Sub

    Friend Shared Sub AccionMenuAyudaInformarError()
        ' Shared, so it needs no owner window.
        WpfLanzarCorreoInformarDeUnBug.InformarDeUnBug()
    End Sub

#End Region

#End Region

#Region "LANZAR (herramientas) - Menu Ayuda"

#Region "Herramientas de Windows"

#Region "  Información del Sistema "

    ''' <summary>
    ''' Lanza Información del Sistema instalado
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfLanzarAyudaHerramientaInformacionDelSistema()
        Dim respuesta As Controls.ValidationResult
        ' The launcher reports failure through the result instead of throwing, and an invalid
        ' result shows its ErrorContent in an error box. The other tool actions below follow the
        ' same pattern.
        respuesta = Global.Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaInformacionDelSistema.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#Region "  Monitor de Recursos "

    ''' <summary>
    ''' Lanza una herramienta de Windows Monitor de Recursos
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaMonitorDeRecursos()
        Dim respuesta As Controls.ValidationResult
        respuesta = Global.Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaMonitorDeRecursos.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Lanza una herramienta de Windows Monitor de Rendimiento
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaMonitorDeRendimiento()
        Dim respuesta As Controls.ValidationResult
        respuesta = Global.Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaMonitorDeRendimiento.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#Region "  Panel de Control "

    ''' <summary>
    ''' Lanza una herramienta de Windows Panel de Control
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfLanzarAyudaHerramientaPanelDeControl()
        Dim respuesta As Controls.ValidationResult
        respuesta = WpfLanzarAydaHerrPanelDeControl.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#Region "  Windows Terminal | Símbolo del sistema "

    ''' <summary>
    ''' Lanza la herramienta de Windows Terminal or Powershell, o Cmd
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfLanzarAyudaHerramientaSimboloDelSistema()
        Dim respuesta As Controls.ValidationResult
        respuesta = Global.Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaSimboloDelSistema.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#Region "  Versión de Windows "

    ''' <summary>
    ''' Herramienta Windows (Winver) Versión de Windows
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfLanzarAyudaHerramientaVersionWindows()
        Dim respuesta As Controls.ValidationResult
        respuesta = Global.Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaVersionWindows.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#Region "  Diagnóstico de DirectX "

    ''' <summary>
    ''' Herramienta (Windows) Diagnóstico de DirectX
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfLanzarAyudaHerramientaDiagnosticoDirectX()
        Dim respuesta As Controls.ValidationResult
        respuesta = WpfLanzarAydaHerrDiagnosticoDirectX.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#End Region

#Region "Herramientas de Windows Administrativas"

#Region "  Administración de equipos "

    ''' <summary>
    ''' Herramienta (Microsoft Management Console) Administración del equipo
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfAyudaAdministracionDeEquipos()
        Dim respuesta As Controls.ValidationResult
        respuesta = WpfLanzarAydaHerrAdministraciónDeEquipos.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#Region "  Administrador de discos "

    ''' <summary>
    ''' Herramienta (Microsoft Management Console) Administrador de discos
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfAyudaAdministracionDeDiscos()
        Dim respuesta As Controls.ValidationResult
        respuesta = WpfLanzarAydaHerrAdministradorDeDiscos.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#Region "  Visor de Eventos de Windows"

    ''' <summary>
    ''' MMC Visor de Eventos de Windows
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfAyudaVisorDeEventos()
        Dim respuesta As Controls.ValidationResult
        respuesta = WpfLanzarAydaHerrVisorDeEventos.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#Region "  Windows PowerShell "

    ''' <summary>
    ''' Herramienta Windows Admnistrativa [Windows PowerShell o MMC]
    ''' </summary>
    ''' <remarks>Con mensaje de error</remarks>
    Public Shared Sub WpfAyudaWindowsPowerShell()
        Dim respuesta As Controls.ValidationResult
        respuesta = WpfLanzarAydaHerrWindowsPowerShell.TryLanzarAyudaHerramienta()
        If (respuesta.IsValid = False) Then
            ' Ha habido un error, lo saco por pantalla
            AuxiliarMensajeBox(respuesta.ErrorContent.ToString())
        End If
    End Sub

#End Region

#End Region

#End Region

#Region "  Método Privado Auxiliar "

    Private Shared Sub  AuxiliarMensajeBox(paramMensaje As String)
        Const msgBoxTitle As String = "Problema"
        Dim msgBoxText As String
        ' The message is laid out as "Descripción  : ", then the message, then "/Eof", each on its
        ' own line.
        Using sr As StringWriter = New StringWriter()
            sr.WriteLine("Descripción  : ")
            sr.WriteLine(paramMensaje)
            sr.WriteLine("/Eof")
            sr.Flush()
            msgBoxText = sr.ToString()
        End Using
        Dim msgBoxButton As MessageBoxButton = MessageBoxButton.OK
        Dim msgBoxImage As MessageBoxImage = MessageBoxImage.Error
        Dim msgBoxResult As MessageBoxResult = MessageBoxResult.OK
        Dim msgBoxOptions As MessageBoxOptions = MessageBoxOptions.None
        ' The method is shared, so no owner window is passed. The box shows an error icon and only
        ' an OK button.
        MessageBox.Show(msgBoxText, msgBoxTitle, msgBoxButton, msgBoxImage, msgBoxResult, msgBoxOptions)
    End Sub

#End Region

#Region " Codigo Interface para el diseño del Método Dispose() "

    ''' <summary>Cuando este liberando los recursos de esta clase</summary>
    Private _disposedValue As Boolean
    ''' <summary> Esta implementado de forma correcta/general el método Dispose() </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me._disposedValue
        End Get
    End Property

    ''' <summary>
    ''' Es desechable esta clase/objeto
    ''' </summary>
    ''' <param name="quienMeLLama">Este Objeto es desechable , vale para liberar recursos</param>
    Protected Sub Dispose(quienMeLLama As Boolean)
        ' The flag is set before the cleanup, so repeated Dispose calls do nothing.
        If Me._disposedValue = False Then
            Me._disposedValue = True
            ' Compruebe los campos grandes para establecerlos en NULL.
            If (quienMeLLama) Then

                ' Esto ya es delito
                If Me.Owner IsNot Nothing Then
                    ' Only the reference is dropped; the owner window itself stays open.
                    Me.Owner = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>Dispose(Liberando alguna cosa)</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambiar este código. Coloque el código de limpieza en el
        ' método Dispose(Booleano)
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
