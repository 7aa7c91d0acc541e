#Region "Imports"

Imports System.IO
Imports System.Windows
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Command
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Lanzar
Imports System.Windows.Controls
#End Region ' Imports

''' <summary>
''' Actions of the help menu. Instance methods show modal windows owned by the window given to the
''' constructor. Shared methods open a URL, a bug-report mail or a Windows tool, and need no owner.
''' </summary>
Friend NotInheritable Class WpfMenuAyuda
    Implements IDisposable

#Region "Members"

    ''' <summary>
    ''' This flag is shared by every instance. After the help contents have been opened once, it
    ''' stays False for the rest of the process.
    ''' </summary>
    Private Shared SEMAFORO_SUENA_HELP As Boolean = True

#End Region ' Members

#Region "Constructor"

    ''' <summary>
    ''' En el menú principal defino un método estático que es el que lanzará las diferentes ventanas que 
    ''' contiene las acciones del propio menú.
    ''' </summary>
    Public Sub New(paramVentanaPadre As Window)
        ' The parent may be Nothing. In that case the dialogs are shown without an owner.
        Me.Owner = paramVentanaPadre
    End Sub

#End Region ' Constructor

#Region "Properties"
    ' Permite darle propiedad de cara a que se puedan lanzar dialogos 
    ' bajo la responsabilidad de la ventana que se pasa.
    Private Property Owner As Window = Nothing
#End Region ' Properties



#Region "Metodos Públicos Friend"

