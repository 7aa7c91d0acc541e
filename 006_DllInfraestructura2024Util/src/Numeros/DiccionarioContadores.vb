Imports System.Collections.Concurrent

Namespace Numeros
    ''' <summary>
    ''' This class is a thread-safe store of named Integer counters. The fixed totals and event
    ''' types share one dictionary with custom counters, so a custom key equal to one of their names
    ''' reads and updates that same counter.
    ''' </summary>
    Public Class DiccionarioContadores
        Implements IDiccionarioContadores, System.ICloneable, System.IDisposable

#Region "Cte Para las Claves de nombre de Contaodr del Dicionario"

        ''' <summary>
        ''' These strings are dictionary keys and also the labels printed by ToInforme. Renaming one
        ''' changes both the report and which custom keys collide with it.
        ''' </summary>
        Private Const CONTADOR_TOTAL_EVENTTYPE_NONE As String = "SinCalificar"

        Private Const CONTADOR_TOTAL_EVENTTYPE_ERROR As String = "Error"
        Private Const CONTADOR_TOTAL_EVENTTYPE_WARNING As String = "Warning"

        Private Const CONTADOR_TOTAL_EVENTTYPE_INFORMATION As String = "Information"
        Private Const CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT As String = "SuccessAudit"
        Private Const CONTADOR_TOTAL_EVENTTYPE_FAILUTE_AUDIT As String = "FailureAudit"
#End Region
        ''' <summary>
        ''' This field is Nothing only after Dispose. Clear and Dispose both check for that case.
        ''' </summary>
        Private CampoConcurrentDictionary As ConcurrentDictionary(Of String, Integer)

        ''' <summary>
        ''' These names are exposed through the interface so that callers can pass them to GetValor
        ''' or SumarUno.
        ''' </summary>
        Public ReadOnly Property CONTADOR_TOTAL_TRATADOS As String = "Total tratados" Implements IDiccionarioContadores.CONTADOR_TOTAL_TRATADOS

        Public ReadOnly Property CONTADOR_TOTAL_ACEPTADOS As String = "Total aceptados" Implements IDiccionarioContadores.CONTADOR_TOTAL_ACEPTADOS

        Public ReadOnly Property CONTADOR_TOTAL_RECHAZADOS As String = "Total rechazados" Implements IDiccionarioContadores.CONTADOR_TOTAL_RECHAZADOS

        Public Property ValorEntradaNombreDeEsteContador As String Implements IDiccionarioContadores.ValorEntradaNombreDeEsteContador


        ''' <summary>
        ''' Constructor protegido para evitar su llamada. Hay que usar la              <see cref="CreateNew" />
        ''' </summary>
        Protected Sub New()
            Me.ValorEntradaNombreDeEsteContador = String.Empty
            Me.CampoConcurrentDictionary = New ConcurrentDictionary(Of String, Integer)
        End Sub

        ''' <summary>
        ''' Crea una nueva instancia. Hay que usar esta en lugar del constructor.
        ''' </summary>
        Public Shared Function CreateNew() As DiccionarioContadores
            ' This is the only public way to get an empty instance, because the parameterless
            ' constructor is Protected.
            Return New DiccionarioContadores()
        End Function

        ''' <summary>
        ''' Constructor con objeto hidratado para clonarse a si mismo.
        '''  </summary>
        ''' <param name="paramObjetoDiccionarioContadores">Objeto hidratado que SI EXISTE, que se quiere clonar.</param>
        Public Sub New(ByVal paramObjetoDiccionarioContadores As DiccionarioContadores)
            ' Me.New() has to run first so the dictionary exists before FromClone clears and fills
            ' it. A Nothing argument throws ArgumentNullException.
            Me.New()
            Me.FromClone(paramObjetoDiccionarioContadores)
        End Sub

        ''' <summary>
        ''' Constructor que permite saber el nombre principal del conmtador.
        '''  </summary>
        ''' <param name="paramNombreDeEsteContador">Nombre general para informar luego el contador</param>
        Public Sub New(ByVal paramNombreDeEsteContador As String)
            Me.New()
            ' A whitespace-only name is stored as empty, so that ToInforme prints its generic
            ' heading instead of an empty one.
            If (String.IsNullOrWhiteSpace(paramNombreDeEsteContador)) Then
                Me.ValorEntradaNombreDeEsteContador = String.Empty
            Else
                Me.ValorEntradaNombreDeEsteContador = paramNombreDeEsteContador
            End If
        End Sub

        ''' <summary>
        ''' Recupera el contendio desde un objeto igual hidrata.
        '''  </summary>
        ''' <param name="paramObjetoDiccionarioContadores">Objeto hidratado que SI EXISTE, que se quiere clonar.</param>
        Public Sub FromClone(ByVal paramObjetoDiccionarioContadores As DiccionarioContadores) Implements IDiccionarioContadores.FromClone
            System.ArgumentNullException.ThrowIfNull(paramObjetoDiccionarioContadores, "paramObjetoDiccionarioContadores")
            ' Clearing first drops keys that exist here but not in the source, so afterwards this
            ' object holds exactly the source's counters and name.
            Me.CampoConcurrentDictionary.Clear()
            Me.ValorEntradaNombreDeEsteContador = paramObjetoDiccionarioContadores.ValorEntradaNombreDeEsteContador
            If (paramObjetoDiccionarioContadores.CampoConcurrentDictionary.IsEmpty) Then
                Return
            Else
                For Each kalpair As KeyValuePair(Of String, Integer) In paramObjetoDiccionarioContadores.CampoConcurrentDictionary
                    Me.AddOrUpdate(kalpair.Key, kalpair.Value)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Clona el contenido de este objeto y devuelve su clon.
        '''  </summary>
        ''' <returns>Devuelve el CLON de este objeto. El la pasamos el estado actual de este objeto.</returns>
        Public Function ToClone() As DiccionarioContadores Implements IDiccionarioContadores.ToClone
            ' Counter values are Integers, so the copy is independent, and later increments on
            ' either object do not affect the other.
            Dim interno As New DiccionarioContadores()
            interno.ValorEntradaNombreDeEsteContador = Me.ValorEntradaNombreDeEsteContador
            For Each kalpair As KeyValuePair(Of String, Integer) In Me.CampoConcurrentDictionary
                interno.AddOrUpdate(kalpair.Key, kalpair.Value)
            Next
            Return interno
        End Function

        ''' <summary>
        ''' Hace el CLON de SI MISMO.
        '''  </summary>
        ''' <returns>Devuelve el CLON de este objeto. El la pasamos el estado actual de este objeto.</returns>
        Protected Function ClonaMe() As Object
            Return Me.ToClone()
        End Function

        ''' <summary>
        ''' Hace el CLON de SI MISMO
        '''  </summary>
        ''' <returns>Devuelve el CLON de este objeto. El la pasamos el estado actual de este objeto</returns>
        Private Function Clone1() As Object Implements System.ICloneable.Clone
            Return Me.ClonaMe
        End Function

        ''' <summary>
        ''' Suma UNO al conatdor poe la clave indicada.
        ''' Lo dejamos publico para que cualquier aplicacion lo pueda invocar.
        ''' </summary>
        ''' <param name="paramClave"></param>
        ''' <returns></returns>
        Public Function SumarUno(ByVal paramClave As String) As Integer Implements IDiccionarioContadores.SumarUno
            ' The key starts at 1 when absent, and the value returned is the count after this
            ' increment. With VB's default overflow checking, incrementing a counter at
            ' Integer.MaxValue throws OverflowException. A Nothing key throws
            ' ArgumentNullException.
            Return Me.CampoConcurrentDictionary.AddOrUpdate(paramClave, 1, Function(key, oldValue) oldValue + 1)
        End Function

        ''' <summary>
        ''' Suma +1 cada vez que se "trata" un dato de entrada.
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalTratados() As Integer Implements IDiccionarioContadores.SumarUnoTotalTratados
            Return Me.SumarUno(Me.CONTADOR_TOTAL_TRATADOS)
        End Function

        ''' <summary>
        ''' Suma +1 cada vez que se cuenta que un datos es "aceptado"
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalAceptados() As Integer Implements IDiccionarioContadores.SumarUnoTotalAceptados
            Return Me.SumarUno(Me.CONTADOR_TOTAL_ACEPTADOS)
        End Function

        ''' <summary>
        ''' Suma +1 cada vez que se cuenta que un datos es "rechazado"
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalRechazados() As Integer Implements IDiccionarioContadores.SumarUnoTotalRechazados
            Return Me.SumarUno(Me.CONTADOR_TOTAL_RECHAZADOS)
        End Function

