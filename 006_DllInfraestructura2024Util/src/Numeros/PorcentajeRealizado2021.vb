' Tracks progress as a partial count against a total and turns it into a percentage rounded to two
' decimals. It also estimates elapsed, remaining and total time from a Stopwatch. Both values are
' clamped when set: the total is floored at zero, and the partial value is floored at zero and
' capped only by a positive total, so the total should be set first. Reading ProcentajeRealizado
' drives the timing, starting the stopwatch while work is incomplete and stopping it once the
' partial value reaches the total. The time methods extrapolate from elapsed ticks per completed
' unit.
Imports System.Globalization
Imports System.IO

Namespace Numeros
<Serializable>
Public Class PorcentajeRealizado2021
    Implements IPorcentajeRealizado
    Implements IPorcentajeRealizadoTiemposTimeSpan 'Calculos con Variables Long/Int64 y valor de retorno de cualquier valor de TiSpan
    Implements IPorcentajeRealizadoTiemposString
    Implements IDisposable
    ''' <summary>
    ''' Shared by all instances and created when the class is first used.
    ''' </summary>
    Private Shared campoMutex As Threading.Mutex = New Threading.Mutex() 'Se inicializa aquí para evitar problemas.

#Region "Informacion de la clase"
    Public Shared ReadOnly Property CompanyName As String
        Get
            Return "Empresa Ejemplo - Autor Ejemplo"
        End Get
    End Property
    Public ReadOnly Property ProductName As String
        Get
            ' The name is cached on first read. GetCurrentMethod is this getter, whose declaring
            ' type is PorcentajeRealizado2021, so the value is that class name even for a derived
            ' instance.
            If productNameCampo.Length = 0 Then
                productNameCampo = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name
            End If
            Return productNameCampo
        End Get
    End Property
    Public Shared ReadOnly Property ProductVersion As String
        Get
            Return "24.04.16.1631"
        End Get
    End Property
    Private productNameCampo As String = String.Empty

#End Region '/ Informacion de la clase   -----------------------------------------------------------------------

#Region "Constructores "
    ''' <summary>
    ''' Crear etiqueta sin contenidos
    ''' </summary>
    Protected Sub New()
        ' The protected default gives total 0, partial 0 and identifier "PorcentajeRealizado".
        ' With a total of 0 the percentage is always 0.
        Me.New(0, 0, "PorcentajeRealizado")
    End Sub
    ''' <summary>
    ''' Crear etiqueta con solo los valores parciales y máximo
    ''' </summary>
    Public Sub New(ByVal valorParcial As Int64,
                   ByVal valorCienPorCien As Int64)

        Me.New(valorParcial, valorCienPorCien, String.Empty)

    End Sub
    Public Sub New(ByVal e As PorcentajeRealizado2021,
                   ByVal identificacionObjetoLanzador As String)

        ' Copies only the numbers and the identifier. The source's stopwatch is not carried over,
        ' so the copy's timing starts afresh.
        Me.New(e.ValorParcial, e.Valor100Por100, identificacionObjetoLanzador)

    End Sub
    Public Sub New(ByVal e As PorcentajeRealizado2021)

        Me.New(e.ValorParcial, e.Valor100Por100, e.Identificador)

    End Sub
    Public Sub New(ByVal paramValorParcial As Int64,
                    ByVal paranValorCienPorCien As Int64,
                    ByVal paramIdentificacionObjetoLanzador As String)
        MyBase.New()
        ' Set after the total, so the partial value is floored at zero and capped by a positive
        ' total.
        Me.Valor100Por100 = paranValorCienPorCien
        ValorParcial = paramValorParcial
        ' The identifier goes straight to the field, bypassing the mutex used by the Identificador
        ' setter.
        Me._identificacionObjetoLanzador = paramIdentificacionObjetoLanzador
    End Sub

    Public Overloads Shared Function CreateNew() As PorcentajeRealizado2021
        Return New PorcentajeRealizado2021()
    End Function

    Public Overloads Shared Function Create(ByVal pValorParcial As Int64,
                                            ByVal pValorCienPorCien As Int64,
                                            ByVal pIdentificacionObjetoLanzador As String) As PorcentajeRealizado2021
        ' The initializer runs after New(); the total is set first so ValorParcial is capped by
        ' it. The identifier is written directly, without the mutex.
        Dim retorno As PorcentajeRealizado2021 = New PorcentajeRealizado2021() With
                                                                   {.Valor100Por100 = pValorCienPorCien,
                                                                    .ValorParcial = pValorParcial,
                                                                    ._identificacionObjetoLanzador = pIdentificacionObjetoLanzador}
        Return retorno
    End Function


#End Region   '/ Constructores



    ''' <summary>
    ''' Instance read-only zero used as the lower bound for both the total and the partial value.
    ''' </summary>
    Private ReadOnly CERO_LONG As Int64 = 0

    Public Property Valor100Por100 As Int64 Implements IPorcentajeRealizado.Valor100Por100
        Get
            Return _valor100Por100
        End Get
        Set(value As Int64)
            ' Negative totals become 0. Lowering the total does not re-cap a partial value already
            ' stored: with partial 80 of 100 and the total then set to 50, ValorParcialNoRealizado
            ' returns -30.
            If value < CERO_LONG Then value = CERO_LONG
            _valor100Por100 = value
        End Set
    End Property
    Dim _valor100Por100 As Int64 = CERO_LONG

    Public Property ValorParcial As Int64 Implements IPorcentajeRealizado.ValorParcial
        Get
            Return Me._valorParcialNumero
        End Get
        Set(value As Int64)
            If value < CERO_LONG Then value = CERO_LONG
            ' With a total of 0 the cap is skipped, so partial 50 set against total 0 stays 50,
            ' although CalculoPorcentaje still reports 0%.
            If value > Me.Valor100Por100 Then
                If Me.Valor100Por100 > CERO_LONG Then value = Me.Valor100Por100
            End If
            Me._valorParcialNumero = value
        End Set
    End Property
    Dim _valorParcialNumero As Int64 = CERO_LONG

    Public Property Identificador As String Implements IPorcentajeRealizado.Identificador
        Get
            Return _identificacionObjetoLanzador
        End Get
        Set(value As String)
            ' Recreates the shared mutex if it is ever Nothing, then holds it only around the
            ' single field write. The getter reads without it.
            If campoMutex Is Nothing Then
                campoMutex = New Threading.Mutex()
            End If
            campoMutex.WaitOne()
            _identificacionObjetoLanzador = value
            campoMutex.ReleaseMutex()
        End Set
    End Property
    Dim _identificacionObjetoLanzador As String = String.Empty
    Public ReadOnly Property IdentificadorMasPorcentaje As String
        Get
            Dim retorno As String
            ' Formats in the current culture with at most two decimals. Identifier "Copia" at
            ' 33.33 gives "Copia .: 33.33%", and an empty identifier at 50 gives "50%". Reading
            ' this property also starts or stops the stopwatch through ProcentajeRealizado.
            If Not String.IsNullOrEmpty(_identificacionObjetoLanzador) Then
                retorno = String.Format(CultureInfo.CurrentCulture,
                                        "{0} .: {1:#0.##}%",
                                            _identificacionObjetoLanzador,
                                            ProcentajeRealizado)
            Else
                retorno = String.Format(CultureInfo.CurrentCulture,
                                        "{0:#0.##}%",
                                            Me.ProcentajeRealizado)
            End If
            Return retorno
        End Get
    End Property



    Public ReadOnly Property ValorParcialNoRealizado As Int64 Implements IPorcentajeRealizado.ValorParcialNoRealizado
        Get
            Return Me.Valor100Por100 - Me.ValorParcial
        End Get
    End Property
    Public ReadOnly Property ProcentajeRealizado As Decimal Implements IPorcentajeRealizado.ProcentajeRealizado
        Get
            ' Reading the percentage has a side effect. While partial is below total the stopwatch
            ' is started or kept running; once partial reaches total it is stopped, freezing the
            ' elapsed time. With total 0 and partial 0, the stop branch is taken.
            If Me.ValorParcial >= Me.Valor100Por100 Then
                Me.StopWatchStop()
            Else
                Me.StopWatchStart()
            End If
            Return CalculoPorcentaje(Me.ValorParcial, Me.Valor100Por100)
        End Get
    End Property
    Public ReadOnly Property ProcentajeRealizadoValorInt32 As Integer Implements IPorcentajeRealizado.ProcentajeRealizadoValorInt32
        Get
            ' Floors instead of rounding, so 66.67 gives 66. It also triggers the stopwatch side
            ' effect.
            Return Convert.ToInt32(Math.Floor(Me.ProcentajeRealizado))
        End Get
    End Property
    Public ReadOnly Property ProcentajeTareaNoRealizada As Decimal Implements IPorcentajeRealizado.ProcentajeTareaNoRealizada
        Get
            ' Complement of the rounded percentage, so 33.33 done gives 66.67. It also starts or
            ' stops the stopwatch.
            Return Decimal.Subtract(100, Me.ProcentajeRealizado)
        End Get
    End Property


    ''' <summary>
    ''' Reapplies the setters' clamps so the result stays between 0 and 100 even when the stored
    ''' partial exceeds a zero or lowered total. For example, 1 of 3 gives 100 / 3 = 33.333… as a
    ''' Double, which is converted to Decimal and rounded to 33.33.
    ''' </summary>
    Private Shared Function CalculoPorcentaje(ByVal valorParcial As Int64, ByVal valorCienPorCien As Int64) As Decimal
        If valorParcial < 1 Then valorParcial = 0
        ' A total below 1 forces the partial to 0, so every zero-total case returns 0.
        If valorCienPorCien < 1 Then valorParcial = 0
        If valorParcial > valorCienPorCien Then
            If valorCienPorCien > 0 Then
                valorParcial = valorCienPorCien
            End If
        End If

        Dim retorno As Decimal
        If valorParcial <= 0 Or valorCienPorCien <= 0 Then
            retorno = 0
        Else
            retorno = Convert.ToDecimal((valorParcial * 100) / valorCienPorCien)
            If retorno < 0 Then retorno = 0
            If retorno > 100 Then retorno = 100
        End If
        retorno = Math.Round(retorno, 2)
        Return retorno
    End Function


    Private Sub StopWatchStart()
        If Me.objStopWatch Is Nothing Then
            Me.objStopWatch = New Stopwatch()
        End If
        ' An already running stopwatch is left as is. A stopped one resumes, adding to its earlier
        ' elapsed time instead of restarting from zero.
        If Me.objStopWatch.IsRunning Then Exit Sub
        Me.objStopWatch.Start()
    End Sub
    Private Sub StopWatchStop()
        ' Without a stopwatch there is nothing to stop. Stopping keeps Elapsed, which the time
        ' methods read afterwards.
        If Me.objStopWatch Is Nothing Then Exit Sub
        Me.objStopWatch.Stop()
    End Sub
    <NonSerialized> Private objStopWatch As Stopwatch

#Region "IPorcentajeRealizadoTiempos"
    ''' <summary>
    ''' Calculo retornamos el tiempo que ha llevado el realizar unas determinadas tareas
    ''' </summary>
    Public Function TiempoInvertidoToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoInvertidoToTimeSpan
        ' If nothing has started timing yet, this call starts the stopwatch, so the first result
        ' is close to zero.
        If Me.objStopWatch Is Nothing Then StopWatchStart()
        Return Me.objStopWatch.Elapsed
    End Function
    ''' <summary>
    ''' Calculo retornamos el tiempo que ha llevado el realizar unas determinadas tareas
    ''' </summary>
    Public Function TiempoInvertidoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoInvertidoToString
        Dim retorno As String
        If Me.objStopWatch Is Nothing Then StopWatchStart()
        Dim tiempoDuracionTotal As TimeSpan = Me.objStopWatch.Elapsed
        retorno = String.Format("{0,-18}: {1}", "Tiempo invertido ", Me.FormatoTiempo(tiempoDuracionTotal))
        Return retorno
    End Function

    ''' <summary>
    ''' Calculamos y actualizamos el tiemp restante para terminar las tareas
    ''' </summary>
    Public Function TiempoRestanteParaAcabarToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoRestanteParaAcabarToTimeSpan
        If Me.objStopWatch Is Nothing Then StopWatchStart()
        Dim ticksPorIdentificador As Int64 'Based on the ones you already processed, calculating the ticks for each object
        ' The cost per unit is measured in ticks: elapsed ticks divided by completed units, or the
        ' whole elapsed time when none are done. For example, 10 s elapsed (100,000,000 ticks)
        ' with 20 of 100 done gives 5,000,000 ticks per unit.
        If Me.ValorParcial < 1 Then
            ticksPorIdentificador = Convert.ToInt64(Me.objStopWatch.Elapsed.Ticks)
        Else
            Try
                ticksPorIdentificador = Convert.ToInt64(Math.Floor(Me.objStopWatch.Elapsed.Ticks / Me.ValorParcial))
            Catch exOptimation As OverflowException
                ticksPorIdentificador = Convert.ToInt64(Me.objStopWatch.Elapsed.Ticks)
            Catch ex As Exception
                Throw
            End Try
        End If

        Dim retorno As Int64
        Dim retornoTiempo As TimeSpan
        ' Multiplies per-unit ticks by the units left: 5,000,000 × 80 = 400,000,000 ticks, a
        ' TimeSpan of 40 s.
        retorno = Convert.ToInt64(Math.Floor(CDec(ticksPorIdentificador * (Me.Valor100Por100 - Me.ValorParcial))))
        retornoTiempo = New TimeSpan(retorno)
        Return retornoTiempo
    End Function

    ''' <summary>
    ''' Calculamos y actualizamos el tiemp restante para terminar las tareas
    ''' </summary>
    Public Function TiempoRestanteParaAcabarToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoRestanteParaAcabarToString
        Dim retorno As String
        Dim auxTiempoRestante As TimeSpan
        auxTiempoRestante = Me.TiempoRestanteParaAcabarToTimeSpan
        retorno = String.Format("{0,-18}: {1}", "Tiempo restante  ", Me.FormatoTiempo(auxTiempoRestante))
        Return retorno
    End Function

    ''' <summary>
    ''' Calculamos y actualizamos el tiempo estimado para terminar estas tareas
    ''' </summary>
    Function TiempoEstimadoDuracionProcesoToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoEstimadoDuracionProcesoToTimeSpan
        If Me.objStopWatch Is Nothing Then StopWatchStart()
        Dim retorno As TimeSpan
        Dim segundosPorUnidad As Int64
        Dim milisegundosPorElEstimador As Int64
        'Guessing how long it will take to finish everything
        If Me.ValorParcial < 1 Then
            ' Uses the same per-unit estimate in ticks, with two differences: Convert.ToInt64
            ' rounds the Double quotient instead of flooring it, and the result is multiplied by
            ' the full total. For example, 5,000,000 × 100 = 500,000,000 ticks, which is 50 s.
            segundosPorUnidad = Convert.ToInt64(Me.objStopWatch.Elapsed.Ticks)
        Else
            segundosPorUnidad = Convert.ToInt64(Me.objStopWatch.Elapsed.Ticks / Me.ValorParcial)
        End If
        milisegundosPorElEstimador = segundosPorUnidad * Me.Valor100Por100
        retorno = New TimeSpan(milisegundosPorElEstimador)
        Return retorno
    End Function

    ''' <summary>
    ''' Calculamos y actualizamos el tiempo estimado para terminar estas tareas
    ''' </summary>
    Function TiempoEstimadoDuracionProcesoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoEstimadoDuracionProcesoToString
        Dim retorno As String
        Dim auxTiempoEstimadoTotal As TimeSpan
        auxTiempoEstimadoTotal = Me.TiempoEstimadoDuracionProcesoToTimeSpan
        'Retornamos el texto
        retorno = String.Format("{0,-18}: {1}", "Duración estimada", Me.FormatoTiempo(auxTiempoEstimadoTotal))
        Return retorno
    End Function

    ''' <summary>
    ''' Picks one coarse phrase by the largest non-zero unit: days with hours, then hours, then
    ''' minutes, then seconds. Because only whole hours are checked, 1 h 40 min gives the one-hour
    ''' phrase, while 3 min 20 s gives "Quedan alrededor de  3 Minutos (20 segundos)".
    ''' </summary>
    Private Function FormatoTiempo(ByVal paramElapsedTime As TimeSpan) As String
        Dim retorno As String
        If paramElapsedTime.Days > 0 Then
            retorno = String.Format("Quedan aproximadamente unos {0,2:#0} días y {1,2:#0} Horas", paramElapsedTime.Days, paramElapsedTime.Hours)
        Else
            If paramElapsedTime.Hours > 0 Then
                If paramElapsedTime.Hours < 2 Then
                    retorno = "Queda aproximadamente una hora"
                Else
                    retorno = String.Format("Quedan aproximadamente unas {0,2:#0} Horas", paramElapsedTime.Hours)
                End If
            Else
                ' Above five minutes a spinner character is appended. auxContadorMinutos advances
                ' on each call through 1, 2, 3, 4, 0, so repeated calls cycle the bracketed
                ' character and this method changes instance state.
                If paramElapsedTime.Minutes > 5 Then
                    Me.auxContadorMinutos += 1
                    If Me.auxContadorMinutos >= 5 Then
                        Me.auxContadorMinutos = 0
                    End If
                    retorno = String.Format("Quedan alrededor de {0,2:#0} Minutos - [{1}]", paramElapsedTime.Minutes, Me.auxMatrizChar(Me.auxContadorMinutos))
                Else
                    If paramElapsedTime.Minutes > 0 Then
                        If paramElapsedTime.Minutes = 1 Then
                            retorno = String.Format("Queda alrededor de {0,2:#0} Minuto  ({1,2:#0} segundos)", paramElapsedTime.Minutes, paramElapsedTime.Seconds)
                        Else
                            retorno = String.Format("Quedan alrededor de {0,2:#0} Minutos ({1,2:#0} segundos)", paramElapsedTime.Minutes, paramElapsedTime.Seconds)
                        End If
                    Else
                        If paramElapsedTime.Seconds > 10 Then
                            retorno = String.Format("Quedan menos de {0,2:#0} segundos", paramElapsedTime.Seconds)
                        Else
                            ' Under eleven seconds it shows hundredths, obtained by integer
                            ' division of the milliseconds: 7 s 345 ms gives " 7.34 segundos".
                            retorno = String.Format("{0,2:#0}.{1:00} segundos", paramElapsedTime.Seconds, paramElapsedTime.Milliseconds \ 10)
                        End If
                    End If
                End If
            End If
        End If
        Return retorno
    End Function
    Private auxContadorMinutos As Integer
    Private ReadOnly auxMatrizChar As Char() = {"+"c, "─"c, "\"c, "|"c, "/"c, "+"c}
#End Region 'Other functions

#Region "Util"

    ''' <summary>
    ''' Dejar el valor del objeto a cero
    ''' </summary>
    Public Sub Reset()
        ' Leaves partial 0, total 100 and an empty identifier, which is exactly the state IsEmpty
        ' tests for. The stopwatch is not touched.
        Me.ValorParcial = 0
        Me.Valor100Por100 = 100
        Me._identificacionObjetoLanzador = String.Empty
    End Sub
    ''' <summary>
    ''' Crear un objeto vacio.
    ''' </summary>
    Public Overloads Shared Function Empty() As PorcentajeRealizado2021
        ' Delegates to CreateNew, so the result has total 0, partial 0 and identifier
        ' "PorcentajeRealizado".
        Return PorcentajeRealizado2021.CreateNew()
    End Function
    ''' <summary>
    ''' Nos indica si el objeto esta vacio, en este caso que todos los valores estan a cero
    ''' </summary>
    Public Function IsEmpty() As Boolean
        If Me.ValorParcial = 0 AndAlso
           Me.Valor100Por100 = 100 AndAlso
           Me._identificacionObjetoLanzador = String.Empty Then Return True
        Return False
    End Function
    Friend Function ToInforme() As String
        Using _sw As New StringWriter(CultureInfo.CurrentCulture)
            _sw.WriteLine("------------------------------------")
            _sw.WriteLine("Clase [{0}]", System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
            _sw.WriteLine("Datos de esta clase")
            _sw.WriteLine("----")
            _sw.WriteLine(" - {0,-25}: [{1}]", " - ValorParcial ".PadRight(25, "."c), Me.ValorParcial)
            _sw.WriteLine(" - {0,-25}: [{1}]", " - Valor100Por100 ".PadRight(25, "."c), Me.Valor100Por100)
            ' A Nothing, empty or whitespace identifier is shown as "Valor NULL".
            If String.IsNullOrWhiteSpace(Me._identificacionObjetoLanzador) Then
                _sw.WriteLine("- -{0,-25}: [{1}]", " - Identificador ".PadRight(25, "."c), "Valor NULL")
            Else
                _sw.WriteLine("- -{0,-25}: [{1}]", " - Identificador ".PadRight(25, "."c), Me.Identificador)
            End If
            _sw.WriteLine("----")
            _sw.WriteLine("/Eof  Clase [{0}]", System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
            _sw.Flush()
            Return _sw.ToString()
        End Using
    End Function
#End Region 'Util.

#Region "IDisposable Support"
    Public ReadOnly Property IsDisposed As Boolean 'No IDisposable
        Get
            Return Me._disposedValue
        End Get
    End Property
    Private _disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Runs only once: the flag is set before cleanup, so a second call returns immediately.
        If Me._disposedValue Then Exit Sub
        Me._disposedValue = True
        ' The stopwatch is stopped and dropped only on an explicit Dispose. The values are cleared
        ' in both cases, after which the percentage reads 0 and Identificador returns Nothing.
        If paramQuienMeLLama Then
            'Clases a disposed
            If Me.objStopWatch IsNot Nothing Then
                Me.objStopWatch.Stop()
                Me.objStopWatch = Nothing
            End If
        End If
        Me._identificacionObjetoLanzador = Nothing
        Me._valor100Por100 = 0
        Me._valorParcialNumero = 0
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
