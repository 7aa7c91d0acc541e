Imports System.Windows.Input

Namespace Util
    ''' <summary>
    ''' Routed commands of the main window's menus (MainWindowMenus.xaml). Each text is the label of
    ''' its menu item.
    ''' </summary>
    Public NotInheritable Class CmdAppRoutedCommand

        ''' <summary>
        ''' The private constructor stops anyone creating the class, so it only holds the shared
        ''' command objects, which are built once when the type is first used.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' A CommandBinding and a menu item are matched through this command object, not through
        ''' its text. Both must use this field, and the label can change without changing which
        ''' handler runs.
        ''' </summary>
        Public Shared ReadOnly EdicionCopiarTodo As New RoutedUICommand("Copiar todo", NameOf(EdicionCopiarTodo), GetType(CmdAppRoutedCommand))
        ''' <summary>
        ''' NameOf keeps each command's Name the same as its field name, so renaming the field
        ''' renames the command. The third argument makes this class the owner type.
        ''' </summary>
        Public Shared ReadOnly VentanaSiempreVisible As New RoutedUICommand("Ventana siempre visible", NameOf(VentanaSiempreVisible), GetType(CmdAppRoutedCommand))

        ''' <summary>
        ''' These commands are built without an InputGestureCollection, so they have no keyboard
        ''' shortcut of their own, and any shortcut must be bound somewhere else.
        ''' </summary>
        Public Shared ReadOnly HerramientasCalculadora As New RoutedUICommand("Calculadora", NameOf(HerramientasCalculadora), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly HerramientasNotepad As New RoutedUICommand("Bloc de notas", NameOf(HerramientasNotepad), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly HerramientasNavegador As New RoutedUICommand("Navegador", NameOf(HerramientasNavegador), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly HerramientasOpciones As New RoutedUICommand("Opciones", NameOf(HerramientasOpciones), GetType(CmdAppRoutedCommand))
        ''' <summary>
        ''' This label reads as a statement, not as an action, but it is still only the text the
        ''' menu item shows. Changing it has no effect on the command's Name or on its bindings.
        ''' </summary>
        Public Shared ReadOnly HerramientasEscribirLog As New RoutedUICommand("Se escriben ficheros de LOG", NameOf(HerramientasEscribirLog), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly HerramientasComprobarNombresDIFI As New RoutedUICommand("Comprobar nombres de directorios y ficheros", NameOf(HerramientasComprobarNombresDIFI), GetType(CmdAppRoutedCommand))

        ''' <summary>
        ''' Each Ayuda command is its own object even where labels look alike. The labels
        ''' "Información del sistema" and "Información de Windows" belong to two commands, and each
        ''' needs its own binding.
        ''' </summary>
        Public Shared ReadOnly AyudaWikipediaPaginaInicio As New RoutedUICommand("Página principal", NameOf(AyudaWikipediaPaginaInicio), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaLicencia As New RoutedUICommand("Licencia", NameOf(AyudaLicencia), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaSoporteTecnico As New RoutedUICommand("Soporte técnico", NameOf(AyudaSoporteTecnico), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaInformarError As New RoutedUICommand("Informar de un error", NameOf(AyudaInformarError), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaProporcionarSugerencia As New RoutedUICommand("Proporcionar una sugerencia", NameOf(AyudaProporcionarSugerencia), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaAcercaDe As New RoutedUICommand("Acerca de", NameOf(AyudaAcercaDe), GetType(CmdAppRoutedCommand))

        ''' <summary>
        ''' The field name and the label do not match word for word:
        ''' AyudaInformacionSistemaWinInstalado shows "Información del sistema". Code that looks a
        ''' command up by Name uses the field name, not the label.
        ''' </summary>
        Public Shared ReadOnly AyudaInformacionSistemaWinInstalado As New RoutedUICommand("Información del sistema", NameOf(AyudaInformacionSistemaWinInstalado), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaInformacionDeWindows As New RoutedUICommand("Información de Windows", NameOf(AyudaInformacionDeWindows), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaInformacionSistemaDxDiag As New RoutedUICommand("Herramienta de diagnóstico de DirectX", NameOf(AyudaInformacionSistemaDxDiag), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaAdministracionDeEquipos As New RoutedUICommand("Administración de equipos", NameOf(AyudaAdministracionDeEquipos), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaAdministracionDeDiscos As New RoutedUICommand("Administración de discos", NameOf(AyudaAdministracionDeDiscos), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaMonitorDeRecursos As New RoutedUICommand("Monitor de recursos", NameOf(AyudaMonitorDeRecursos), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaMonitorDeRendimiento As New RoutedUICommand("Monitor de rendimiento", NameOf(AyudaMonitorDeRendimiento), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaPanelDeControl As New RoutedUICommand("Panel de control", NameOf(AyudaPanelDeControl), GetType(CmdAppRoutedCommand))
        ''' <summary>
        ''' The texts here have no underscore, so they give their menu items no access key.
        ''' </summary>
        Public Shared ReadOnly AyudaVersionWindows As New RoutedUICommand("Versión de Windows", NameOf(AyudaVersionWindows), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaSimboloDelSistema As New RoutedUICommand("Símbolo del sistema", NameOf(AyudaSimboloDelSistema), GetType(CmdAppRoutedCommand))
        Public Shared ReadOnly AyudaWindowsPowerShell As New RoutedUICommand("Windows PowerShell", NameOf(AyudaWindowsPowerShell), GetType(CmdAppRoutedCommand))
        ''' <summary>
        ''' This is the last system-tool command. A new command added here needs a CommandBinding of
        ''' its own, because one that nothing binds stays disabled in the menu.
        ''' </summary>
        Public Shared ReadOnly AyudaVisorDeEventos As New RoutedUICommand("Visor de eventos", NameOf(AyudaVisorDeEventos), GetType(CmdAppRoutedCommand))

    End Class
End Namespace