#Region "Sumador para tipos de Eventos de Log"
        ''' <summary>
        ''' Suma +1 cada vez que se "trata" un tipo de evento
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalEventoNone() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoNone
            ' Every event method updates three separate counters: accepted or rejected, then
            ' processed, then the event type. Each update is atomic on its own, but the three
            ' together are not, so a concurrent reader can see the totals already raised before
            ' the type counter.
            Me.SumarUnoTotalAceptados()
            Me.SumarUnoTotalTratados()
            Return Me.SumarUno(CONTADOR_TOTAL_EVENTTYPE_NONE)
        End Function
        ''' <summary>
        ''' Suma +1 cada vez que se "trata" un tipo de evento
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalEventoInformation() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoInformation
            Me.SumarUnoTotalAceptados()
            Me.SumarUnoTotalTratados()
            Return Me.SumarUno(CONTADOR_TOTAL_EVENTTYPE_INFORMATION)
        End Function
        ''' <summary>
        ''' Suma +1 cada vez que se "trata" un tipo de evento
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalEventoSuccessAudit() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoSuccessAudit
            Me.SumarUnoTotalAceptados()
            Me.SumarUnoTotalTratados()
            Return Me.SumarUno(CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT)
        End Function

        ''' <summary>
        ''' Suma +1 cada vez que se "trata" un tipo de evento
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalEventoError() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoError
            ' Error, Warning and FailureAudit count as rejected, while None, Information and
            ' SuccessAudit count as accepted. Changing this split changes the accepted and
            ' rejected totals in the report.
            Me.SumarUnoTotalRechazados()
            Me.SumarUnoTotalTratados()
            Return Me.SumarUno(CONTADOR_TOTAL_EVENTTYPE_ERROR)
        End Function
        ''' <summary>
        ''' Suma +1 cada vez que se "trata" un tipo de evento
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalEventoWarning() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoWarning
            Me.SumarUnoTotalRechazados()
            Me.SumarUnoTotalTratados()
            Return Me.SumarUno(CONTADOR_TOTAL_EVENTTYPE_WARNING)
        End Function
        ''' <summary>
        ''' Suma +1 cada vez que se "trata" un tipo de evento
        ''' </summary>
        ''' <returns>Devuelve el Valor actualizado.</returns>
        Public Function SumarUnoTotalEventoFailureAudit() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoFailureAudit
            Me.SumarUnoTotalRechazados()
            Me.SumarUnoTotalTratados()
            Return Me.SumarUno(CONTADOR_TOTAL_EVENTTYPE_FAILUTE_AUDIT)
        End Function
