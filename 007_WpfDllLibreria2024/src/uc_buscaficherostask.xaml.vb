Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Util.Ficheros
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Numeros
Imports Wpf_Dll_Libreria_2024.Util.Ficheros.Busquedas


''' <summary>
''' User control that puts a folder picker, four command buttons, a report text box and a progress
''' bar together. It runs BuscarFicherosGalvarelTask on a worker thread and raises bubbling routed events
''' to its parent.
''' </summary>
Public Class UC_BuscaFicherosTask

#Region "Variables generales"
    ''' <summary>
    ''' ReadOnly, so the reference returned by ZOpcionesDeBusqueda stays the same object for the
    ''' control's lifetime. New options are copied in with FromVO rather than replacing it, so
    ''' callers holding the reference see later changes.
    ''' </summary>
    Private ReadOnly ObjOpcionesDeBusqueda As New OpcionesDeBusquedaVO
    ''' <summary>
    ''' Recomputed on every CanExecute query of Ejecutar. It is also read by the Cancel and Opciones
    ''' CanExecute handlers, so their enabled state follows the last evaluation of Ejecutar.
    ''' </summary>
    Private semaforoEjecutar As Boolean = False
    Private semaforoCancelar As Boolean = False
    ''' <summary>
    ''' Set to True when a run starts. Cleared by Cancel, by the Examinar button and when the run ends. While True,
    ''' Ejecutar and Opciones are disabled and Cancel is enabled.
    ''' </summary>
    Private AccionEjecurtarEnPorceso As Boolean = False

    ''' <summary>
    ''' Height to restore when expanding. 0 means not yet captured; it is then taken from RenderSize
    ''' or loaded from the INI file.
    ''' </summary>
    Private memoryHeight As Double
    Private memoryWidth As Double

    Public Enum EstadoContraccionE
        None
        TodoVisible
        OcultoElTexto
        OcultoTextoMasPorcentaje
    End Enum

    Private campoEstadoContraccion As EstadoContraccionE = EstadoContraccionE.None


    ''' <summary>
    ''' Clase que se dispara durante la ejecución de la tarea de búsqueda
    '''  de ficheros dentro de un objeto Task
    ''' </summary>
    Private ReadOnly Progress As New Progress(Of PorcentajeRealizadoEventArgs)(
            Sub(percentaje)
                '''Estas dos líneas se ejecutarán en el hilo de ejecuciones de la Interface de usuario (UI)
                '''porque han sido disparadas por l-a clase progress creada
                ProgressBarEjecutado.Value = CDbl(percentaje.ProcentajeRealizado)
                ' Progress(Of T) posts to the SynchronizationContext captured when this field was
                ' initialised, which is the UI thread creating the control. That is why the worker
                ' thread can drive these controls through it.
                TextBoxInformes.Text = percentaje.TiempoRestanteParaAcabarToString()
            End Sub
        )

    ''' <summary>
    ''' Clase que provee de tokens de cancelación a los procesos tipo Task
    ''' </summary>

    Private SourceCancellationToken As New CancellationTokenSource

    ''' <summary>
    ''' Token de cancelación de un Task desde la propiedad <c>CancellationToken</c>
    ''' </summary>
    Private TokenCancellation As CancellationToken = SourceCancellationToken.Token


    ''' <summary>
    ''' Nothing until the first run, and replaced by a new searcher on every run. Properties that
    ''' read it must handle Nothing.
    ''' </summary>
    Private objBuscadorFicheros As BuscarFicherosGalvarelTask

    ''' <summary>
    ''' Bubble routing lets any ancestor handle these events without a direct reference to the
    ''' control.
    ''' </summary>
    Private Shared ReadOnly ZTaskCompletadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTaskCompletado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    Private Shared ReadOnly ZTaskBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTaskBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_BuscaFicherosTask))
#End Region


