' Wraps a single text box, TextBoxDirectorio, as a reusable WPF control whose text is the
' control's value, read and written through ZText. Every edit to the box goes from its TextChanged
' handler to OnZTextChanged, which first raises the bubbling routed event ZValueChanged and then
' the plain ZTextChanged event. The ZText setter also raises PropertyChanged, but only when the
' value really changes. Two command handlers either fill the text from a
' Window_OpenFolderMasFileDialog or clear it. Two more bubbling routed events are declared for the
' buttons.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

<Serializable()>
Public Class UC_OpenFolderMasFile2024
    Implements INotifyPropertyChanged

    '-- funcion que hace que modo grafico amincia o se redimensione
    'https://stackoverflow.com/questions/2188926/wpf-auto-truncate-textalignment-quotleftquot-xaml

    Private Sub TextBoxDirectorio_MouseLeave(sender As Object, e As MouseEventArgs)
        ' MouseLeave can arrive while the template part is not yet available, so the handler exits
        ' early.
        If TextBoxDirectorio Is Nothing Then
            Return
        End If

        ' A nonzero Integer converts to True, so empty text is skipped and SelectionStart is never
        ' set to -1; for "C:\Temp" (7 chars) the caret goes to index 6, keeping the end of the
        ' path in view.
        If TextBoxDirectorio.Text.Length Then

            TextBoxDirectorio.SelectionStart = TextBoxDirectorio.Text.Length - 1
            TextBoxDirectorio.SelectionLength = 0
        End If

    End Sub


#Region "propiedades"

    ''' <summary>
    ''' Registered once per type; the custom event below stores its handlers in WPF's routed-event
    ''' system, so handlers are reached only through UIElement.RaiseEvent.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolderMasFile2024))

    ' codigo variable para cambiar de valor en el codebehind de mi uc con Handles cuando necesito cahnge 
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The empty RaiseEvent block means a "RaiseEvent ZValueChanged" statement does nothing; this
    ''' method is the only way the shown code fires it.
    ''' </summary>
    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    Public Event ZTextChanged As EventHandler(Of TextChangedEventArgs)
    Protected Sub OnZTextChanged(sender As Object, e As TextChangedEventArgs)
        OnValueChanged()
        RaiseEvent ZTextChanged(sender, e)
        ' Marking the TextChanged args handled stops the box's bubbling TextChanged from reaching
        ' ancestor elements.
        e.Handled = True
    End Sub
    Private Sub TextBoxDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxDirectorio.TextChanged
        OnZTextChanged(sender, e)
        e.Handled = True

    End Sub

#End Region

#Region "INotifyPropertyChanged"
    <NonSerialized()>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Throws on Nothing; otherwise forwards the name to the overload below.
    ''' </summary>
    Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
        If e Is Nothing Then
            Throw New ArgumentException("No se admiten valores Nothing")
        End If
        OnPropertyChanged(e.PropertyName)
    End Sub


    ' Si la implementacion que he visto anteriormente para llamar al on property changeg era asi:
    'OnPropertyChanged("Descripcion");
    'Lo hemos podido cambiar y añadir el attributo [CallerMemberName]
    Protected Sub OnPropertyChanged(<CallerMemberName()> Optional nombreDeLaPropiedadChanged As String = Nothing)
        ' Aseguro que no paso un valor vacio
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
            ' A blank or whitespace name raises no event.
            Return
        End If
        ' Disparo el evento
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
    End Sub
#End Region
#Region "constructor"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region


#Region "Boton Borrar Pulsado"
    ''' <summary>
    ''' Like ZValueChanged, this routed event is raised only through OnZBotonBorrarPulsado.
    ''' </summary>
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolderMasFile2024))

    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonBorrarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub
#End Region

#Region "Boton Examinar Disco Pulsado"
    ''' <summary>
    ''' Raised only through OnZBotonExaminarDiscoPulsado; the event's own RaiseEvent block is empty.
    ''' </summary>
    Private Shared ReadOnly ZBotonExaminarDiscoPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonExaminarDiscoPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolderMasFile2024))

    Public Custom Event ZBotonExaminarDiscoPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonExaminarDiscoPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonExaminarDiscoPulsadoEventArgs))
    End Sub
#End Region

#Region "ZText Salida"
    Public Property ZText As String
        Get
            Return TextBoxDirectorio.Text

        End Get
        Set(ByVal value As String)
            ' Ordinal comparison: assigning the current text again changes nothing and raises no
            ' PropertyChanged. A real change also fires TextChanged, which raises ZValueChanged
            ' and ZTextChanged.
            If (TextBoxDirectorio IsNot Nothing AndAlso Not String.Equals(TextBoxDirectorio.Text, value)) Then
                TextBoxDirectorio.Text = value
                OnPropertyChanged("ZText")
            End If

        End Set
    End Property
    ''' <summary>
    ''' Goes around the ZText setter, so TextChanged still fires but PropertyChanged is not raised.
    ''' </summary>
    Public Sub ZClear()

        Me.TextBoxDirectorio.Text = String.Empty

    End Sub


#End Region

#Region "comandos del menu"
    Private Sub MenuArchivoOpenCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        Dim op = New Window_OpenFolderMasFileDialog()

        ' Only non-blank text prefills the dialog, so the dialog keeps its own default otherwise.
        If (Not String.IsNullOrWhiteSpace(TextBoxDirectorio.Text)) Then
            op.ZText = (TextBoxDirectorio.Text)
        End If

        ' ShowDialog returns Nullable(Of Boolean); False or Nothing (cancel) leaves the current
        ' text unchanged.
        If op.ShowDialog() = True Then
            TextBoxDirectorio.Text = op.ZText

        End If

    End Sub
    Private Sub MenuArchivoOpenCmd_CanExecute(ByVal sender As Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub
    Private Sub MenuArchivoDeleteCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Clearing fires TextChanged, and with it ZValueChanged, but not PropertyChanged.
        TextBoxDirectorio.Clear()
    End Sub
    Private Sub MenuArchivoDeleteCmd_CanExecute(ByVal sender As Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Delete is disabled when the text is empty or only whitespace, e.g. "   ".
        If (String.IsNullOrWhiteSpace(TextBoxDirectorio.Text)) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub
#End Region

End Class
