Imports System.Windows.Markup

''' <summary>
''' Para el XAML de <see cref="Uc_Wpf_OpenFileDialog2024"/>:
''' &lt;MyCommands Command="Open" MyDisplayName="..." /&gt; da el mismo comando (para que lo encuentren
''' los botones que lo usan) con MyDisplayName como texto; Open y Delete devuelven ese texto
''' para los tooltips.
''' </summary>
Public Class MyCommands
    Inherits MarkupExtension

    Public Property Command As ICommand

    Public Property MyDisplayName As String

    Public Shared ReadOnly Property Open As String
        Get
            Return ApplicationCommands.Open.Text
        End Get
    End Property

    Public Shared ReadOnly Property Delete As String
        Get
            Return ApplicationCommands.Delete.Text
        End Get
    End Property

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Dim comandoConTexto As RoutedUICommand = TryCast(Me.Command, RoutedUICommand)
        If comandoConTexto IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.MyDisplayName) Then
            comandoConTexto.Text = Me.MyDisplayName
        End If
        Return Me.Command
    End Function

End Class
