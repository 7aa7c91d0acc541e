' Event arguments that carry progress by delegating every value, percentage and time string to one
' private PorcentajeRealizado2021 built from the constructor arguments. Each constructor goes
' through that class's three-argument constructor, so the same clamping applies and each instance
' gets its own stopwatch. The copy constructors copy values, not timing. Dispose disposes the
' inner object and drops it.
Namespace Numeros
<Serializable>
Public Class PorcentajeRealizadoEventArgs
    Inherits EventArgs
    Implements IDisposable
    Implements IPorcentajeRealizado
    Implements IPorcentajeRealizadoTiemposString

    ''' <summary>
    ''' Owned by this instance and disposed with it. After Dispose it is Nothing, and every member
    ''' except Identificador dereferences it without a check, so those members throw
    ''' NullReferenceException.
    ''' </summary>
    Private CampoObjCalculosPorcentajeRealizado As PorcentajeRealizado2021
#Region "Constructores   ------------------------------------------------"
    Public Sub New(ByVal valorParcial As Int64, ByVal valorCienPorCien As Int64)
        Me.CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(valorParcial, valorCienPorCien, String.Empty)
    End Sub
    Public Sub New(ByVal e As PorcentajeRealizadoEventArgs)
        ' Copies partial, total and identifier from the source. The new inner object shares no
        ' state with the source's, so its time estimates start from zero.
        Me.CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(e.ValorParcial, e.Valor100Por100, e.Identificador)
    End Sub
    Public Sub New(ByVal e As PorcentajeRealizadoEventArgs, ByVal identificacionObjetoLanzador As String)
        Me.CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(e.ValorParcial, e.Valor100Por100, identificacionObjetoLanzador)
    End Sub
    Public Sub New(ByVal valorParcial As Int64, ByVal valorCienPorCien As Int64, ByVal identificacionObjetoLanzador As String)
        Me.CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(valorParcial, valorCienPorCien, identificacionObjetoLanzador)
    End Sub

    Public Property Identificador As String Implements IPorcentajeRealizado.Identificador
        Get
            ' After Dispose the getter returns an empty string instead of failing.
            If Me.CampoObjCalculosPorcentajeRealizado Is Nothing Then
                Return String.Empty
            End If
            Return Me.CampoObjCalculosPorcentajeRealizado.Identificador
        End Get
        Set(value As String)
            If Me.CampoObjCalculosPorcentajeRealizado Is Nothing Then
                ' Setting an identifier after Dispose rebuilds the inner object with partial 0 and
                ' total 100 and clears the disposed flag, so the instance becomes usable again.
                ' The earlier values are not restored.
                Me.CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(0, 100, String.Empty)
                Me._disposedValue = False
            End If
            Me.CampoObjCalculosPorcentajeRealizado.Identificador = value
        End Set
    End Property

    Public Property Valor100Por100 As Int64 Implements IPorcentajeRealizado.Valor100Por100
        Get
            Return Me.CampoObjCalculosPorcentajeRealizado.Valor100Por100
        End Get
        Set(value As Int64)
            ' Clamping happens in the inner setters, so set the total before the partial value.
            Me.CampoObjCalculosPorcentajeRealizado.Valor100Por100 = value
        End Set
    End Property
    Public Property ValorParcial As Int64 Implements IPorcentajeRealizado.ValorParcial
        Get
            Return Me.CampoObjCalculosPorcentajeRealizado.ValorParcial
        End Get
        Set(value As Int64)
            Me.CampoObjCalculosPorcentajeRealizado.ValorParcial = value
        End Set
    End Property
    Public ReadOnly Property ValorParcialNoRealizado As Int64 Implements IPorcentajeRealizado.ValorParcialNoRealizado
        Get
            Return Me.CampoObjCalculosPorcentajeRealizado.ValorParcialNoRealizado
        End Get
    End Property
    Public ReadOnly Property ProcentajeRealizado As Decimal Implements IPorcentajeRealizado.ProcentajeRealizado
        Get
            ' Reading this starts or stops the inner stopwatch, which is the timer the time
            ' strings below measure.
            Return Me.CampoObjCalculosPorcentajeRealizado.ProcentajeRealizado
        End Get
    End Property
    Public ReadOnly Property ProcentajeRealizadoValorInt32 As Integer Implements IPorcentajeRealizado.ProcentajeRealizadoValorInt32
        Get
            Return Me.CampoObjCalculosPorcentajeRealizado.ProcentajeRealizadoValorInt32
        End Get
    End Property
    Public ReadOnly Property ProcentajeTareaNoRealizada As Decimal Implements IPorcentajeRealizado.ProcentajeTareaNoRealizada
        Get
            Return Me.CampoObjCalculosPorcentajeRealizado.ProcentajeTareaNoRealizada
        End Get
    End Property
    ''' <summary>
    ''' Calculo retornamos el tiempo que ha llevado el realizar unas determinadas tareas
    ''' </summary>
    Public Function TiempoInvertidoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoInvertidoToString
        ' If nothing has started the inner stopwatch yet, the first call starts it and reports
        ' near-zero time.
        Return Me.CampoObjCalculosPorcentajeRealizado.TiempoInvertidoToString
    End Function
    ''' <summary>
    ''' Calculamos y actualizamos el tiemp restante para terminar las tareas
    ''' </summary>
    Public Function TiempoRestanteParaAcabarToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoRestanteParaAcabarToString
        Return Me.CampoObjCalculosPorcentajeRealizado.TiempoRestanteParaAcabarToString
    End Function
    ''' <summary>
    ''' Calculamos y actualizamos el tiempo estimado para terminar estas tareas
    ''' </summary>
    Public Function TiempoEstimadoDuracionProcesoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoEstimadoDuracionProcesoToString
        Return Me.CampoObjCalculosPorcentajeRealizado.TiempoEstimadoDuracionProcesoToString
    End Function

    ''' <summary>
    ''' Dejar el valor del objeto a cero
    ''' </summary>
    Public Sub Reset()
        ' Puts the inner object back to partial 0, total 100 and an empty identifier. Its
        ' stopwatch keeps running or stays stopped.
        Me.CampoObjCalculosPorcentajeRealizado.Reset()
    End Sub

    Friend Function ToInforme() As String
        ' Returns the inner object's report unchanged, so it is headed with the
        ' PorcentajeRealizado2021 class name.
        Return Me.CampoObjCalculosPorcentajeRealizado.ToInforme()
    End Function

#End Region '  Constructores  -------------------------------------------------


#Region "Sobrecargar Inicializador   ----------------------------------"
#End Region  '  Constructores  ---------------------------------------------------------------------------------------------------------------------

#Region "IDisposable Support   ----------------------------------------"
    Public ReadOnly Property IsDisposed As Boolean 'No IDisposable
        Get
            Return Me._disposedValue
        End Get
    End Property
    Private _disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Runs only once. When disposing is False, only the flag is set and the inner object is
        ' left alone.
        If Me._disposedValue Then Exit Sub
        Me._disposedValue = True
        If Not disposing Then Exit Sub
        If Me.CampoObjCalculosPorcentajeRealizado IsNot Nothing Then
            Me.CampoObjCalculosPorcentajeRealizado.Dispose()
            Me.CampoObjCalculosPorcentajeRealizado = Nothing
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region ' IDisposable Support
End Class
End Namespace
