Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Flashes Background between two brushes from a thread-pool loop. The UI thread sees only the
''' colour changes sent through InformeProgreso.
''' </summary>
Public Class ButtonParpadeante : Inherits Button
    Implements IDisposable

    ''' <summary> Define el color de parpadeo COLOR1 </summary>
    Public Property ZColorInicialBoton As Brush = New SolidColorBrush(Color.FromRgb(216, 216, 216))

    ''' <summary> Define el color de parpadeo COLOR2 </summary>
    Public Property ZColorSegundoDelBoton As Brush = New SolidColorBrush(Color.FromRgb(242, 242, 242))

    ''' <summary> CANCELA EL INDICADOR <see cref="ButtonParpadeante"/> <see cref="Button"/> </summary>
    Private Sub ButtonParpadeante_Unloaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Unloaded
        ' Stops flashing when the button leaves the visual tree, so the loop stops reporting to a
        ' control that is no longer shown.
        ZParpadeoStop()
        e.Handled = True
    End Sub

    ''' <summary> Para el contador de parpadeo </summary>
    Public Sub ZParpadeoStop()
        ' This only signals the loop. The loop notices at its next check, up to half a second
        ' later.
        If Me.campoDisposedValue = False Then
            sourceCancellationToken.Cancel()
        End If
        Me.Background = ZColorInicialBoton
    End Sub

    'Si de un hilo en particular o de una llamada en particular
    Private ReadOnly InformeProgreso As New Progress(Of Boolean)(
        Function(paramSemaforoEstado As Boolean)
            'Alternar colores
            If paramSemaforoEstado = True Then
                ' True shows the first colour and False the second. The loop reports False first,
                ' so flashing starts on the second colour.
                Me.Background = ZColorInicialBoton
            Else
                Me.Background = ZColorSegundoDelBoton
            End If
            ' The result is discarded, because Progress takes an action.
            Return paramSemaforoEstado
        End Function)

    'cuando el gobierno escucha cumplir la ley en relacion a una condicion previa  asegura con perro guardian de su cumplimiento en mejor programa
    'conocido por el que de los que previene que en caso de falso no va actuar en una ley determinada. sirva en si impugnación de efecto contrario
    Private sourceCancellationToken As New System.Threading.CancellationTokenSource()
    ''' <summary>
    ''' Replaced by a fresh source on every start, so an earlier stop does not cancel a new run.
    ''' </summary>
    Private tokenCancellation As System.Threading.CancellationToken = sourceCancellationToken.Token

    ''' <summary> Alterna el indicador cada medio segundo durante dos minutos o hasta que se cancele </summary>
    ''' <remarks> Sin -&gt; bolean con condicional de cancelación </remarks>
    Private Function DoProcessing(paramProgress As IProgress(Of Boolean), paramTokenCancelacion As System.Threading.CancellationToken) As Boolean
        Dim booleano As Boolean = False

        ' At 500 ms per step, two minutes gives about 240 reports.
        Dim fechaLimite As DateTime = DateTime.Now.AddMinutes(2)
        Do
            'Comprobar la cancelacion antes del cambio del indicador
            If paramTokenCancelacion <> Nothing Then
                ' The outer test compares with Nothing, the default token, which can never be
                ' cancelled. Only a real token gets checked here.
                If paramTokenCancelacion.IsCancellationRequested = True Then
                    Exit Do
                End If
            End If

            ' Blocks a pool thread, not the UI thread, because this runs under Task.Run.
            System.Threading.Thread.Sleep(500)

            If paramProgress IsNot Nothing Then
                paramProgress.Report(booleano)
            End If
            ' Flipped after each report so successive reports alternate.
            booleano = Not booleano
        Loop While DateTime.Now < fechaLimite
        Return booleano
    End Function

    Public Async Sub ZParpadeoStart()
        'Levanto la bandera roja el estar en marchar el led parpadeando del mert
        If Me.campoDisposedValue = False Then
            sourceCancellationToken.Cancel()
        End If
        sourceCancellationToken = New System.Threading.CancellationTokenSource()
        tokenCancellation = sourceCancellationToken.Token

        ' The await resumes on the UI thread, so the colour reset below can touch the control.
        Await Task.Run(Function() DoProcessing(InformeProgreso, tokenCancellation))

        ' Reached after both the two-minute timeout and a cancellation, leaving the first colour.
        Me.Background = ZColorInicialBoton
    End Sub

#Region "{+AQUI:IDisposable}"
    ''' <summary> ''' PATRON OBLIGRATORIO IDisposable CORRECTO ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
    Private campoDisposedValue As Boolean
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Me.campoDisposedValue = False Then
            ' Set before releasing anything, so repeated Dispose calls do nothing.
            Me.campoDisposedValue = True
            If paramQuienMeLLama = True Then
                'Libere otros estados (objetos administrados).
                If Me.sourceCancellationToken IsNot Nothing Then
                    Me.sourceCancellationToken.Cancel()
                    Me.sourceCancellationToken.Dispose()
                End If
                'Libere sus recursos no administrados propios y establezca los campos grandes en Nothing.
                If tokenCancellation <> Nothing Then
                    tokenCancellation = Nothing
                End If
            End If
        End If
    End Sub
    ''' PATRON OBLIGRATORIO IDisposable CORRECTO
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
