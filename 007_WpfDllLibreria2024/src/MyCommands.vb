Imports System.Windows.Markup

''' <summary>
''' Para el XAML de <see cref="Uc_Wpf_OpenFileDialog2024"/>:
''' &lt;MyCommands Command="Open" MyDisplayName="..." /&gt; da el mismo comando (para que lo encuentren
''' los botones que lo usan) y guarda MyDisplayName como su texto; Open y Delete devuelven ese texto
''' (o el del comando si no se ha dado ninguno) para los tooltips.
''' </summary>
Public Class MyCommands
    Inherits MarkupExtension

    Private Shared ReadOnly campoTextos As New Dictionary(Of String, String)

    Public Property Command As ICommand

    Public Property MyDisplayName As String

    Public Shared ReadOnly Property Open As String
        Get
            Return TextoDe(ApplicationCommands.Open)
        End Get
    End Property

    Public Shared ReadOnly Property Delete As String
        Get
            Return TextoDe(ApplicationCommands.Delete)
        End Get
    End Property

    Private Shared Function TextoDe(paramComando As RoutedUICommand) As String
        Dim texto As String = Nothing
        If campoTextos.TryGetValue(paramComando.Name, texto) Then
            Return texto
        End If
        Return paramComando.Text
    End Function

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Dim comandoConNombre As RoutedCommand = TryCast(Me.Command, RoutedCommand)
        If comandoConNombre IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.MyDisplayName) Then
            campoTextos(comandoConNombre.Name) = Me.MyDisplayName
        End If
        Return Me.Command
    End Function

End Class
