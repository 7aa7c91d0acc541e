Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows.Controls

Imports Dll_Infraestructura2024.Util.Numeros

Namespace LayerAccesoDatos
    ''' <summary>
    ''' A validation rule for a batch of folder renames. It checks each entry, then that no old
    ''' folder repeats, no new folder repeats and no new folder equals an old one. Entries caught by
    ''' the pairwise checks get SemaforoPuedoCambiarElNombre set to False, and every problem is
    ''' gathered into the text of ResultadoValidacion.
    ''' </summary>
    Public Class ColeccionObsevableDirectoriosParaCambioDeNombreValidationRule
        Inherits ValidationRule
        Implements IDisposable

#Region "Contructores y destruictores"

        ''' <summary>
        ''' <para>Declaramos como [PROTECTED]</para>
        ''' <para>El constructos para evitar que se puedan declarar objetos</para>
        ''' <para>usando el operador [NEW]</para>
        ''' <para>obligando al uso de forma "fluida" del inicialiador [CreateNew()]</para>
        ''' <example>
        ''' <para>Ejemplos de Uso:</para>
        ''' <para>1º Opcion --&gt; Dim MiInstancia as new ClaseXX &lt;====</para>
        ''' <para>2 Opcion --&gt; Dim MiInstancia as ClaseXX.CreateNew &lt;====</para>
        ''' </example>
        ''' </summary>
        Protected Sub New()

        End Sub

        ''' <summary>
        ''' <para>Función para crear objetos de forma "fluida"</para>
        ''' <example>Ejemplo de uso:
        ''' <para> Dim UnObjeto = ClaseXX.CreateNew() </para>
        ''' </example>
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As ColeccionObsevableDirectoriosParaCambioDeNombreValidationRule

            ' The constructor is Protected, so code outside this class and its subclasses can
            ' create instances only through this function.
            Return New ColeccionObsevableDirectoriosParaCambioDeNombreValidationRule()

        End Function

#End Region