#Region "Eventos"
    ''' <summary>
    ''' Evento que se dispara al finalizar el proceso principal de la tarea
    ''' </summary>
    Public Custom Event ZTaskCompletado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZTaskCompletadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZTaskCompletadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The Custom Event blocks have an empty RaiseEvent, so "RaiseEvent ZTaskCompletado" does
    ''' nothing. These On* methods are the only way to raise the routed events.
    ''' </summary>
    Protected Sub OnTaskCompletado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZTaskCompletadoEventArgs))
    End Sub


    ''' <summary>
    ''' Evento que se disparar cuando se pulsa el botón <c>Cancel</c> della página
    ''' o bien si el usuario lo ordena desde fuera del componente
    ''' </summary>
    Public Custom Event ZTaskBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZTaskBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZTaskBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnTaskBotonCancelarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZTaskBotonCancelarPulsadoEventArgs))
    End Sub


    ''' <summary>
    ''' Evento que da aviso de que ha cambiado el valor para buscar ficheros
    ''' desde el control <c>ControlOpenFolder</c> de la carpeta inicial
    ''' sobre la que se empieza la búsqueda
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Evento que advierte al client en que ha pulsado el botón borrar 
    ''' del control <c>ControlOpenFolder</c>
    ''' </summary>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonBorrarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Evento que advierte de que ha pulsado el botón borrar
    ''' en el control <c>ControlOpenFolder</c> 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlOpenFolder_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZBotonBorrarPulsado
        OnZBotonBorrarPulsado()
        ' Marking it handled stops the inner control's event from bubbling further. Ancestors see
        ' only this control's ZBotonBorrarPulsado.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Evento que advierte que ha examinar disco en el control
    ''' <c>ControlOpenFolder</c> para o seleccionar otro directorio
    ''' que se convertirá en la carpeta inicial sobre la que se
    ''' realizará la búsqueda
    ''' </summary>
    Private Sub ControlOpenFolder_ZBotonExaminarDiscoPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZBotonExaminarDiscoPulsado
        ' A new folder choice clears the running flag, so Ejecutar becomes enabled again on the
        ' next requery.
        AccionEjecurtarEnPorceso = False
        OnValueChanged()
        e.Handled = True

    End Sub


#End Region

#Region "Arrancar el diálogo de búsqueda de una carpeta de disco por código"

    ''' <summary>
    ''' Método para arrancar el dalog de examinar disco de forma automática
    ''' </summary>
    Public Sub ZOpenBusquedaFicherosDialog()
        Me.ControlOpenFolder.ZOpenBusquedaFicherosDialog()
    End Sub
#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Propiedad para obtener y establecer el directorio sobre el cual empezará
    ''' el proceso de búsqueda de ficheros
    ''' </summary>
    Property ZDirectorioInicialString As String
        Get
            Return ControlOpenFolder.ZText
        End Get
        Set(value As String)
            ControlOpenFolder.ZText = value
        End Set
    End Property


    ''' <summary>
    ''' Propiedad que provee o establece las opciones de búsqueda
    ''' </summary>
    Public Property ZOpcionesDeBusqueda As OpcionesDeBusquedaVO
        Get
            Return ObjOpcionesDeBusqueda
        End Get
        Set(value As OpcionesDeBusquedaVO)
            ' When the incoming object is empty, it is reset in place, so the caller's instance
            ' changes too.
            If value.IsEmpty Then value.Reset()
            ObjOpcionesDeBusqueda.FromVO(value)
        End Set
    End Property


    ''' <summary>
    ''' Colección observable que provee en cuanto el proceso background 
    ''' comienza por la lista de todos los Ficheros que se encuentran
    ''' en los Directorios encontrados.
    ''' </summary>
    ''' <returns><c>ObservableCollection Of FichFileInfo</c></returns>
    Public ReadOnly Property ZColeccionObservableFicherosEncontradosFI As ObservableCollection(Of FileInfo)
        Get
            If objBuscadorFicheros Is Nothing Then
                ' A new empty collection is returned on each call. A binding made before the first
                ' run won't receive results, so read the property again after starting a search.
                Return New ObservableCollection(Of FileInfo)
            Else
                ' Each run creates a new searcher, so this collection belongs only to the most
                ' recent run.
                Return objBuscadorFicheros.ColeccionFicherosObservableFI
            End If
        End Get

    End Property

    ''' <summary>
    ''' Propiedad que provee la lista de ficheros encontrados en cuanto ha finalizado la
    ''' búsqueda de ficheros de forma no sincrona
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ZListaFicherosOfFileInfo As List(Of FileInfo)
        Get
            ' objBuscadorFicheros is Nothing before the first run, so an empty list is returned then.
            If objBuscadorFicheros Is Nothing Then
                Return New List(Of FileInfo)
            End If
            Return objBuscadorFicheros.ListaFicherosOfFileInfo
        End Get
    End Property

    ''' <summary>
    ''' Propiedad que provee la lista de ficheros encontrados en cuanto ha finalizado la
    ''' búsqueda de ficheros de forma no sincrona en un texto
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ZListaDeFicherosEnFormatoTexto As String
        Get
            If objBuscadorFicheros Is Nothing Then
                Return String.Empty
            Else
                If objBuscadorFicheros.ListaFicherosOfFileInfo.Count = 0 Then
                    Return String.Empty
                Else
                    ' One full path per line, each ending in Environment.NewLine. For example, two
                    ' files give "C:\a.txt" + NewLine + "C:\b.txt" + NewLine.
                    Using writerSalida As New StringWriter
                        For Each item As FileInfo In objBuscadorFicheros.ListaFicherosOfFileInfo
                            writerSalida.WriteLine(item.FullName)
                        Next
                        writerSalida.Flush()
                        Return writerSalida.ToString
                    End Using
                End If
            End If
        End Get
    End Property


    ''' <summary>
    ''' Propiedad que provee la lista de ficheros encontrados en cuanto ha finalizado la
    ''' búsqueda de ficheros de forma no sincrona en un List de String
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ZListaFicherosOfListOfString As List(Of String)
        Get
            Dim tmpLista As New List(Of String)
            If objBuscadorFicheros Is Nothing Then
                Return tmpLista
            Else
                If objBuscadorFicheros.ListaFicherosOfFileInfo.Count = 0 Then
                    Return tmpLista
                Else
                    Using writerSalida As New StringWriter
                        For Each item As FileInfo In objBuscadorFicheros.ListaFicherosOfFileInfo
                            tmpLista.Add(item.FullName)
                        Next
                        Return tmpLista
                    End Using
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Colección observable que provee en cuanto el proceso background 
    ''' comienza por la lista de todos los Ficheros que se encuentran
    ''' en los Directorios encontrados.
    ''' </summary>
    ''' <returns><c>ObservableCollection Of FichFileInfo</c></returns>
    Public ReadOnly Property ZColeccionObservableDirectoriosEncontradosDI As ObservableCollection(Of DirectoryInfo)
        Get
            If objBuscadorFicheros Is Nothing Then
                Return New ObservableCollection(Of DirectoryInfo)
            Else
                Return objBuscadorFicheros.ObjBuscaDirectorios.ColeccionDirectoriosObservableDI
            End If
        End Get
    End Property


    ''' <summary>
    ''' Propiedad que provee el acceso al buscador de ficheros para posteriores análisis   
    ''' o intervenciones
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ZAccesoAlBuscadorDeFicheros As BuscarFicherosGalvarelTask
        Get
            Return objBuscadorFicheros
        End Get
    End Property


