' Lets the user pick a folder, checks the names found in it on a worker thread, and shows progress
' and a final report in the report box. AccionBusquedaRulesDirectoriosFicheros builds a fresh
' checker from the folder, the recursion choice, the shared Progress and the token, then awaits
' its work. The comprobacionEnCurso flag blocks a second run and disables the accept command until
' the Finally clears it. The last checker stays in objComprobarFotos for AccionImprimir, and the
' cancel command only bubbles a routed event to the hosting screen.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2024.Serilog
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.IO.Printer
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Dll_Infraestructura2024.Util.Numeros
Imports Wpf_Dll_Libreria_2024

Partial Public Class Uc_FotosComprobarEstandarNombres
    Inherits UserControl

    ''' <summary>
    ''' Built with the field initializers, so the Progress captures the synchronization context of
    ''' the thread creating the control; when that is the UI thread, each report is posted back
    ''' there before touching the text box.
    ''' </summary>
    Private ReadOnly progress As New Progress(Of PorcentajeRealizadoEventArgs)(Sub(porcentaje As PorcentajeRealizadoEventArgs)
                                                                                  ' Created lazily on the first report and Shared, so
                                                                                  ' every instance of this control serializes its
                                                                                  ' updates through the same mutex.
                                                                                  If campoMutex Is Nothing Then campoMutex = New Mutex()
                                                                                  campoMutex.WaitOne()
                                                                                  ControlTextBoxInformesDelProceso.ZActualizaDatos(porcentaje)
                                                                                  campoMutex.ReleaseMutex()
                                                                              End Sub)
    ''' <summary>
    ''' One source per control, so every run of this control receives the same token.
    ''' </summary>
    Private ReadOnly sourceCancellationToken As New CancellationTokenSource()
    Private ReadOnly tokenCancellation As CancellationToken = sourceCancellationToken.Token
    Private objComprobarFotos As FotosComprobarEstandarNombresGalvarel
    ''' <summary>
    ''' True only while the check is being awaited; it guards re-entry and drives the accept
    ''' command's CanExecute.
    ''' </summary>
    Private comprobacionEnCurso As Boolean

    ''' <summary>
    ''' Registered once for the type with Bubble routing, so the event travels up to any ancestor
    ''' that handles it.
    ''' </summary>
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_FotosComprobarEstandarNombres))
    Private Shared campoMutex As Mutex = Nothing

    Public Sub New()

        InitializeComponent()

    End Sub

    Private Async Sub AccionBusquedaRulesDirectoriosFicheros()

        ' A second call while a check is running returns at once instead of starting an
        ' overlapping run.
        If comprobacionEnCurso Then Exit Sub

        'Limpiar
        ControlTextBoxInformesDelProceso.ZClear()
        'Limpiar

        'Control de integridad de datos
        If ControlOpenFolder IsNot Nothing Then

            ' An empty or whitespace-only path counts as missing.
            If String.IsNullOrWhiteSpace(value:=ControlOpenFolder.ZText) Then

                ControlTextBoxInformesDelProceso.ZTextoInformesAppendLine("Falta el directorio que se quiere explorar")
                Exit Sub

            End If

            ' Each run replaces the previous checker, so AccionImprimir prints the log of the
            ' latest run that reached this point.
            objComprobarFotos = FotosComprobarEstandarNombresGalvarel.CreateNew
            objComprobarFotos.ValorEntradaDirectorioInicialDI = New IO.DirectoryInfo(ControlOpenFolder.ZText)
            objComprobarFotos.ValorEntradaPermitirBusquedasRecursivasEnSubdirectorios = CheckBoxBusquedaRecursiva.IsChecked.Value
            objComprobarFotos.Progress = progress
            objComprobarFotos.TokenCancelacion = tokenCancellation
            objComprobarFotos.ValorEntradaSeEscribeElLog = True

            ' If the token is already cancelled, the work never starts and the Await throws. Once
            ' the work has started, only the checker can observe the token. A start folder that
            ' cannot be read throws too; the Catch shows the message and no report is built.
            comprobacionEnCurso = True
            Try
                ' ExecuteTrabajo runs on a thread-pool thread so the UI stays responsive; the
                ' Await resumes on the captured UI context, where the report box can be touched.
                Await Task.Run(Sub()

                                   objComprobarFotos.ExecuteTrabajo()

                               End Sub, tokenCancellation)
            Catch ex As Exception
                ControlTextBoxInformesDelProceso.ZTextoInformesAppendLine(ex.Message)
                ' Leaving from inside the Try still runs the Finally, so a failed run also clears
                ' the flag and re-enables the accept button, but writes no summary.
                Exit Sub
            Finally
                comprobacionEnCurso = False
                ' Makes WPF re-query CanExecute now; otherwise the accept button could stay
                ' disabled until the next input event.
                CommandManager.InvalidateRequerySuggested()
            End Try

            'Generar informe
            Dim sb As New IO.StringWriter
            ' Declared outside the Using so the text outlives the writer.
            Dim Linea As String

            Using (sb)

                sb.WriteLine("Proceso RUN TASK Finalizado")
                sb.WriteLine("Busca el informe generado en la carpeta ")
                sb.WriteLine("[{0}]", ControlOpenFolder.ZText)
                sb.WriteLine("para obtener la lista de directorios y de ficheros ")
                sb.WriteLine("que no cumplen las RULES de formacion del nombre")
                sb.WriteLine()
                sb.WriteLine(objComprobarFotos.ValorSalidaTextoLogSencillo)
                sb.WriteLine()
                sb.Flush()
                Linea = sb.ToString

            End Using

            ' Appended after the progress lines the run already wrote, since the box is cleared
            ' only at the start.
            ControlTextBoxInformesDelProceso.ZTextoInformesAppendLine(Linea)

            'Generar informe

        End If

    End Sub

    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccionBusquedaRulesDirectoriosFicheros()

    End Sub

    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' Re-evaluated after the Finally calls InvalidateRequerySuggested.
        e.CanExecute = Not comprobacionEnCurso

    End Sub