#Region "Campos Privados de la clase"

        ''' <summary>
        ''' Crear algunos contadores....
        ''' </summary>
        Private Property Contadores As DiccionarioContadores = DiccionarioContadores.CreateNew()

#End Region

#Region "Propiedades Autoimplementadas (incluye el campo de valor)"

        ''' <summary>
        ''' <para>La clase que nos envia una notificación de progreso</para>
        ''' <code>
        '''</code>
        ''' </summary>
        ''' <returns></returns>
        Public Property Progress As IProgress(Of PorcentajeRealizadoEventArgs)

        ''' <summary>
        ''' Token que cancela el proceso en cualquier momentno
        ''' </summary>
        ''' <returns></returns>
        Public Property TokenCancelacion As Threading.CancellationToken
            Get
                ' Unless a caller sets this, it returns the token of the private
                ' sourceCancellationToken, which this class disposes but never cancels.
                Return _TokenCancelacion
            End Get
            Set(value As Threading.CancellationToken)
                _TokenCancelacion = value
            End Set
        End Property

#End Region

#Region "Propiedades Implementadas (no incluyen el campo de valor)"

        ''' <summary>
        ''' <para>El origen del token de cancelación</para>
        ''' <code>
        '''</code>
        ''' </summary>
        ''' <returns></returns>
        Private sourceCancellationToken As CancellationTokenSource = New CancellationTokenSource()

        ''' <summary>
        ''' Un valor que puede « Desencadenar » el token de cancelación
        ''' </summary>
        ''' <returns></returns>
        Private _TokenCancelacion As CancellationToken = sourceCancellationToken.Token

        ''' <summary>
        ''' Valor que representa el 100% del trabajo a realizar
        ''' <para>No puede ser un valor 0. Este dato es necesario</para>
        ''' para calcular los porcentajes de procesos
        ''' </summary>
        Protected campoPorcentajeValor100x100Trabajo As Long = 100

        ''' <summary>
        ''' Valor actual del trabajo realizado
        ''' </summary>
        Protected campoPorcentajeTareaRealizada As Long = 0

        ''' <summary>
        ''' Identificador o comentario que queremos aportar a la barra de Progreso
        ''' </summary>
        Protected campoPorcentajeTextoInformacion As String = MethodBase.GetCurrentMethod.Name

        ''' <summary>
        ''' Evento argument (Un objeto que implementa datos interesantes ue se pueden utilizar en la clase amfitriona
        ''' </summary>
        Protected Friend ProcentajeEvent As PorcentajeRealizadoEventArgs = New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada, campoPorcentajeValor100x100Trabajo, campoPorcentajeTextoInformacion)

        ''' <summary>
        ''' Until a Validate call finishes, the result is invalid, so IsValid is False on a new
        ''' instance.
        ''' </summary>
        Private _ResultadoValidacion As ValidationResult = New ValidationResult(False, "Proceso [Validate] no ejecutado")

        ''' <summary>
        ''' Resultado de la validación (mediante función Validate
        ''' </summary>
        ''' <returns></returns>
        Public Property ResultadoValidacion As ValidationResult
            Get
                Return _ResultadoValidacion
            End Get
            Set(value As ValidationResult)
                _ResultadoValidacion = value
            End Set
        End Property

        ''' <summary>
        ''' This is also False when ResultadoValidacion is Nothing, which is the state after
        ''' Dispose.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                If ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return ResultadoValidacion.IsValid
                End If
            End Get

        End Property

#End Region

#Region "Metodos Privados"

        ''' <summary>
        ''' <para>Una rutina de validación (no ejecutar hasta que haya terminado la tarea asíncrona)</para>
        ''' </summary>
        ''' <param name="paramValue"></param>
        ''' <param name="paramCultureInfo"></param>
        ''' <returns></returns>
        Public Overrides Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult
            ' With no culture given, the messages are written with the current culture.
            If paramCultureInfo Is Nothing Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If

            ' Nothing gives an invalid result rather than an exception.
            If paramValue Is Nothing Then
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [ColeccionDirectoriosParaReemplazarNombreCO]")
                    sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    sw.Flush()
                    ResultadoValidacion = New ValidationResult(False, sw.ToString)
                    Return ResultadoValidacion
                End Using
            End If

            Dim UnaColeccion As ColeccionDirectoriosParaReemplazarNombreCO


            Try
                ' A value of another type ends here as an invalid result carrying the conversion
                ' message, instead of an exception reaching the caller.
                UnaColeccion = CType(paramValue, ColeccionDirectoriosParaReemplazarNombreCO)
            Catch ex As Exception
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine("Problemas de conversión")
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [ColeccionDirectoriosParaReemplazarNombreCO]")
                    sw.WriteLine("Problema: {0}", ex.Message)
                    sw.Flush()
                    ResultadoValidacion = New ValidationResult(False, sw.ToString)
                    Return ResultadoValidacion
                End Using

            End Try

            ' This passes no progress and the default token, so this path never reports progress
            ' and cannot be cancelled.
            ResultadoValidacion = DoProcessing(UnaColeccion, Nothing, Nothing)

            Return ResultadoValidacion

        End Function

        ''' <summary>
        ''' <para>Una Rutina de validación (Se puede llamar sin estar con una tarea asíncrona ejecutada)</para>
        ''' </summary>
        ''' <param name="paramValue"></param>
        Public Overloads Sub Validate(paramValue As ColeccionDirectoriosParaReemplazarNombreCO)

            ' Same checks as the override, but it takes the typed collection and returns nothing.
            ' Read the outcome from ResultadoValidacion or IsValid. No progress is reported and no
            ' cancellation applies.
            ResultadoValidacion = DoProcessing(paramValue, Nothing, Nothing)

        End Sub

        ''' <summary>
        ''' La rutina que efectua las validaciones pertinentes y notifica sus progresos
        ''' </summary>
        Private Function DoProcessing(paramValue As ColeccionDirectoriosParaReemplazarNombreCO,
                                  paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                                  paramTokenCancelacion As CancellationToken) As ValidationResult

            Dim MiColeccion As New ColeccionDirectoriosParaReemplazarNombreCO(paramValue)

            Dim laColeccionDeProblemas As New List(Of String)

            Dim bool_OK As Boolean = True

            ' Returning here also keeps the 100% value from being set to 0, which the percentage
            ' base must never be.
            If MiColeccion.Count = 0 Then
                bool_OK = False
                ResultadoValidacion = New ValidationResult(False, "[A0] PROBLEMA: La colección de objetos [ColeccionDirectoriosParaReemplazarNombreCO] que se cambiaran de nombre esta vacía. no hay ningún item")
                Return ResultadoValidacion

            End If

            ' The total is n for the per-item pass plus n·n for each of the three pairwise passes.
            ' For example, 10 entries give 10 + 300 = 310. With VB's default overflow checking, n
            ' + 3·n·n passes Integer.MaxValue from 26,755 entries and raises OverflowException
            ' here. That happens before the Try block, so the exception reaches the caller.
            Dim totalTareas As Integer = MiColeccion.Count

            totalTareas += MiColeccion.Count * MiColeccion.Count
            totalTareas += MiColeccion.Count * MiColeccion.Count
            totalTareas += MiColeccion.Count * MiColeccion.Count

            ' Each run counts from zero, so a later call on the same instance does not carry the
            ' rejections of an earlier one.
            Contadores.Clear()
            ' This stores the computed total in Contadores under this key, replacing any earlier
            ' value for the same key.
            Contadores.AddOrUpdate("Validaciones. Total Calculado", totalTareas)

            '' Asignar a nuestro objeto de estado el valor 100%
            '' Necesario para poder calcular los procentages progresivos
            campoPorcentajeTareaRealizada = 0
            ' The 100% base must hold the computed total before the first report, since
            ' percentages are taken against it.
            campoPorcentajeValor100x100Trabajo = totalTareas

            '' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
            If Not (paramProgress Is Nothing) Then
                ' One ProcentajeEvent instance is changed and reported every time, on every path
                ' and every thread, so receivers get the same object on each call.
                ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                ProcentajeEvent.Identificador = String.Empty
                paramProgress.Report(ProcentajeEvent)
            End If

            ' This blocks the calling thread for 25 ms on every run, including the synchronous
            ' Validate paths.
            Thread.Sleep(25)

            ' Comparing with Nothing means comparing with the default token, so callers that pass
            ' Nothing or CancellationToken.None skip this check. Cancellation is checked only
            ' here, once, before any pass. A request made later does not stop the passes.
            If paramTokenCancelacion <> Nothing Then
                'Esta es una comprobación de uso habitual.
                'Permite salir de la rutina si se ha solicitado la cancelación y, si es así, sale antes de
                ' que se produzca la siguiente llamada al método Report.
                If paramTokenCancelacion.IsCancellationRequested Then
                    ResultadoValidacion = New ValidationResult(False, "Proceso busqueda directorios repetidos cancelado por el usuario")
                    Return ResultadoValidacion
                End If
            End If

            '' Implementar el objeto que servirá de semaforo
            Dim semaforoEntrada As Object = New Object()

            Try

                ' bool_OK is still True here, because the only earlier False assignment returns.
                ' Each of the four passes runs only while no earlier pass found a problem. Each
                ' pass runs in sequence for up to 20 entries and with Parallel for more, using the
                ' same checks in both branches.
                If bool_OK = True Then
                    '   Se realiza una comprobación, a través de los datos de los componentes
                    '   si en el paso previo (Paso 1) los datos son los corrector, es decir
                    '   si podemos reemplazar los nombres que hay de forma segura. 
                    ' En el proceso de validación se tienen que evitar estas comparaciones
                    'INICIO ESTRUCTURADO - Paso 1

                    If MiColeccion.Count <= 20 Then
                        ''-----------------------------------
                        '' INICIO PROCESO EN SERIE
                        ''-----------------------------------
                        ' Procesarlos como secuencia
                        For Each itemUno In MiColeccion

                            'siguiente elemento analizado....
                            Contadores.SumarUnoTotalTratados()

                            If Not (paramProgress Is Nothing) Then
                                'Hay valores que compartir en el objeto de progreso???
                                campoPorcentajeTareaRealizada = Contadores.GetValorTotalTratados
                                ' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
                                ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                                paramProgress.Report(ProcentajeEvent)
                            End If

                            itemUno.Validate()
                            If itemUno.IsValid = False Then
                                ''  'Sacamos el primer error, y hasta que no arreglemos estamos
                                Contadores.SumarUnoTotalRechazados()
                                ' Each problem is tagged with the running rejected count, two
                                ' digits wide up to 99 and wider after that, for example [B03].
                                laColeccionDeProblemas.Add(String.Format("[B{0:00}] PROBLEMA - [{1}] ", Contadores.GetValorTotalRechazados, itemUno.ResultadoValidacion.ErrorContent.ToString))
                                bool_OK = False

                            Else
                                Contadores.SumarUnoTotalAceptados()
                            End If
                        Next
                        ''-----------------------------------
                        '' FIN PROCESO EN SERIE
                        ''-----------------------------------
                    Else

                        ''-----------------------------------
                        '' INICIO PROCESO EN PARALELLO
                        ''-----------------------------------
                        '' Procesarlos en paralello..Para mayor velocidad de proceso
                        Parallel.ForEach(Of UnItemColeccionDirectorios)(MiColeccion,
                    Sub(itemUno)

                        'siguiente elemento analizado....
                        Contadores.SumarUnoTotalTratados()

                        If Not (paramProgress Is Nothing) Then
                            'Hay valores que compartir en el objeto de progreso???
                            campoPorcentajeTareaRealizada = Contadores.GetValorTotalTratados
                            ' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
                            ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                            paramProgress.Report(ProcentajeEvent)
                        End If

                        ' Hacer un bloqueo para evitar que otro hilo actualice el resultado de forma simultánea
                        SyncLock semaforoEntrada
                            ' Item validations are serialized through semaforoEntrada, a lock
                            ' object created anew in each DoProcessing call, so within one call no
                            ' two items validate at the same time.
                            itemUno.Validate()
                        End SyncLock

                        If itemUno.IsValid = False Then
                            ''  'Sacamos el primer error, y hasta que no arreglemos estamos
                            Contadores.SumarUnoTotalRechazados()
                            ' The list is shared by the parallel iterations, so each add takes the lock.
                            SyncLock semaforoEntrada
                                laColeccionDeProblemas.Add(String.Format("[B{0:00}] PROBLEMA - [{1}] ", Contadores.GetValorTotalRechazados, itemUno.ResultadoValidacion.ErrorContent.ToString))
                            End SyncLock
                            bool_OK = False

                        Else
                            Contadores.SumarUnoTotalAceptados()
                        End If

                    End Sub)

                        ''-----------------------------------
                        '' FIN PROCESO EN PARALELLO
                        ''-----------------------------------

                    End If

                End If

                'FIN algorítmico - Paso 1
                ' Se podría en esta etapa, detectar que existen directorios con nombres iguales
                ' pero se puede obviar, que esta comprobación se realizará con toda seguridad 
                ' posteriormente cuando se intente cambiar el Nombre.
                ' Informando el error (si lo hubiese). No obstante, si lo detectaremos en esta etapa
                ' si que informaremos al usuario mediante una "limpieza" del componente grafico
                'Paso 2
                'INICIO ESTRUCTURADO - Paso 2

                If bool_OK = True Then

                    ''-----------------------------------
                    '' INICIO PROCESO EN SERIE
                    ''-----------------------------------
                    If MiColeccion.Count <= 20 Then
                        ' Every ordered pair with different indices is compared, so one duplicated
                        ' pair is found twice, as (i, j) and as (j, i). Two entries sharing an old
                        ' folder therefore add two rejections and four report lines.
                        For indiceUno As Integer = 0 To MiColeccion.Count - 1
                            'siguiente elemento analizado....
                            Contadores.SumarUnoTotalTratados()

                            If Not (paramProgress Is Nothing) Then
                                'Hay valores que compartir en el objeto de progreso???
                                campoPorcentajeTareaRealizada = Contadores.GetValorTotalTratados
                                ' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
                                ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                                paramProgress.Report(ProcentajeEvent)
                            End If


                            For indiceDos As Integer = 0 To MiColeccion.Count - 1

                                'INICIO - Bloque Doble - PASO2
                                'PRUEBA PARA LA MISMA ENTRADA....NO SE HACE
                                If indiceUno <> indiceDos Then
                                    Dim itemUno As UnItemColeccionDirectorios = MiColeccion(indiceUno)
                                    Dim itemDos As UnItemColeccionDirectorios = MiColeccion(indiceDos)

                                    '' EN CASO que encontremos una incidencia, marcaremos ambos como que no se pueden tratar
                                    If Dll_Infraestructura2024.Util.Directorios.UtilDirectorios.Equals(itemUno.DirectorioViejoDI, itemDos.DirectorioViejoDI) Then
                                        Contadores.SumarUnoTotalRechazados()
                                        bool_OK = False
                                        itemUno.SemaforoPuedoCambiarElNombre = False
                                        itemDos.SemaforoPuedoCambiarElNombre = False
                                        laColeccionDeProblemas.Add(String.Format("[C{0:00}] PROBLEMA: En la lista de directorios (Viejos) hay nombres duplicados", Contadores.GetValorTotalRechazados))
                                        laColeccionDeProblemas.Add(String.Format("[C{0:00}] [{1}]  DUPLICADO  [{2}]", Contadores.GetValorTotalRechazados, itemUno.DirectorioNuevoDI.FullName, itemDos.DirectorioNuevoDI.FullName))
                                        itemUno.SemaforoPuedoCambiarElNombre = False
                                        itemDos.SemaforoPuedoCambiarElNombre = False
                                    Else
                                        ' This is counted per compared pair, so each pairwise pass
                                        ' adds up to n·(n−1) to the accepted total, not n.
                                        Contadores.SumarUnoTotalAceptados()

                                    End If

                                End If
                                'FIN - Bloque Doble - PASO2

                            Next


                        Next


                    Else
                        Parallel.For(0, MiColeccion.Count,
                    Sub(indiceUno)

                        'siguiente elemento analizado....
                        Contadores.SumarUnoTotalTratados()

                        If Not (paramProgress Is Nothing) Then
                            'Hay valores que compartir en el objeto de progreso???
                            campoPorcentajeTareaRealizada = Contadores.GetValorTotalTratados
                            ' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
                            ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                            paramProgress.Report(ProcentajeEvent)
                        End If


                        For indiceDos As Integer = 0 To MiColeccion.Count - 1

                            'INICIO - Bloque Doble - PASO2
                            'PRUEBA PARA LA MISMA ENTRADA....NO SE HACE
                            If indiceUno <> indiceDos Then
                                Dim itemUno As UnItemColeccionDirectorios = MiColeccion(indiceUno)
                                Dim itemDos As UnItemColeccionDirectorios = MiColeccion(indiceDos)

                                '' EN CASO que encontremos una incidencia, marcaremos ambos como que no se pueden tratar
                                If Dll_Infraestructura2024.Util.Directorios.UtilDirectorios.Equals(itemUno.DirectorioViejoDI, itemDos.DirectorioViejoDI) Then
                                    Contadores.SumarUnoTotalRechazados()
                                    bool_OK = False
                                    itemUno.SemaforoPuedoCambiarElNombre = False
                                    itemDos.SemaforoPuedoCambiarElNombre = False
                                    SyncLock semaforoEntrada
                                        laColeccionDeProblemas.Add(String.Format("[C{0:00}] PROBLEMA: En la lista de directorios (Viejos) hay nombres duplicados", Contadores.GetValorTotalRechazados))
                                        laColeccionDeProblemas.Add(String.Format("[C{0:00}] [{1}]  DUPLICADO  [{2}]", Contadores.GetValorTotalRechazados, itemUno.DirectorioNuevoDI.FullName, itemDos.DirectorioNuevoDI.FullName))
                                    End SyncLock
                                    itemUno.SemaforoPuedoCambiarElNombre = False
                                    itemDos.SemaforoPuedoCambiarElNombre = False
                                Else
                                    Contadores.SumarUnoTotalAceptados()

                                End If

                            End If
                            'FIN - Bloque Doble - PASO2

                        Next

                    End Sub)
                    End If

                    ''-----------------------------------
                    '' FIN PROCESO EN SERIE
                    ''-----------------------------------
                End If

                'FIN ESTRUCTURADO - Paso 2
                'PASO 3
                'INICIO ESTRUCTURADO - Paso 3

                If bool_OK = True Then

                    ''-----------------------------------
                    '' INICIO PROCESO EN SERIE
                    ''-----------------------------------
                    If MiColeccion.Count <= 20 Then
                        For indiceUno As Integer = 0 To MiColeccion.Count - 1


                            'siguiente elemento analizado....
                            Contadores.SumarUnoTotalTratados()

                            If Not (paramProgress Is Nothing) Then
                                'Hay valores que compartir en el objeto de progreso???
                                campoPorcentajeTareaRealizada = Contadores.GetValorTotalTratados
                                ' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
                                ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                                paramProgress.Report(ProcentajeEvent)
                            End If

                            Dim itemUno As UnItemColeccionDirectorios = MiColeccion(indiceUno)

                            For indiceDos As Integer = 0 To MiColeccion.Count - 1

                                'INICIO - Bloque Doble - PASO2
                                'PRUEBA PARA LA MISMA ENTRADA....NO SE HACE
                                If indiceUno <> indiceDos Then

                                    Dim itemDos As UnItemColeccionDirectorios = MiColeccion(indiceDos)

                                    '' EN CASO que encontremos una incidencia, marcaremos ambos como que no se pueden tratar
                                    If Dll_Infraestructura2024.Util.Directorios.UtilDirectorios.Equals(itemUno.DirectorioNuevoDI, itemDos.DirectorioNuevoDI) Then
                                        Contadores.SumarUnoTotalRechazados()
                                        laColeccionDeProblemas.Add(String.Format("[D{0:00}] PROBLEMA: En la lista de directorios (nuevos) hay nombres duplicados", Contadores.GetValorTotalRechazados))
                                        laColeccionDeProblemas.Add(String.Format("[D{0:00}] [{1}]  DUPLICADO  [{2}]", Contadores.GetValorTotalRechazados, itemUno.DirectorioNuevoDI.FullName, itemDos.DirectorioNuevoDI.FullName))
                                        bool_OK = False
                                        itemUno.SemaforoPuedoCambiarElNombre = False
                                        itemDos.SemaforoPuedoCambiarElNombre = False
                                    Else
                                        Contadores.SumarUnoTotalAceptados()

                                    End If

                                End If
                                'FIN - Bloque Doble - PASO2

                            Next


                        Next
                    Else

                        Parallel.For(0, MiColeccion.Count,
                         Sub(indiceUno)
                             'siguiente elemento analizado....
                             Contadores.SumarUnoTotalTratados()

                             If Not (paramProgress Is Nothing) Then
                                 'Hay valores que compartir en el objeto de progreso???
                                 campoPorcentajeTareaRealizada = Contadores.GetValorTotalTratados
                                 ' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
                                 ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                                 paramProgress.Report(ProcentajeEvent)
                             End If

                             Dim itemUno As UnItemColeccionDirectorios = MiColeccion(indiceUno)

                             For indiceDos As Integer = 0 To MiColeccion.Count - 1

                                 'INICIO - Bloque Doble - PASO2
                                 'PRUEBA PARA LA MISMA ENTRADA....NO SE HACE
                                 If indiceUno <> indiceDos Then

                                     Dim itemDos As UnItemColeccionDirectorios = MiColeccion(indiceDos)

                                     '' EN CASO que encontremos una incidencia, marcaremos ambos como que no se pueden tratar
                                     If Dll_Infraestructura2024.Util.Directorios.UtilDirectorios.Equals(itemUno.DirectorioNuevoDI, itemDos.DirectorioNuevoDI) Then
                                         Contadores.SumarUnoTotalRechazados()
                                         SyncLock semaforoEntrada
                                             laColeccionDeProblemas.Add(String.Format("[D{0:00}] PROBLEMA: En la lista de directorios (nuevos) hay nombres duplicados", Contadores.GetValorTotalRechazados))
                                             laColeccionDeProblemas.Add(String.Format("[D{0:00}] [{1}]  DUPLICADO  [{2}]", Contadores.GetValorTotalRechazados, itemUno.DirectorioNuevoDI.FullName, itemDos.DirectorioNuevoDI.FullName))
                                         End SyncLock
                                         bool_OK = False
                                         itemUno.SemaforoPuedoCambiarElNombre = False
                                         itemDos.SemaforoPuedoCambiarElNombre = False
                                     Else
                                         Contadores.SumarUnoTotalAceptados()

                                     End If

                                 End If
                                 'FIN - Bloque Doble - PASO2

                             Next
                         End Sub)

                    End If

                    ''-----------------------------------
                    '' FIN PROCESO EN SERIE
                    ''-----------------------------------


                End If

                'FIN ESTRUCTURADO - Paso 3
                'PASO 4
                'INICIO ESTRUCTURADO - Paso 4

                If bool_OK = True Then

                    ''-----------------------------------
                    '' INICIO PROCESO EN SERIE
                    ''-----------------------------------

                    If MiColeccion.Count <= 20 Then

                        ' Unlike passes 2 and 3, this pass does not skip indiceUno = indiceDos, so
                        ' an entry whose new folder equals its own old folder is rejected on its
                        ' own. The relation is one-directional, so each old/new match is counted
                        ' once per ordered pair, across n·n comparisons in all.
                        For indiceUno As Integer = 0 To MiColeccion.Count - 1


                            'siguiente elemento analizado....
                            Contadores.SumarUnoTotalTratados()

                            If Not (paramProgress Is Nothing) Then
                                'Hay valores que compartir en el objeto de progreso???
                                campoPorcentajeTareaRealizada = Contadores.GetValorTotalTratados
                                ' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
                                ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                                paramProgress.Report(ProcentajeEvent)
                            End If

                            Dim itemUno As UnItemColeccionDirectorios = MiColeccion(indiceUno)

                            For indiceDos As Integer = 0 To MiColeccion.Count - 1

                                Dim itemDos As UnItemColeccionDirectorios = MiColeccion(indiceDos)

                                '' EN CASO que encontremos una incidencia, marcaremos ambos como que no se pueden tratar
                                If Dll_Infraestructura2024.Util.Directorios.UtilDirectorios.Equals(itemUno.DirectorioViejoDI, itemDos.DirectorioNuevoDI) Then
                                    Contadores.SumarUnoTotalRechazados()
                                    bool_OK = False
                                    itemUno.SemaforoPuedoCambiarElNombre = False
                                    itemDos.SemaforoPuedoCambiarElNombre = False
                                    laColeccionDeProblemas.Add(String.Format("[E{0:00}] PROBLEMA: Hay directorios nuevos y viejos con el mismo nombre ", Contadores.GetValorTotalRechazados))
                                    laColeccionDeProblemas.Add(String.Format("[E{0:00}] [{1}]  DUPLICADO  [{2}]", Contadores.GetValorTotalRechazados, itemUno.DirectorioNuevoDI.FullName, itemDos.DirectorioNuevoDI.FullName))
                                Else
                                    Contadores.SumarUnoTotalAceptados()
                                End If

                                'FIN - Bloque Doble - PASO2

                            Next

                        Next

                    Else
                        Parallel.For(0, MiColeccion.Count,
                         Sub(indiceUno)


                             'Ya valido el elemento
                             'siguiente elemento analizado....
                             Contadores.SumarUnoTotalTratados()

                             If Not (paramProgress Is Nothing) Then
                                 'Hay valores que compartir en el objeto de progreso???
                                 campoPorcentajeTareaRealizada = Contadores.GetValorTotalTratados
                                 ' Notificar que nos encontramos aquí....Queremos que nos calculen el porcentaje de progreso
                                 ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                                 paramProgress.Report(ProcentajeEvent)
                             End If

                             Dim itemUno As UnItemColeccionDirectorios = MiColeccion(indiceUno)

                             For indiceDos As Integer = 0 To MiColeccion.Count - 1

                                 Dim itemDos As UnItemColeccionDirectorios = MiColeccion(indiceDos)

                                 '' EN CASO que encontremos una incidencia, marcaremos ambos como que no se pueden tratar
                                 If Dll_Infraestructura2024.Util.Directorios.UtilDirectorios.Equals(itemUno.DirectorioViejoDI, itemDos.DirectorioNuevoDI) Then
                                     Contadores.SumarUnoTotalRechazados()
                                     bool_OK = False
                                     itemUno.SemaforoPuedoCambiarElNombre = False
                                     itemDos.SemaforoPuedoCambiarElNombre = False
                                     SyncLock semaforoEntrada
                                         laColeccionDeProblemas.Add(String.Format("[E{0:00}] PROBLEMA: Hay directorios nuevos y viejos con el mismo nombre ", Contadores.GetValorTotalRechazados))
                                         laColeccionDeProblemas.Add(String.Format("[E{0:00}] [{1}]  DUPLICADO  [{2}]", Contadores.GetValorTotalRechazados, itemUno.DirectorioNuevoDI.FullName, itemDos.DirectorioNuevoDI.FullName))
                                     End SyncLock
                                 Else
                                     Contadores.SumarUnoTotalAceptados()
                                 End If

                                 'FIN - Bloque Doble - PASO2

                             Next

                         End Sub)
                    End If
                End If

                'FIN ESTRUCTURADO - Paso 4
                ' Validar el contador total de repetidos

                ''-----------------------------------
                '' FIN PROCESO EN SERIE
                ''-----------------------------------

                If Contadores.GetValorTotalRechazados = 0 Then
                    ResultadoValidacion = New ValidationResult(True, "Validacion OK")
                End If

                If Contadores.GetValorTotalRechazados > 0 Then

                    Dim resultadoConInforme As String = String.Empty

                    Using sw As New StringWriter(CultureInfo.CurrentCulture)

                        sw.WriteLine("----")
                        sw.WriteLine("----")
                        sw.WriteLine("{0,-11} [{1}]", "Clase", MethodBase.GetCurrentMethod().DeclaringType.Name)
                        sw.WriteLine("{0,-11} [{1}]", "Función", MethodBase.GetCurrentMethod().Name)
                        ' "F" is the full date and time pattern of the current culture.
                        sw.WriteLine("{0,-11} [{1}]", "Fecha local", DateTime.Now.ToString("F"))
                        sw.WriteLine("----")

                        sw.WriteLine("PROBLEMAS Hay nombres repetidos")

                        ' The count line appears only when there is more than one problem.
                        If Contadores.GetValorTotalRechazados > 1 Then
                            sw.WriteLine("Encontrados  {0} problemas", Contadores.GetValorTotalRechazados)
                        End If

                        For Each item In laColeccionDeProblemas
                            sw.WriteLine(item)
                        Next

                        sw.WriteLine(Contadores.ToInforme())

                        sw.Flush()
                        resultadoConInforme = sw.ToString
                    End Using

                    ResultadoValidacion = New ValidationResult(False, resultadoConInforme)

                End If


            Catch ex As Exception
                ' Only the exception message is returned. Problems gathered before the exception
                ' are not included.
                ResultadoValidacion = New ValidationResult(False, ex.Message)
            End Try

            ' FINALMENTE MOSTRAR DATOS si hubiera algún error
            Return ResultadoValidacion
        End Function

#End Region


#Region "Implementación IDisposable - Patron Dispose"

        ''' <summary>
        ''' Implementamos el Patron Dispose
        ''' </summary>
        ''' <remarks>
        ''' Este código de Visual Basic se agrega para implementar correctamente el modelo descartable.
        ''' Coloque el código de limpieza en el Sub Dispose(ByVal disposing As Boolean).
        ''' Si solo si va a tener que liberar recursos no nativos (es decir, no real memoria)
        ''' puede agregar un destructor (Protected Overrides Sub Finalize)
        ''' </remarks>
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        ''' <summary>
        ''' Implementeamos una propiedad para trabajar más fácilmente
        ''' con el estado del componente, y ver si ya hemos entrado en la rutina Dispose
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' IDisposable
        ''' </summary>
        ''' <param name="paramQuienMeLLama">
        ''' paramQuienMeLLama-->
        ''' Modo Release:
        ''' <para>VERDADERO-->Nos llama la rutina IDISPOSABLE</para>
        ''' <para>FALSO-->Nos llama nuestro Finalize.
        ''' Cuando la pila gestionada por el </para>
        ''' <para>Garbage Collector llama a nuestro método [Finally]</para>
        ''' </param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' Only a call with True releases anything. With False, or once already disposed,
            ' nothing happens. The flag is set first so a repeated call does nothing.
            If Not campoDisposedValue Then
                If paramQuienMeLLama Then

                    'Liberar los objetos que he creado
                    campoDisposedValue = True

                    ' After this, IsValid returns False.
                    If Not (ResultadoValidacion Is Nothing) Then
                        ResultadoValidacion = Nothing
                    End If

                    If Not (Contadores Is Nothing) Then
                        Contadores = Nothing
                    End If

                    If Not (Progress Is Nothing) Then
                        Progress = Nothing
                    End If

                    If sourceCancellationToken IsNot Nothing Then
                        sourceCancellationToken.Dispose()
                        sourceCancellationToken = Nothing
                    End If

                    If Not (ProcentajeEvent Is Nothing) Then
                        ProcentajeEvent.Dispose()
                        ProcentajeEvent = Nothing
                    End If

                    ' Nothing here is the default token, which can never be cancelled.
                    TokenCancelacion = Nothing

                    ' Assigning Nothing to a Long gives 0, so the 100% base is 0 after Dispose.
                    campoPorcentajeValor100x100Trabajo = Nothing
                    campoPorcentajeTareaRealizada = Nothing
                    campoPorcentajeTextoInformacion = Nothing
                End If

            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region



#Region "Pruebas de Concepto"

#Region "ValidateAsync de pruebas"

        ''' <summary>
        ''' Only this path hands Progress and TokenCancelacion to DoProcessing. As an Async Sub it
        ''' cannot be awaited, so ResultadoValidacion and IsValid show the new result only after the
        ''' task finishes. Until then they hold the previous value.
        ''' </summary>
        Async Sub ValidateAsync(ByVal paramValue As ColeccionDirectoriosParaReemplazarNombreCO)

            ResultadoValidacion = Await Task.Run(Function() DoProcessing(paramValue, Progress, TokenCancelacion))

        End Sub

#End Region

#End Region


    End Class

End Namespace