#End Region

#Region "Metodos publicos sobre Propiedades Path del control"

    ''' <summary>
    ''' Evento que advierte de un cambio en una propiedad del conjunto de la ventana
    ''' de diálogo <c>PropertyChanged</c> del control <c>ControlOpenFolder</c> 
    ''' que implementa a la ventana de diálogo 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlOpenFolder_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles ControlOpenFolder.PropertyChanged
        ' Fires for any property change of the folder control, so the report text always reflects
        ' the current folder.
        If String.IsNullOrWhiteSpace(ZDirectorioInicialString) Then
            TextBoxInformes.Text = $"¡¡ Problema !! No hay ningún directorio seleccionado"
            Exit Sub
        End If

        Dim miResult As String
        Using writerSalida As New StringWriter
            writerSalida.WriteLine($"Seleccionado el directorio [{ZDirectorioInicialString}]")
            writerSalida.WriteLine("Pulsa el botón [Ejecutar] para comenzar el proceso de búsqueda de ficheros")
            writerSalida.WriteLine("Pulsa el botón [Opciones] para seleccionar los criterios de búsqueda de ficheros")
            writerSalida.Flush()
            miResult = writerSalida.ToString
        End Using
        TextBoxInformes.Text = miResult

    End Sub
#End Region

#Region "Propiedades de la funcionalidad de progressbar"

    Public Property ZAccesoTextBoxInformacionText As String
        Get
            Return TextBoxInformes.Text
        End Get
        Set(value As String)
            TextBoxInformes.Text = value
        End Set
    End Property

    Public Property ZAccesoProgressBar As ProgressBar
        Get
            Return ProgressBarEjecutado
        End Get
        Set(value As ProgressBar)
            ' Assigns the field only; the bar already placed in the layout stays there. Later
            ' progress updates go to whichever bar the field points to.
            ProgressBarEjecutado = value
        End Set
    End Property

    Public Property ZAccesoProgressBarValue As Double
        Get
            Return ProgressBarEjecutado.Value
        End Get
        Set(value As Double)
            ' The XAML sets Maximum to 100, so the value is a percentage.
            ProgressBarEjecutado.Value = value
        End Set
    End Property


#End Region