#Region "Evento interno de la grid que se traslada afuera porque da de si para devolver el control de la app a otra pantalla"

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        OnBotonCancelarPulsado()

    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' Cancel stays available during a check; it only raises the navigation event and does not
        ' cancel the token.
        e.CanExecute = True

    End Sub

    ''' <summary>
    ''' Evento personalizado de la grid principal para Cerrar la grid y volver atras
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' Handlers are kept on the routed event, and raising goes through
            ' OnBotonCancelarPulsado, not the RaiseEvent block.
            MyBase.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()

        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))

    End Sub

#End Region

#Region "Metodos Publicos"

    Private Sub ControlDirectorioDeBusqueda_ZValueChanged(sender As Object, e As RoutedEventArgs)

        ' Lo dejaos ya que se puede utilizar para demostrar el funcionamiento 

    End Sub

    ''' <summary>
    ''' Keeps objComprobarFotos, so the last log can still be printed after clearing.
    ''' </summary>
    Public Sub ZClear()

        ControlOpenFolder.ZClear()
        CheckBoxBusquedaRecursiva.IsChecked = False
        ControlTextBoxInformesDelProceso.ZClear()

    End Sub

    Public Sub AccionImprimir()

        ' Nothing to print before any run, or when the latest log is empty or whitespace.
        If objComprobarFotos Is Nothing OrElse String.IsNullOrWhiteSpace(objComprobarFotos.ValorSalidaTextoLogSencillo) Then

            MessageBox.Show("No existe ningun informe para imprimir", "Problema", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)

        Else

            WpfLanzarNotepad.MostarTextoToNotePad(objComprobarFotos.ValorSalidaTextoLogSencillo)

            ' The print document is disposed once PrintDialog returns.
            Using objPrinterDoc As Wpf_ImpresionFlowDocument = Wpf_ImpresionFlowDocument.CreateNew

                objPrinterDoc.TextoParaImprimir = objComprobarFotos.ValorSalidaTextoLogSencillo
                objPrinterDoc.PrintDialog()

            End Using

        End If

    End Sub

#End Region

End Class
