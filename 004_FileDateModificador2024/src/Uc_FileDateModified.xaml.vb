Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Lanzar


Partial Public Class Uc_FileDateModified

    Private _accesoALaVista As MainViewModel

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        Me.InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ' The MainViewModel declared in the XAML resources is also the DataContext, so the
        ' bindings, Reset and ResultadoValidacion all act on one instance. FindResource
        ' throws if the key is missing.
        Me._accesoALaVista = CType(Me.FindResource("MainViewModelKey"), MainViewModel)
        Me.DataContext = Me._accesoALaVista

    End Sub


#Region "CREACIÓN DE EVENTO RUTEADO A NIVEL VISUAL - VM -"

#Region "EVENTO RUTEADO - ZBotonTerminarPulsadoEvent - VM -"
    ''' <summary>
    ''' Variable estática <c>ZBotonTerminarPulsadoEventArgs</c>,
    ''' corresponde al identificador  evento.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(
                                                                            "ZBotonTerminarPulsado",
                                                                             RoutingStrategy.Bubble,
                                                                             GetType(RoutedEventHandler),
                                                                             GetType(Uc_FileDateModified))

    ''' <summary>
    ''' Evento ruteado (Dependencia Wpf) 
    ''' </summary>
    Public Custom Event ZBotonTerminarPulsado As RoutedEventHandler
        AddHandler(ByVal value As System.Windows.RoutedEventHandler)

            ' The event is registered with Bubble, so a parent such as the hosting window can
            ' handle it above this control.
            Me.AddHandler(ZBotonTerminarPulsadoEventArgs, value)

        End AddHandler
        RemoveHandler(ByVal value As System.Windows.RoutedEventHandler)

            Me.RemoveHandler(ZBotonTerminarPulsadoEventArgs, value)

        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent
    End Event


    ''' <summary>
    ''' Método de aumento (de "accesibilidad" a) del evento - ZBotonTerminarPulsadoEventArgs
    ''' </summary>
    Protected Sub OnBotonTerminarPulsado()

        ' The custom RaiseEvent block is empty, so this method is the only way the event is
        ' actually raised.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonTerminarPulsadoEventArgs))

    End Sub


#End Region


#End Region

#Region "CommandBinding(s) para el XAML"

    Private Sub BotonCancelarCommandBinding_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.OnBotonTerminarPulsado()
        ' Marking the command handled stops ApplicationCommands.Close from routing further up
        ' to any other Close binding.
        e.Handled = True
    End Sub

    Private Sub ButtonClear_Click(sender As Object, e As RoutedEventArgs)
        Me._accesoALaVista.Reset()
    End Sub

    Private Sub ButtonAhora_Click(sender As Object, e As RoutedEventArgs)
        Me._accesoALaVista.Ahora()
    End Sub

    Private Sub ButtonActualizar_Click(sender As Object, e As RoutedEventArgs)
        Me._accesoALaVista.Actualizar()
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        ' Cancel is always enabled.
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region


#Region "METODOS PÚBLICOS PUBLIC SUB"

    ''' <summary>
    ''' LIMPIA TODO LOS CAMPOS DE LA INTERFAZ GRÁFICO-USUARIO, 
    ''' ES DECIR, SOBRESCRIBE TODOS LOS CAMPOS CON BLANCOS O CERO.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZReset()

        Me._accesoALaVista.Reset()

    End Sub

    ''' <summary>
    ''' ABRE EN NOTEPAD (SI LO HAY) EL TEXTO DEL RESULTADO DE LA VALIDACIÓN.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZImprimir()

        ' This text is shown when there is no validation result or it has no ErrorContent.
        Dim textoErrores As String = "PROBLEMILLA:  No hay texto para mostrar"

        If Me._accesoALaVista.ResultadoValidacion IsNot Nothing Then
            If _accesoALaVista.ResultadoValidacion.ErrorContent IsNot Nothing Then
                textoErrores = _accesoALaVista.ResultadoValidacion.ErrorContent.ToString
            End If
        End If

        ' Mostrar Texto en el NotePad

        WpfLanzarNotepad.MostarTextoToNotePad(textoErrores)

    End Sub

#End Region

End Class