#Region "Estado de visibilidad del UC"

    ''' <summary>
    ''' Transforma el estado de la compactación del UC
    ''' </summary>
    Private Sub ZRotarEstadoContraccion()
        Select Case campoEstadoContraccion
            Case EstadoContraccionE.TodoVisible
                campoEstadoContraccion = EstadoContraccionE.OcultoElTexto
            Case EstadoContraccionE.OcultoElTexto
                campoEstadoContraccion = EstadoContraccionE.OcultoTextoMasPorcentaje
            Case EstadoContraccionE.OcultoTextoMasPorcentaje
                campoEstadoContraccion = EstadoContraccionE.TodoVisible
            Case Else
                campoEstadoContraccion = EstadoContraccionE.OcultoElTexto
        End Select
    End Sub

    ''' <summary>
    ''' Propiedad que establece cómo visualizar 
    ''' </summary>
    Public Property ZMostrarEstadoContraccion As EstadoContraccionE
        Get
            Return campoEstadoContraccion
        End Get
        Set(value As EstadoContraccionE)
            ' The setter applies the layout but does not store the value in
            ' campoEstadoContraccion. Callers set the field first, as at the command handler and
            ' in LeerDatosDeIni.
            Select Case value
                Case EstadoContraccionE.OcultoElTexto
                    TextBoxInformes.Visibility = Visibility.Visible
                    GridProgressBarConPorcentaje.Visibility = Visibility.Visible

                    '''Recalculamos el estado de memoria de altura y anchura
                    If memoryHeight = 0.0 Then
                        memoryHeight = Me.RenderSize.Height
                        memoryWidth = Me.RenderSize.Width

                    End If
                    TextBoxInformes.Visibility = Windows.Visibility.Collapsed
                    ' Covers the first two grid rows, 50 + 35 = 85, with a few pixels spare. The
                    ' text row is collapsed.
                    Me.Height = 90

                Case EstadoContraccionE.OcultoTextoMasPorcentaje
                    ' Also hides the progress grid and shrinks to 70 through ZExpandirContraer.
                    Me.ZExpandirContraer = Visibility.Collapsed
                Case Else


                    Me.ZExpandirContraer = Visibility.Visible
            End Select

        End Set
    End Property


    ''' <summary>
    ''' Propiedad que expande o contrae el periodo
    ''' de información http
    ''' </summary>
    Public Property ZExpandirContraer As Visibility
        Get
            Return TextBoxInformes.Visibility
        End Get
        Set(value As Visibility)

            If value = Visibility.Visible Then
                TextBoxInformes.Visibility = Visibility.Visible
                GridProgressBarConPorcentaje.Visibility = Visibility.Visible
                If memoryHeight = 0.0 Then
                    memoryHeight = Me.RenderSize.Height
                End If
                ' If no height was ever measured (RenderSize is 0 before the first layout), Height
                ' is left as it is.
                If memoryHeight > 0.0 Then
                    Me.Height = memoryHeight
                End If
            Else
                TextBoxInformes.Visibility = Visibility.Visible
                GridProgressBarConPorcentaje.Visibility = Visibility.Visible
                If memoryHeight = 0.0 Then
                    memoryHeight = Me.RenderSize.Height
                End If
                TextBoxInformes.Visibility = Windows.Visibility.Collapsed
                GridProgressBarConPorcentaje.Visibility = Windows.Visibility.Collapsed
                ' Fixed height for the folder row (50) plus part of the button row.
                Me.Height = 70

            End If
        End Set
    End Property

    ''' <summary>
    ''' Rotula si el texto se expande o contrae
    ''' </summary>
    Public Sub ZExpandirContraerTextoInformacion()
        ' Toggles by the text box visibility alone. campoEstadoContraccion is not updated, so the
        ' next rotation continues from the stored state.
        If TextBoxInformes.Visibility = Visibility.Visible Then
            Me.ZExpandirContraer = Visibility.Collapsed
        Else
            Me.ZExpandirContraer = Visibility.Visible

        End If
    End Sub


    ''' <summary>
    ''' Comando para cambiar el estado de 
    ''' contraccción del UC
    ''' </summary>
    Private Sub BotonExpandirCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZRotarEstadoContraccion()
        Me.ZMostrarEstadoContraccion = campoEstadoContraccion
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Comando para comprobar si está habilitado el botón
    ''' </summary>
    Private Sub BotonExpandirCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Expanding and collapsing is allowed at any time, including during a search.
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

#Region "Comandos"

#Region "ButtonEjecutar"

    ''' <summary>
    ''' Comando Ejecutar
    ''' </summary>
    Private Sub BotonEjecutarCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ' Set before starting, so the next CanExecute requery disables Ejecutar and Opciones and
        ' enables Cancel.
        AccionEjecurtarEnPorceso = True
        Me.AccionButtonEjecutar()
    End Sub

    ''' <summary>
    ''' Comando Ejecutar
    ''' para saber si está habilitado o no
    ''' </summary>
    Private Sub BotonEjecutarCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        e.CanExecute = EstadoBotonEjecutarCanExecute()
        e.Handled = True
    End Sub

    Private Function EstadoBotonEjecutarCanExecute() As Boolean
        ' Starts False, so without a folder Ejecutar is disabled regardless of the running flag.
        semaforoEjecutar = False
        If ((TextBoxInformes IsNot Nothing) AndAlso (Not String.IsNullOrWhiteSpace(Me.ControlOpenFolder.ZText))) Then

            If Me.AccionEjecurtarEnPorceso = True Then
                semaforoEjecutar = False
            Else
                semaforoEjecutar = True
            End If


        End If
        Return semaforoEjecutar
    End Function

