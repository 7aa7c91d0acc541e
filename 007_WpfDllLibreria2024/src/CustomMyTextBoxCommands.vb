''' <summary>
''' Comandos propios de la barra de herramientas de <see cref="Uc_Wpf_TxtBoxMultiLinea2020"/>.
''' Sus manejadores están en el code-behind del control; el texto es el que muestran los botones y menús.
''' </summary>
Public NotInheritable Class CustomMyTextBoxCommands

    Public Shared ReadOnly Property Mail As New RoutedUICommand("Enviar por email", NameOf(Mail), GetType(CustomMyTextBoxCommands))

    Public Shared ReadOnly Property CopyAll As New RoutedUICommand("Copiar todo", NameOf(CopyAll), GetType(CustomMyTextBoxCommands))

    Public Shared ReadOnly Property AjusteDeLineaCmd As New RoutedUICommand("Ajuste de línea", NameOf(AjusteDeLineaCmd), GetType(CustomMyTextBoxCommands))

    Public Shared ReadOnly Property MenuItemAjusteDeLineaCmd As New RoutedUICommand("Ajuste de línea", NameOf(MenuItemAjusteDeLineaCmd), GetType(CustomMyTextBoxCommands))

    Public Shared ReadOnly Property CorrectorOrtograficoCmd As New RoutedUICommand("Corrector ortográfico", NameOf(CorrectorOrtograficoCmd), GetType(CustomMyTextBoxCommands))

    Public Shared ReadOnly Property MenuItemCorrectorOrtograficoCmd As New RoutedUICommand("Corrector ortográfico", NameOf(MenuItemCorrectorOrtograficoCmd), GetType(CustomMyTextBoxCommands))

    Public Shared ReadOnly Property ColorDialog As New RoutedUICommand("Color", NameOf(ColorDialog), GetType(CustomMyTextBoxCommands))

    Public Shared ReadOnly Property Insertar_Fecha As New RoutedUICommand("Insertar fecha y hora", NameOf(Insertar_Fecha), GetType(CustomMyTextBoxCommands))

End Class