#Region "Ayuda"

    ''' <summary>
    ''' En el click del elemento de menú ayuda  LanzaVentana
    ''' </summary>  
    Private Sub AccionLanzaVentana(ByVal paramVentanaQueSeMuestra As Window)

        ' https://stackoverflow.com/questions/8090012/how-to-properly-use-window-ownership-in-wpf-and-is-there-a-way-to-query-for-an
        ' Every window represents a software tree. The root window (parent if u like) is the one that has a null Owner.
        ' A window is part of a tree if the chain setting of Owner leads to a root window. 
        ' A modal window (dialog) must be created in a window and unless Owner property is set to Null it is supposed to be part of a tree.
        ' The framework enforces such requirement checking if Owner is not Null if it's not a Root. Owner must be set to a window 
        ' which is part of the same tree. When u invoke ShowDialog the framework make a check if Owner is part of the same tree. 
        ' If this test is not passed an Exception is thrown.
        ' A dialog is Modal from parent because parent cannot receive focus until child dialog is closed. This ensures that 
        ' dialog is always visible unless it is closed.
        ' If u want a floating tool window use the Show method. In this case you have freedom
        ' If u want a modal window u must use ShowDialog. In this case u must create a dialog in a window the funny thing
        ' is that u can even specify the owner in your xaml parsing the Owner property of the window within the dialog. 
        ' In this case when a window is created is set to null. U must use ShowDialog to create this window 
        ' due to a check of Owner property inside the Owner == null.
        If paramVentanaQueSeMuestra IsNot Nothing Then
            With paramVentanaQueSeMuestra
                ' Owner is copied only when one was given. The owner window must already have been
                ' shown, or WPF throws when Owner is assigned. With an owner, the dialog centres
                ' on the main window and stays above it.
                If Owner IsNot Nothing Then
                    .Owner = Owner
                End If
                ' ShowDialog blocks until the user closes the window. Until then the main window
                ' takes no input, so only one help window can be open at a time.
                .ShowDialog()
                .Close()
            End With
        End If
    End Sub

    ''' <summary>
    ''' En el click del elemento de menú principal  ayuda  :
    ''' </summary>
    Friend Sub AccionMenuAyudaContenidos()
        ' The flag is cleared before the window is built, so it is already False even if building
        ' or showing the window throws.
        If SEMAFORO_SUENA_HELP Then
            SEMAFORO_SUENA_HELP = False
        End If

        ' Each call builds a new window, because a WPF window cannot be shown again once it has
        ' been closed.
        Dim objVentanaHijaFormularioHoja As WindowAyudaContenidos = New WindowAyudaContenidos()
        AccionLanzaVentana(objVentanaHijaFormularioHoja)
    End Sub

    ''' <summary>
    ''' En el click del elemento de menú wikipedia :
    ''' </summary>
    Friend Shared Sub AccionMenuAyudaWikypedia()
        ' Failures to open the browser are written to the application log and not rethrown, so a
        ' click on this menu item never raises an exception.
        Try
            Using objI As New InternetProcessStartUrlCommnad()
                objI.Execute("https://es.wikipedia.org/")
            End Using
        Catch ex As Exception
            ' The log source is the module name of the running method, which is the file name of
            ' this assembly.
            Using objLogApp As New LogAplicacion2020(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                objLogApp.WriteEntryError(ex.Message, "D:\NET\Definitivos2024\H_Fotos\H_FotosFileDateModificador2024\03_Vistas_Layer\03_90_MenuAyuda_Comunes2024\WpfMenuAyuda.vb")
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' En el click del elemento de menú Licencias :
    ''' </summary>
    Friend Sub AccionMenuAyudaLicencia()
        Dim objVentanaHijaFormularioUno As New WindowAyudaLicencia()
        AccionLanzaVentana(objVentanaHijaFormularioUno)
    End Sub

    ''' <summary>
    ''' En el click del elemento de menú soporte tecnico:
    ''' </summary>
    Friend Sub AccionMenuAyudaSoporteTecnico()
        Dim objVentanaHijaFormularioHoja As New WindowAyudaSiHaySoporteTecnico()
        AccionLanzaVentana(objVentanaHijaFormularioHoja)
    End Sub

    ''' <summary>
    ''' En el click del elemento de menú ayuda  :
    ''' </summary>
    Friend Sub AccionMenuAyudaAcercaDe()
        Dim objVentanaHijaFormularioHoja As New WindowAyudaAcercaDe()
        AccionLanzaVentana(objVentanaHijaFormularioHoja)
    End Sub
    ''' <summary>
    ''' Access  Menú Ayuda
    ''' En el click del elemento de menú ayuda  :
    ''' Informar de un bug
    ''' </summary>
    Friend Shared Sub AccionMenuAyudaInformarError()
        ' Método estático que invocación de un mailto. En ausencia de outlock.exe, que no existe en la mayor parte de las 
        ' implantaciones, chrome lanza un engañoso  (outlook no está instaldo pese a  que sí está), que obliga a ponerlo por system.diagnostic.process
        ' Los que se listan a continuación son ejemplos de como conseguirlo
        ' 1. http://www.vbforums.com/showthread.php?334343-Open-email-from-vb-net-code
        ' 2. http://www.vbforums.com/showthread.php?348463-Open-mail-client
        Call WpfLanzarCorreoInformarDeUnBug.InformarDeUnBug()
    End Sub

    ''' <summary>
    ''' Builds a three-line error text and shows it in a modal error box. For the message "no
    ''' encontrado" the text is "Descripción  : ", then "no encontrado", then "/Eof", each followed
    ''' by the platform newline.
    ''' </summary>
    Private Shared Sub AuxiliarMensajeBox(ByVal paramMensaje As String)
        Dim tmpLiteCaption As String = "Problema"
        Dim tmpLiteTexto As String
        Using tmpLiteMensaje As New StringWriter()
            With tmpLiteMensaje
                .WriteLine("Descripción  : ")
                .WriteLine(paramMensaje)
                .WriteLine("/Eof")
                .Flush()
            End With
            tmpLiteTexto = tmpLiteMensaje.ToString
        End Using
        ' This method is Shared, so no owner window is available to pass to the box.
        MessageBox.Show(tmpLiteTexto, tmpLiteCaption, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
    End Sub

#End Region ' Ayuda

#Region "Ayuda: Herramientas"

    'Muestra la herramienta de Información del sistema que ofrece Microsoft.Los datos que ofrece esta herramienta
    ' son bien de fabricante, bien del sistema propiamente dicho sin tener que utilizar aplicaciones ajenas al sistema.
    ' Microsoft ha habilitado que se lance la herramienta por linea de comandos

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaInformacionDelSistema()
        ' msinfo32.exe
        Dim objResultValidation As ValidationResult = Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaInformacionDelSistema.TryLanzarAyudaHerramienta()
        ' Every tool launcher here follows the same rule: the helper reports failure through a
        ' ValidationResult instead of throwing. When IsValid is False, the ErrorContent text is
        ' shown to the user in an error box.
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaMonitorDeRecursos()

        '%SystemRoot%\system32\resmon.exe
        Dim objResultValidation As ValidationResult = Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaMonitorDeRecursos.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaMonitorDeRendimiento()

        '%SystemRoot%\system32\perfmon.msc
        Dim objResultValidation As ValidationResult = Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaMonitorDeRendimiento.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaPanelDeControl()

        ' control.exe admintools
        Dim objResultValidation As ValidationResult = WpfLanzarAydaHerrPanelDeControl.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' Símbolo de sistema cmd.exe
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaSimboloDelSistema()

        '%SystemRoot%\System32\cmd.exe
        Dim objResultValidation As ValidationResult = Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaSimboloDelSistema.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaVersionWindows()

        '%SystemRoot%\System32\winver.exe
        Dim objResultValidation As ValidationResult = Dll_Infraestructura2024.Util.Lanzar.WpfLanzarAyudaHerramientaVersionWindows.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If


    End Sub

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfLanzarAyudaHerramientaDiagnosticoDirectX()

        ' dxdiag.exe
        Dim objResultValidation As ValidationResult = WpfLanzarAydaHerrDiagnosticoDirectX.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfAyudaAdministracionDeEquipos()

        ' compmgmt.msc
        Dim objResultValidation As ValidationResult = WpfLanzarAydaHerrAdministraciónDeEquipos.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If
    End Sub


    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfAyudaAdministracionDeDiscos()

        ' diskmgmt.msc
        Dim objResultValidation As ValidationResult = WpfLanzarAydaHerrAdministradorDeDiscos.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If
    End Sub


    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfAyudaVisorDeEventos()

        '  eventvwr.msc
        Dim objResultValidation As ValidationResult = WpfLanzarAydaHerrVisorDeEventos.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Lanzamiento de la ayuda a la herramienta
    ''' </summary>
    Public Shared Sub WpfAyudaWindowsPowerShell()

        ' Start-Process  powershell.exe -verb runas
        Dim objResultValidation As ValidationResult = WpfLanzarAydaHerrWindowsPowerShell.TryLanzarAyudaHerramienta()
        If objResultValidation.IsValid = False Then
            Call AuxiliarMensajeBox(objResultValidation.ErrorContent.ToString)
        End If
    End Sub
#End Region


#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' This field becomes True on the first Dispose, and IsDisposed reports it.
    ''' </summary>
    Private _disposedValue As Boolean ' Para detectar llamadas redundantes

    ''' <summary>
    ''' Recuperando un patrón de IDispose
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ''' <summary>
    ''' The flag is set before any cleanup, so a second call does nothing. Cleanup only drops the
    ''' reference to the owner window; that window is not closed.
    ''' </summary>
    Protected Sub Dispose(quienMeLLama As Boolean)
        If Not Me._disposedValue Then
            Me._disposedValue = True
            If quienMeLLama Then
                If Me.Owner IsNot Nothing Then
                    Me.Owner = Nothing
                End If
            End If
        End If
    End Sub

    ' Visual Basic agregó este código para implementar correctamente el patrón descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Ponga el código de limpieza en Dispose(quienMeLLama As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