#End Region

#Region "ButtonCancelar"
    ''' <summary>
    ''' Comando Cancelar
    ''' </summary>
    Private Sub BotonCancelarCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ' The token is cancelled first, then the flag is cleared so Ejecutar can be pressed again.
        ' The Canceled branch in AccionButtonEjecutar appends to this text rather than replacing
        ' it.
        AccionButtonCancelar()
        AccionEjecurtarEnPorceso = False
        TextBoxInformes.Text = "Cancelado por el usuario"
    End Sub

    ''' <summary>
    ''' Comando Cancelar
    ''' para saber si está habilitado o no
    ''' </summary >
    Private Sub BotonCancelarCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        ' When TextBoxInformes is Nothing, semaforoCancelar keeps its previous value.
        If TextBoxInformes IsNot Nothing Then
            If String.IsNullOrWhiteSpace(Me.ControlOpenFolder.ZText) Then
                semaforoCancelar = False
            Else
                ' Cancel is enabled exactly when Ejecutar is disabled for a non-empty folder.
                semaforoCancelar = Not semaforoEjecutar
            End If
        End If
        e.CanExecute = semaforoCancelar
        e.Handled = True
    End Sub

#End Region

#Region "ButtonOpciones"
    ''' <summary>
    ''' Comando para lanzar la ventana de diálogo que
    ''' solicita las diferentes opciones sobre la que buscará ficheros de
    ''' o no
    ''' </summary>
    Private Sub BotonOpcionesCmd_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ' The dialog edits a copy. ShowDialog returns Boolean?, and both Nothing and False skip
        ' the copy-back, so closing without OK leaves the options unchanged.
        Dim miOptionsTmp = OpcionesDeBusquedaVO.CreateNew
        miOptionsTmp.FromVO(Me.ZOpcionesDeBusqueda)


        Dim ObjVentanaOpcionesDeBusquedaDialog As New VentanaOpcionesDeBusquedaDialog
        ObjVentanaOpcionesDeBusquedaDialog.FromVO(miOptionsTmp)

        Dim result = ObjVentanaOpcionesDeBusquedaDialog.ShowDialog()
        If result = True Then
            ''Se ha pulsado OK y podemos cargar las opciones
            Dim destinoOpcionesDeBusquedaVO = OpcionesDeBusquedaVO.CreateNew
            destinoOpcionesDeBusquedaVO.FromVO(ObjVentanaOpcionesDeBusquedaDialog.ToVO())
            ' Copied into the ReadOnly field, not assigned, so references already handed out stay
            ' valid.
            ObjOpcionesDeBusqueda.FromVO(destinoOpcionesDeBusquedaVO)

        End If
    End Sub


    ''' <summary>
    ''' Comando Opciones para saber
    ''' si está habilitado
    ''' </summary>
    Private Sub BotonOpcionesCmd_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        ' Opciones is enabled exactly when Ejecutar is.
        e.CanExecute = semaforoEjecutar
        e.Handled = True
    End Sub

#End Region

#End Region

#Region "Métodos generales"

    Private Sub AccionButtonCancelar()
        Try
            ' The source is disposed at the end of each run, and Cancel on a disposed
            ' CancellationTokenSource throws ObjectDisposedException. It is swallowed so that
            ' ZTaskBotonCancelarPulsado is still raised.
            SourceCancellationToken.Cancel()

        Catch ex As ObjectDisposedException

        End Try
        OnTaskBotonCancelarPulsado()
    End Sub

#End Region

