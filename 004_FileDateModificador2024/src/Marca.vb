Imports System.Windows.Input

''' <summary>
''' Comandos ruteados de los menús de MainWindowMenus.
''' El texto de cada comando es la etiqueta del elemento de menú que no tiene Header.
''' </summary>
Public NotInheritable Class Marca

    ''' <summary>
    ''' The private constructor leaves the class as a container of shared, read-only commands. Each
    ''' is created once and used by every menu item that refers to it.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Edición"
    ''' <summary>
    ''' The text shows only where the menu item has no Header of its own. An item that sets a Header
    ''' displays that instead, and the command still runs the same way.
    ''' </summary>
    Public Shared ReadOnly ComandoEdicionCopiarTodo As New RoutedUICommand("Copiar todo", NameOf(ComandoEdicionCopiarTodo), GetType(Marca))
#End Region

#Region "Ver"
    ''' <summary>
    ''' The field name says SiempreVisible, while the label says "siempre por delante". Lookups by
    ''' Name use the field name, because NameOf supplies it.
    ''' </summary>
    Public Shared ReadOnly ComandoVentanaSiempreVisible As New RoutedUICommand("Ventana siempre por delante", NameOf(ComandoVentanaSiempreVisible), GetType(Marca))
#End Region

#Region "Herramientas"
    Public Shared ReadOnly ComandoHerramientasCalculadora As New RoutedUICommand("Calculadora", NameOf(ComandoHerramientasCalculadora), GetType(Marca))
    Public Shared ReadOnly ComandoHerramientasNotepad As New RoutedUICommand("Bloc de notas", NameOf(ComandoHerramientasNotepad), GetType(Marca))
    ''' <summary>
    ''' Labels here differ from the sibling files' labels ("Navegador internet", "Opciones ...").
    ''' Only the text changes. The ellipsis is part of the label and opens nothing by itself.
    ''' </summary>
    Public Shared ReadOnly ComandoHerramientasNavegador As New RoutedUICommand("Navegador internet", NameOf(ComandoHerramientasNavegador), GetType(Marca))
    Public Shared ReadOnly ComandoHerramientasOpciones As New RoutedUICommand("Opciones ...", NameOf(ComandoHerramientasOpciones), GetType(Marca))
#End Region

#Region "Ayuda"
    ''' <summary>
    ''' None of these texts has an underscore, so they define no access keys, and the menu items get
    ''' one only if their Header supplies it.
    ''' </summary>
    Public Shared ReadOnly ComandoAyudaWikipediaPaginaInicio As New RoutedUICommand("Página de inicio", NameOf(ComandoAyudaWikipediaPaginaInicio), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaLicencia As New RoutedUICommand("Licencia", NameOf(ComandoAyudaLicencia), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaSoporteTecnico As New RoutedUICommand("Soporte Técnico", NameOf(ComandoAyudaSoporteTecnico), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaInformarError As New RoutedUICommand("Informar error", NameOf(ComandoAyudaInformarError), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaProporcionarSugerencia As New RoutedUICommand("Proporcionar sugerencia", NameOf(ComandoAyudaProporcionarSugerencia), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaAcercaDe As New RoutedUICommand("Acerca de ...", NameOf(ComandoAyudaAcercaDe), GetType(Marca))
    ''' <summary>
    ''' PowerShell sits in the Ayuda region, not among the system-tool commands below. Regions only
    ''' group source lines and do not change where the command appears in a menu.
    ''' </summary>
    Public Shared ReadOnly ComandoAyudaWindowsPowerShell As New RoutedUICommand("Windows PowerShell", NameOf(ComandoAyudaWindowsPowerShell), GetType(Marca))
#End Region

#Region "Ayuda: Herramientas del sistema"
    ''' <summary>
    ''' Each system-tool command below is distinct and needs its own CommandBinding to be enabled.
    ''' Labels such as "Diagnóstico de DirectX" are shorter than the field names, which keep their
    ''' full form.
    ''' </summary>
    Public Shared ReadOnly ComandoAyudaHerramientaInformacionDelSistema As New RoutedUICommand("Información del sistema", NameOf(ComandoAyudaHerramientaInformacionDelSistema), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaHerramientaDiagnosticoDirectX As New RoutedUICommand("Diagnóstico de DirectX", NameOf(ComandoAyudaHerramientaDiagnosticoDirectX), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaHerramientaAdministracionDeEquipos As New RoutedUICommand("Administración de equipos", NameOf(ComandoAyudaHerramientaAdministracionDeEquipos), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaHerramientaAdministracionDeDiscos As New RoutedUICommand("Administración de discos", NameOf(ComandoAyudaHerramientaAdministracionDeDiscos), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaHerramientaMonitorDeRecursos As New RoutedUICommand("Monitor de recursos", NameOf(ComandoAyudaHerramientaMonitorDeRecursos), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaHerramientaMonitorDeRendimiento As New RoutedUICommand("Monitor de rendimiento", NameOf(ComandoAyudaHerramientaMonitorDeRendimiento), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaHerramientaPanelDeControl As New RoutedUICommand("Panel de control", NameOf(ComandoAyudaHerramientaPanelDeControl), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaHerramientaSimboloDelSistema As New RoutedUICommand("Símbolo del sistema", NameOf(ComandoAyudaHerramientaSimboloDelSistema), GetType(Marca))
    Public Shared ReadOnly ComandoAyudaHerramientaVersionWindows As New RoutedUICommand("Versión de Windows", NameOf(ComandoAyudaHerramientaVersionWindows), GetType(Marca))
    ''' <summary>
    ''' The last command of the class. A command added after it follows the same pattern: text as
    ''' label, NameOf for the Name, and Marca as owner type.
    ''' </summary>
    Public Shared ReadOnly ComandoAyudaHerramientaVisorDeEventos As New RoutedUICommand("Visor de eventos", NameOf(ComandoAyudaHerramientaVisorDeEventos), GetType(Marca))
#End Region

End Class
