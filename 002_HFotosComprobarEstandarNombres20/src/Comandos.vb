Imports System.Windows.Input

''' <summary>
''' Routed commands of the main window menus. Most MenuItems of MainWindowMenus.xaml have no
''' Header, so the Text of each command is the label the menu shows.
''' </summary>
Public NotInheritable Class Comandos

    ''' <summary>
    ''' The private constructor keeps the class a holder of shared commands only: nothing creates an
    ''' instance, and every user reads the same static fields.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Menu Edicion"
    Public Shared ReadOnly CopyFormattedAllText As New RoutedUICommand("Copiar _todo", NameOf(CopyFormattedAllText), GetType(Comandos))
#End Region

#Region "Menu Ventana"
    ''' <summary>
    ''' NameOf ties the command's Name to the field name, so the Name stays right after a rename
    ''' while the shown text stays independent of it.
    ''' </summary>
    Public Shared ReadOnly VentanaSiempreVisible As New RoutedUICommand("Siempre _visible", NameOf(VentanaSiempreVisible), GetType(Comandos))
#End Region

#Region "Menu Herramientas"
    ''' <summary>
    ''' Access keys ignore case. When items sit in one menu, giving each a different letter lets a
    ''' single key press pick one item. Keep this in mind when adding or editing labels.
    ''' </summary>
    Public Shared ReadOnly HerramientasCalculadora As New RoutedUICommand("_Calculadora", NameOf(HerramientasCalculadora), GetType(Comandos))
    Public Shared ReadOnly HerramientasNotepad As New RoutedUICommand("_Bloc de notas", NameOf(HerramientasNotepad), GetType(Comandos))
    Public Shared ReadOnly HerramientasNavegador As New RoutedUICommand("_Navegador", NameOf(HerramientasNavegador), GetType(Comandos))
    Public Shared ReadOnly HerramientasOpciones As New RoutedUICommand("_Opciones", NameOf(HerramientasOpciones), GetType(Comandos))
#End Region

#Region "Menu Ayuda"
    ''' <summary>
    ''' Each Ayuda command is a distinct object, so the window needs one CommandBinding for each
    ''' field here. A menu item whose command has no binding stays disabled.
    ''' </summary>
    Public Shared ReadOnly AyudaContenidos As New RoutedUICommand("_Contenidos", NameOf(AyudaContenidos), GetType(Comandos))
    Public Shared ReadOnly AyudaWikipediaPaginaInicio As New RoutedUICommand("_Pagina de inicio", NameOf(AyudaWikipediaPaginaInicio), GetType(Comandos))
    Public Shared ReadOnly AyudaWikipediaDocumentarCodigoConXml As New RoutedUICommand("_Documentando el código con XML", NameOf(AyudaWikipediaDocumentarCodigoConXml), GetType(Comandos))
    ''' <summary>
    ''' The underscore can sit in the middle of a label. "Etiquetas XML _recomendadas" makes R the
    ''' key, not the first letter of the label.
    ''' </summary>
    Public Shared ReadOnly AyudaWikipediaEtieqetasXmlRecomendadasMicrosoft As New RoutedUICommand("Etiquetas XML _recomendadas - Microsoft", NameOf(AyudaWikipediaEtieqetasXmlRecomendadasMicrosoft), GetType(Comandos))
    Public Shared ReadOnly AyudaLicencia As New RoutedUICommand("_Licencia", NameOf(AyudaLicencia), GetType(Comandos))
    Public Shared ReadOnly AyudaSoporteTecnico As New RoutedUICommand("_Soporte técnico", NameOf(AyudaSoporteTecnico), GetType(Comandos))
    Public Shared ReadOnly AyudaAcercaDe As New RoutedUICommand("_Acerca de", NameOf(AyudaAcercaDe), GetType(Comandos))
    Public Shared ReadOnly AyudaInformarError As New RoutedUICommand("Informar de un _error", NameOf(AyudaInformarError), GetType(Comandos))
    Public Shared ReadOnly AyudaProporcionarSugerencia As New RoutedUICommand("Proporcionar una _sugerencia", NameOf(AyudaProporcionarSugerencia), GetType(Comandos))
#End Region

#Region "Menu Ayuda > Información del Sistema"
    ''' <summary>
    ''' Commands of the Información del Sistema submenu. Several take their key from the middle of a
    ''' word: c in "dis_cos", m in "rendi_miento", t in "even_tos".
    ''' </summary>
    Public Shared ReadOnly AyudaInformacionSistemaInformacionDelSistemaWinInstalado As New RoutedUICommand("_Información del sistema", NameOf(AyudaInformacionSistemaInformacionDelSistemaWinInstalado), GetType(Comandos))
    Public Shared ReadOnly AyudaInformacionSistemaInformacionMicrosoft As New RoutedUICommand("Información de _Windows", NameOf(AyudaInformacionSistemaInformacionMicrosoft), GetType(Comandos))
    Public Shared ReadOnly AyudaInformacionSistemaDxDiag As New RoutedUICommand("Herramienta de diagnóstico de _DirectX", NameOf(AyudaInformacionSistemaDxDiag), GetType(Comandos))
    Public Shared ReadOnly AyudaAdministradorDeEquipos As New RoutedUICommand("Administración de _equipos", NameOf(AyudaAdministradorDeEquipos), GetType(Comandos))
    Public Shared ReadOnly AyudaAdministracionDiscos As New RoutedUICommand("Administración de dis_cos", NameOf(AyudaAdministracionDiscos), GetType(Comandos))
    Public Shared ReadOnly AyudaMonitorDeRecursos As New RoutedUICommand("Monitor de _recursos", NameOf(AyudaMonitorDeRecursos), GetType(Comandos))
    Public Shared ReadOnly AyudaMonitorDeRendimiento As New RoutedUICommand("Monitor de rendi_miento", NameOf(AyudaMonitorDeRendimiento), GetType(Comandos))
    Public Shared ReadOnly AyudaPanelDeControl As New RoutedUICommand("_Panel de control", NameOf(AyudaPanelDeControl), GetType(Comandos))
    Public Shared ReadOnly AyudaVersionDeWindows As New RoutedUICommand("_Versión de Windows", NameOf(AyudaVersionDeWindows), GetType(Comandos))
    Public Shared ReadOnly AyudaSimboloDelSistema As New RoutedUICommand("_Símbolo del sistema", NameOf(AyudaSimboloDelSistema), GetType(Comandos))
    ''' <summary>
    ''' In "Windows Power_Shell" the key is S. Only the first underscore in a label marks a key, so
    ''' each of these texts carries exactly one.
    ''' </summary>
    Public Shared ReadOnly AyudaWindowsPowerShell As New RoutedUICommand("Windows Power_Shell", NameOf(AyudaWindowsPowerShell), GetType(Comandos))
    Public Shared ReadOnly AyudaVisorDeEventos As New RoutedUICommand("Visor de even_tos", NameOf(AyudaVisorDeEventos), GetType(Comandos))
#End Region

End Class