#Region "Método para arrancar proceso"

    ''' <summary>
    ''' Async Sub: an exception not caught here, including the one thrown for an unexpected status,
    ''' reaches the dispatcher's unhandled-exception path.
    ''' </summary>
    Private Async Sub AccionButtonEjecutar()

        ' A cancelled CancellationTokenSource cannot be reset, so each run gets a new one. It must
        ' exist before the searcher is built, because the token passed to the searcher belongs to
        ' this run.
        Dim miSourceCancellationToken As New CancellationTokenSource
        SourceCancellationToken = miSourceCancellationToken
        TokenCancellation = SourceCancellationToken.Token

        TextBoxInformes.Text = "[Búsqueda de ficheros] Iniciando el proceso....  Espera"

        ' Ejecutar's CanExecute already requires a folder, so this only matters for direct calls.
        ' It exits without raising ZTaskCompletado.
        If String.IsNullOrWhiteSpace(Me.ZDirectorioInicialString) Then
            Me.TextBoxInformes.Text = "No hay directorio inicial. No se puede buscar nada"
            Exit Sub
        End If


        Dim ObjDirectorio = New IO.DirectoryInfo(Me.ZDirectorioInicialString)

        ' The search gets its own copy, so later changes to ZOpcionesDeBusqueda don't reach a
        ' running search.
        Dim miCloneOptions = OpcionesDeBusquedaVO.CreateNew
        miCloneOptions.FromVO(Me.ZOpcionesDeBusqueda)

        objBuscadorFicheros = New BuscarFicherosGalvarelTask(miCloneOptions,
                                                          ObjDirectorio,
                                                          Me.Progress, Me.TokenCancellation) With {
                                                          .SeEscribeElLog = True
                                                          }
        Dim miBuscadorFicheros = objBuscadorFicheros

        ''Lanzo la tareas búsqueda de ficheros. Si el proceso de 
        ''búsqueda es muy extensa entonces hay que advertir que 
        ''es larga espera. Al mismo tiempo los datos de la Listada de ficheros
        ''aparecerá inmeditamente y paulatinamente en la IU de la ventana de diálogo
        Dim ListaDeFicherosEncontrados = Await Task(Of ObservableCollection(Of FileInfo)).Run(Function()
                                                                                                  ' Runs on a thread-pool thread. Progress still
                                                                                                  ' reaches the UI through the Progress instance, and
                                                                                                  ' the Await resumes on the UI thread, so the code
                                                                                                  ' below can touch controls.
                                                                                                  miBuscadorFicheros.ExecuteTrabajo()
                                                                                                  Return miBuscadorFicheros.ColeccionFicherosObservableFI
                                                                                              End Function)

        ' A newer run has replaced this one; only its own token source is released here.
        If miBuscadorFicheros IsNot objBuscadorFicheros Then
            miSourceCancellationToken.Dispose()
            Exit Sub
        End If


        ' The outcome is read from the searcher's TaskStatus, not from the awaited Task. If
        ' ExecuteTrabajo throws, the Await rethrows and none of the code below runs.
        Select Case objBuscadorFicheros.TaskStatus
            Case TaskStatus.RanToCompletion


                Me.TextBoxInformes.Text = "¡¡ Hecho!!"
                If objBuscadorFicheros.ListaFicherosOfFileInfo.Count = 0 Then
                    Me.TextBoxInformes.Text += Environment.NewLine
                    Me.TextBoxInformes.Text += "¡¡ ATENCIÓN !! Directorio " + objBuscadorFicheros.DirectorioInicialDeBusquedaDI.FullName
                    Me.TextBoxInformes.Text += Environment.NewLine
                    Me.TextBoxInformes.Text += "¡¡ ATENCIÓN !! No se ha encontrado ningún fichero en ese directorio."
                End If


            Case TaskStatus.Faulted

                Me.TextBoxInformes.Text = "Error no controlado"
            Case TaskStatus.Canceled

                ' Appends to the text already shown, including the message written by the Cancel
                ' command.
                Me.TextBoxInformes.Text += "Cancelado por el usuario"

                Me.TextBoxInformes.Text += Environment.NewLine

            ' Any other status throws a report here, and the throw skips the disposal and
            ' ZTaskCompletado below.
            Case Else

                Using SalidaExcepcion As New StringWriter(CultureInfo.CurrentCulture)
                    SalidaExcepcion.WriteLine("----")
                    SalidaExcepcion.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                    SalidaExcepcion.WriteLine("Problema detectado: ")
                    SalidaExcepcion.WriteLine("El proceso Task no actualiza correctamente la variable TaskStatus")
                    SalidaExcepcion.WriteLine("Valor recibido: [{0}]", objBuscadorFicheros.TaskStatus)
                    SalidaExcepcion.WriteLine("----------------")
                    SalidaExcepcion.WriteLine(objBuscadorFicheros.ToInforme())
                    SalidaExcepcion.WriteLine("/ Eof")
                    SalidaExcepcion.Flush()
                    Dim miMessage As String = SalidaExcepcion.ToString
                    Throw New Exception(miMessage)
                End Using

        End Select

        ' Disposed after each run. Later Cancel presses reach this disposed source, which the
        ' handler in AccionButtonCancelar absorbs.
        miSourceCancellationToken.Dispose()
        AccionEjecurtarEnPorceso = False
        CommandManager.InvalidateRequerySuggested()
        ' Raised for completed, faulted and cancelled runs alike. Read the searcher's state to
        ' tell them apart.
        Me.OnTaskCompletado()

    End Sub