#End Region

        ''' <summary>
        ''' Asigna un valor a un contador con varios proposito
        ''' </summary>
        ''' <param name="paramClave">Clave para caturar en el diccionario</param>
        ''' <param name="paramNuevoValor">Valor a almacenar</param>
        ''' <returns>Retorna el valor del contador en el diccionario</returns>
        Public Function AddOrUpdate(ByVal paramClave As String, ByVal paramNuevoValor As Integer) As Integer Implements IDiccionarioContadores.AddOrUpdate
            ' This replaces the stored value instead of adding to it. For example, a key at 5
            ' followed by AddOrUpdate(key, 2) holds 2, not 7.
            Return Me.CampoConcurrentDictionary.AddOrUpdate(paramClave, paramNuevoValor, Function(key, oldValue) paramNuevoValor)
        End Function

        ''' <summary>
        ''' Asigna un valor a un contador con varios proposito
        ''' </summary>
        ''' <param name="paramClave">Clave para caturar en el diccionario</param>
        ''' <param name="paramNuevoValor">Valor a almacenar</param>
        ''' <returns>Retorna el valor del contador en el diccionario</returns>
        <Obsolete("Usar en su lugar [AddOrUpdate]")>
        Public Function SetValor(ByVal paramClave As String, ByVal paramNuevoValor As Integer) As Integer Implements IDiccionarioContadores.SetValor
            Return Me.CampoConcurrentDictionary.AddOrUpdate(paramClave, paramNuevoValor, Function(key, oldValue) paramNuevoValor)
        End Function

        ''' <summary>
        ''' Devuelve el valor de un contador de acurdo a su nombre de lacve corresepondeinte
        ''' </summary>
        ''' <param name="paramClave">Identificador de lcave para buscar el valor dentro del diccionario</param>
        ''' <returns>Valor numerico almacenado. Cero (0) si no esta datos.</returns>
        Public Function GetValor(ByVal paramClave As String) As Integer Implements IDiccionarioContadores.GetValor
            Dim interno As Integer = 0
            Dim temporal As Integer
            ' An absent key and a key stored as zero both return 0, so callers cannot tell them
            ' apart.
            Dim tienecalve As Boolean = Me.CampoConcurrentDictionary.TryGetValue(paramClave, temporal)
            If tienecalve Then
                interno = temporal
            End If
            Return interno
        End Function

        Public Function GetValorTotalTratados() As Integer Implements IDiccionarioContadores.GetValorTotalTratados
            Return Me.GetValor(Me.CONTADOR_TOTAL_TRATADOS)
        End Function

        Public Function GetValorTotalAceptados() As Integer Implements IDiccionarioContadores.GetValorTotalAceptados
            Return Me.GetValor(Me.CONTADOR_TOTAL_ACEPTADOS)
        End Function
        Public Function GetValorTotalRechazados() As Integer Implements IDiccionarioContadores.GetValorTotalRechazados
            Return Me.GetValor(Me.CONTADOR_TOTAL_RECHAZADOS)
        End Function

        Public Sub Clear() Implements IDiccionarioContadores.Clear
            ' After Dispose the field is Nothing, and this branch recreates it. Counting then
            ' works again, but IsDisposed stays True.
            If (Me.CampoConcurrentDictionary Is Nothing) Then
                Me.CampoConcurrentDictionary = New ConcurrentDictionary(Of String, Integer)
            Else
                Me.CampoConcurrentDictionary.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Crea un informe textual inteligente con todos los valores.
        ''' </summary>
        ''' <returns>Cdena con informe o vacio si no ha pasado nada.</returns>
        Public Function ToInforme() As String Implements IDiccionarioContadores.ToInforme

            ' The name is left-aligned in 32 columns and the value right-aligned in 5 with the
            ' current culture's group separator, so 1234 prints as "[1,234]" under en-US. Wider
            ' values widen the brackets rather than being cut.
            Dim fmt2 As String = "{0,-32}: [{1,5:N0}]"
            Dim sep As String = "------------------------------------"

            Dim salida As String = Nothing
            Dim laVariableCakculo As System.Nullable(Of Integer)
            Dim pintocabeceraDeRango As Boolean
            Try
                Using StringWriter As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    StringWriter.WriteLine(sep)
                    ' The property is public and settable, so it is tested again here instead of
                    ' relying on the constructor's check.
                    If (String.IsNullOrWhiteSpace(Me.ValorEntradaNombreDeEsteContador)) Then
                        StringWriter.WriteLine(" A modo de resumen     ")
                    Else
                        StringWriter.WriteLine(" Valores de {0} ", Me.ValorEntradaNombreDeEsteContador)
                    End If
                    StringWriter.WriteLine(sep)
                    ' Leo DIRECTAMENTE el diccionario
                    laVariableCakculo = Me.GetValor(Me.CONTADOR_TOTAL_TRATADOS)
                    ' GetValor returns a plain Integer, so HasValue is always True here and the
                    ' three totals are always printed, even when they are zero.
                    If laVariableCakculo.HasValue Then
                        StringWriter.WriteLine(fmt2, Me.CONTADOR_TOTAL_TRATADOS, laVariableCakculo)
                    End If
                    laVariableCakculo = Me.GetValor(Me.CONTADOR_TOTAL_ACEPTADOS)
                    If laVariableCakculo.HasValue Then
                        StringWriter.WriteLine(fmt2, Me.CONTADOR_TOTAL_ACEPTADOS, laVariableCakculo)
                    End If
                    laVariableCakculo = Me.GetValor(Me.CONTADOR_TOTAL_RECHAZADOS)
                    If laVariableCakculo.HasValue Then
                        StringWriter.WriteLine(fmt2, Me.CONTADOR_TOTAL_RECHAZADOS, laVariableCakculo)
                    End If
                    pintocabeceraDeRango = False
                    laVariableCakculo = Me.GetValor(CONTADOR_TOTAL_EVENTTYPE_NONE)
                    ' Event-type lines, unlike the totals, appear only when their count is above
                    ' zero.
                    If laVariableCakculo.HasValue AndAlso laVariableCakculo > 0 Then
                        If (Not pintocabeceraDeRango) Then
                            StringWriter.WriteLine(sep)
                            pintocabeceraDeRango = True
                        End If
                        StringWriter.WriteLine(fmt2, CONTADOR_TOTAL_EVENTTYPE_NONE, laVariableCakculo)
                    End If
                    laVariableCakculo = Me.GetValor(CONTADOR_TOTAL_EVENTTYPE_INFORMATION)
                    If laVariableCakculo.HasValue AndAlso laVariableCakculo > 0 Then
                        If (Not pintocabeceraDeRango) Then
                            StringWriter.WriteLine(sep)
                            pintocabeceraDeRango = True
                        End If
                        StringWriter.WriteLine(fmt2, CONTADOR_TOTAL_EVENTTYPE_INFORMATION, laVariableCakculo)
                    End If
                    laVariableCakculo = Me.GetValor(CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT)
                    If laVariableCakculo.HasValue AndAlso laVariableCakculo > 0 Then
                        If (Not pintocabeceraDeRango) Then
                            StringWriter.WriteLine(sep)
                            pintocabeceraDeRango = True
                        End If
                        StringWriter.WriteLine(fmt2, CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT, laVariableCakculo)
                    End If
                    ' Resetting the flag gives the rejected-type group its own separator line,
                    ' apart from the accepted-type group above it.
                    pintocabeceraDeRango = False
                    laVariableCakculo = Me.GetValor(CONTADOR_TOTAL_EVENTTYPE_ERROR)
                    If laVariableCakculo.HasValue AndAlso laVariableCakculo > 0 Then
                        If (Not pintocabeceraDeRango) Then
                            StringWriter.WriteLine(sep)
                            pintocabeceraDeRango = True
                        End If
                        StringWriter.WriteLine(fmt2, CONTADOR_TOTAL_EVENTTYPE_ERROR, laVariableCakculo)
                    End If
                    laVariableCakculo = Me.GetValor(CONTADOR_TOTAL_EVENTTYPE_WARNING)
                    If laVariableCakculo.HasValue AndAlso laVariableCakculo > 0 Then
                        If (Not pintocabeceraDeRango) Then
                            StringWriter.WriteLine(sep)
                            pintocabeceraDeRango = True
                        End If
                        StringWriter.WriteLine(fmt2, CONTADOR_TOTAL_EVENTTYPE_WARNING, laVariableCakculo)
                    End If
                    laVariableCakculo = Me.GetValor(CONTADOR_TOTAL_EVENTTYPE_FAILUTE_AUDIT)
                    If laVariableCakculo.HasValue AndAlso laVariableCakculo > 0 Then
                        If (Not pintocabeceraDeRango) Then
                            StringWriter.WriteLine(sep)
                            pintocabeceraDeRango = True
                        End If
                        StringWriter.WriteLine(fmt2, CONTADOR_TOTAL_EVENTTYPE_FAILUTE_AUDIT, laVariableCakculo)
                    End If
                    pintocabeceraDeRango = False
                    For Each kalpair As KeyValuePair(Of String, Integer) In Me.CampoConcurrentDictionary
                        ' The condition is true for the nine known keys, which were already
                        ' written above, so only custom counters reach the Else branch. Custom
                        ' counters are printed even when their value is zero, in the dictionary's
                        ' enumeration order.
                        If Not (kalpair.Key <> Me.CONTADOR_TOTAL_TRATADOS AndAlso
                            kalpair.Key <> Me.CONTADOR_TOTAL_ACEPTADOS AndAlso
                            kalpair.Key <> Me.CONTADOR_TOTAL_RECHAZADOS AndAlso
                            kalpair.Key <> CONTADOR_TOTAL_EVENTTYPE_NONE AndAlso
                            kalpair.Key <> CONTADOR_TOTAL_EVENTTYPE_INFORMATION AndAlso
                            kalpair.Key <> CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT AndAlso
                            kalpair.Key <> CONTADOR_TOTAL_EVENTTYPE_ERROR AndAlso
                            kalpair.Key <> CONTADOR_TOTAL_EVENTTYPE_WARNING AndAlso
                            kalpair.Key <> CONTADOR_TOTAL_EVENTTYPE_FAILUTE_AUDIT) Then
                            ' El orden no es necesario por que ya estan todos los QUE SABEMOS.
                        Else
                            If (Not pintocabeceraDeRango) Then
                                StringWriter.WriteLine(sep)
                                pintocabeceraDeRango = True
                            End If
                            StringWriter.WriteLine(fmt2, kalpair.Key, kalpair.Value)
                        End If
                    Next
                    If (Not pintocabeceraDeRango) Then
                        StringWriter.WriteLine(sep)
                        pintocabeceraDeRango = True
                    End If
                    StringWriter.Flush()
                    ' The Using block disposes the writer only after its text has been taken.
                    salida = StringWriter.ToString
                End Using
            Catch ex As Exception
                salida = String.Format(" [{0}] {1} ", ex.GetType.ToString, ex.Message)
            End Try
            Return salida
        End Function

#Region " IDisposable Support "
        Public ReadOnly Property IsDisposed As Boolean Implements IDiccionarioContadores.IsDisposed
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Para saber si este objeto ya ha sido dispuesto. "Dispose early and often".
        ''' </summary>
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If (paramQuienMeLLama) Then
                    ' The flag is set before cleanup, so a second Dispose does nothing. Once the
                    ' dictionary is Nothing, every member that reads it except Clear throws
                    ' NullReferenceException, and ToInforme returns the exception text.
                    Me.campoDisposedValue = True
                    If (Me.CampoConcurrentDictionary Is Nothing) Then
                    Else
                        Me.CampoConcurrentDictionary.Clear() 'Vaciamos el Diccionario
                        Me.CampoConcurrentDictionary = Nothing
                    End If
                    Me.ValorEntradaNombreDeEsteContador = Nothing
                End If
            End If
        End Sub


        ''' <summary>
        ''' No cambie este código. Coloque el código de limpieza en Dispose(ByVal disposing As Boolean).
        ''' </summary>
        Public Sub Dispose() Implements IDiccionarioContadores.Dispose, IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(ByVal disposing As Boolean).
            Me.Dispose(True)
            ' No finalizer is declared here, so this call only matters for subclasses that add
            ' one.
            GC.SuppressFinalize(Me)
        End Sub
#End Region



    End Class

End Namespace