#End Region

#Region "Ficheros de configuración"

    Public Sub LeerDatosDeIni()
        Try
            ' The INI file is named after this module without its extension, and the section is
            ' the class name. For example, a module named X.dll gives the file name "X" and the
            ' section "UC_BuscaFicherosTask".
            Dim AssemblyName As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim ClassName As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using IniFile As New IniFile(AssemblyName)
                Me.ObjOpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = IniFile.GetBoolean(ClassName, "PermitirBusquedasRecursivasEnSubdirectorios", False)
                Me.ObjOpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades = IniFile.GetBoolean(ClassName, "PermitirDirectoriosRaizDeUnidades", True)
                Me.ObjOpcionesDeBusqueda.PermitirDirectoriosVacios = IniFile.GetBoolean(ClassName, "PermitirDirectoriosVacios", True)
                Me.ObjOpcionesDeBusqueda.PermitirDirectoriosReadOnly = IniFile.GetBoolean(ClassName, "PermitirDirectoriosReadOnly", True)
                Me.ObjOpcionesDeBusqueda.PermitirDirectoriosOcultos = IniFile.GetBoolean(ClassName, "PermitirDirectoriosOcultos", False)
                Me.ObjOpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco = IniFile.GetBoolean(ClassName, "PermitirDirectoriosQueNoExistenEnDisco", False)
                Me.ObjOpcionesDeBusqueda.PermitirFicherosVacios = IniFile.GetBoolean(ClassName, "PermitirFicherosVacios", True)
                Me.ObjOpcionesDeBusqueda.PermitirFicherosReadOnly = IniFile.GetBoolean(ClassName, "PermitirFicherosReadOnly", True)
                Me.ObjOpcionesDeBusqueda.PermitirFicherosOcultos = IniFile.GetBoolean(ClassName, "PermitirFicherosOcultos", False)
                Me.ObjOpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco = IniFile.GetBoolean(ClassName, "PermitirFicherosQueNoExistenEnDisco", False)
                ' Sizes are stored as Int32, and 0 is the default for both limits.
                Me.ObjOpcionesDeBusqueda.TamañoMaximo = IniFile.GetInt32(ClassName, "TamañoMaximo", 0)
                Me.ObjOpcionesDeBusqueda.TamañoMinimo = IniFile.GetInt32(ClassName, "TamañoMinimo", 0)
                Me.ControlOpenFolder.ZText = IniFile.GetString(ClassName, "ControlOpenFolderText", String.Empty)

                Me.memoryHeight = IniFile.GetDouble(ClassName, "MemoryHeight", 0.0R)
                Me.memoryWidth = IniFile.GetDouble(ClassName, "memoryWidth", 0.0R)
                Dim EstadoContraccion As Integer = IniFile.GetInt32(ClassName, "VisibilityExpandedCollapsed", 0)
                EstadoContraccion = IniFile.GetInt32(ClassName, "EstadoContraccion", 0)

                ' The state applied comes from EstadoContraccion. 0..3 follow the enum order, and
                ' anything else falls back to None.
                Select Case EstadoContraccion

                    Case 0
                        Me.campoEstadoContraccion = EstadoContraccionE.None
                    Case 1
                        Me.campoEstadoContraccion = EstadoContraccionE.TodoVisible
                    Case 2
                        Me.campoEstadoContraccion = EstadoContraccionE.OcultoElTexto
                    Case 3
                        Me.campoEstadoContraccion = EstadoContraccionE.OcultoTextoMasPorcentaje

                    Case Else
                        Me.campoEstadoContraccion = EstadoContraccionE.None

                End Select

                ' The field is set first because the setter applies the layout without storing the
                ' state.
                Me.ZMostrarEstadoContraccion = campoEstadoContraccion
            End Using
        Catch ex As Exception
            Using writerSalida As New StringWriter
                writerSalida.WriteLine("---")
                writerSalida.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                writerSalida.WriteLine(ex.Message)
                writerSalida.WriteLine(" /Eof")
                writerSalida.Flush()
                ' The original exception is kept as InnerException, and the message adds the INI
                ' context.
                Throw New Exception(writerSalida.ToString, ex)
            End Using
        End Try
    End Sub

    Public Sub GuardarDatosEnIni()
        Try
            Dim AssemblyName As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim ClassName As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using IniFile As New IniFile(AssemblyName)
                IniFile.WriteValue(ClassName, "PermitirBusquedasRecursivasEnSubdirectorios", Me.ObjOpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                IniFile.WriteValue(ClassName, "PermitirDirectoriosRaizDeUnidades", Me.ObjOpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                IniFile.WriteValue(ClassName, "PermitirDirectoriosVacios", Me.ObjOpcionesDeBusqueda.PermitirDirectoriosVacios)
                IniFile.WriteValue(ClassName, "PermitirDirectoriosReadOnly", Me.ObjOpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                IniFile.WriteValue(ClassName, "PermitirDirectoriosOcultos", Me.ObjOpcionesDeBusqueda.PermitirDirectoriosOcultos)
                IniFile.WriteValue(ClassName, "PermitirDirectoriosQueNoExistenEnDisco", Me.ObjOpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
                IniFile.WriteValue(ClassName, "PermitirFicherosVacios", Me.ObjOpcionesDeBusqueda.PermitirFicherosVacios)
                IniFile.WriteValue(ClassName, "PermitirFicherosReadOnly", Me.ObjOpcionesDeBusqueda.PermitirFicherosReadOnly)
                IniFile.WriteValue(ClassName, "PermitirFicherosOcultos", Me.ObjOpcionesDeBusqueda.PermitirFicherosOcultos)
                IniFile.WriteValue(ClassName, "PermitirFicherosQueNoExistenEnDisco", Me.ObjOpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco)
                IniFile.WriteValue(ClassName, "TamañoMaximo", Me.ObjOpcionesDeBusqueda.TamañoMaximo)
                IniFile.WriteValue(ClassName, "TamañoMinimo", Me.ObjOpcionesDeBusqueda.TamañoMinimo)
                IniFile.WriteValue(ClassName, "ControlOpenFolderText", ControlOpenFolder.ZText)

                Dim miEnum As Integer

                ' The mapping is explicit so the stored number does not depend on the numeric
                ' values of the Visibility enum. The name is also written beside it for reading.
                Select Case TextBoxInformes.Visibility
                    Case Visibility.Visible
                        miEnum = 0
                    Case Visibility.Hidden
                        miEnum = 1
                    Case Visibility.Collapsed
                        miEnum = 2
                End Select

                IniFile.WriteValue(ClassName, "VisibilityExpandedCollapsed", miEnum)
                IniFile.WriteValue(ClassName, "VisibilityExpandedCollapsedInfo", TextBoxInformes.Visibility.ToString)
                IniFile.WriteValue(ClassName, "MemoryHeight", memoryHeight)
                IniFile.WriteValue(ClassName, "MemoryWidth", memoryWidth)

                ' Must mirror the read-side table in LeerDatosDeIni. Change both together.
                Select Case campoEstadoContraccion
                    Case Wpf_Dll_Libreria_2024.UC_BuscaFicherosTask.EstadoContraccionE.None
                        miEnum = 0
                    Case Wpf_Dll_Libreria_2024.UC_BuscaFicherosTask.EstadoContraccionE.TodoVisible
                        miEnum = 1
                    Case Wpf_Dll_Libreria_2024.UC_BuscaFicherosTask.EstadoContraccionE.OcultoElTexto
                        miEnum = 2
                    Case Wpf_Dll_Libreria_2024.UC_BuscaFicherosTask.EstadoContraccionE.OcultoTextoMasPorcentaje
                        miEnum = 3
                End Select

                IniFile.WriteValue(ClassName, "EstadoContraccion", miEnum)
                IniFile.WriteValue(ClassName, "EstadoContraccionInfo", campoEstadoContraccion.ToString)

                ' Flushed before the Using block disposes the file object.
                IniFile.Flush()
            End Using
        Catch ex As Exception
            Using writerSalida As New StringWriter
                writerSalida.WriteLine("---")
                writerSalida.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                writerSalida.WriteLine(ex.Message)
                writerSalida.WriteLine(" /Eof")
                writerSalida.Flush()
                Throw New Exception(writerSalida.ToString, ex)
            End Using
        End Try

    End Sub

#End Region


End Class
