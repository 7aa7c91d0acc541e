Imports Dll_Infraestructura2024.Util.Enumerable
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Directorios
Namespace IO.Varios
    ''' <summary>
    ''' Generar un nombre de ruta unico para escribir
    ''' </summary>
    ''' <remarks>
    ''' Para iniciar el evento, dispone y reactivar el sistema recibiendo el nombre de una ruta, es posible crear el objeto pasando la ruta incial, y la que se añade
    ''' Es posible planificar el proceso dede la cracion de las dos carpetas por separado
    ''' </remarks>
    Public Class RutaGenerarNombreUnicoGalvarel2021
        Implements IDisposable
        Implements ICommandSencilla

        ''' <summary>
        ''' Ruta inicial recibida CommandSencilla
        ''' </summary>
        Dim campoRutaInicial As String
        ''' <summary>
        ''' Ruta añadida al inicial recibida CommandSencilla
        ''' </summary>
        Dim campoRutaAñadida As String
        ''' <summary>
        ''' Ruta Generada
        ''' </summary>
        Public ReadOnly Property RutaGenerada As String
        ''' <summary>
        ''' Ruta completa a analizar
        ''' </summary>
        Public WriteOnly Property RutaCompletaParaAnalizar As String
            Set(value As String)
                ' Setting this replaces both stored parts. RutaGenerada is not recalculated until
                ' ExecuteTrabajo runs.
                AuxConstructorAnaliza(value)
            End Set
        End Property


        ''' <inheritdoc/>
        Public Sub New(paramRutaInicial As String, paramRutaAñadida As String)
            ' Values are stored without checks. CanExecute reports whether both are usable, and
            ' Combine validates them again.
            campoRutaInicial = paramRutaInicial
            campoRutaAñadida = paramRutaAñadida
        End Sub
        ''' <inheritdoc/>
        Public Sub New(paramRutaCompletaParaAnalizar As String)
            ' A blank argument makes construction fail with an ArgumentException that carries the
            ' formatted error text.
            Me.AuxConstructorAnaliza(paramRutaCompletaParaAnalizar)
        End Sub

        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
        Private campoCanExecuteAnterior As Boolean = True

        ''' <inheritdoc/>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim Resultado As Boolean

            ''' Control Cambio en la condición
            If (String.IsNullOrWhiteSpace(campoRutaInicial) OrElse
                String.IsNullOrWhiteSpace(campoRutaAñadida)) Then
                Resultado = False
            Else
                Resultado = True
            End If

            ' The event is raised only when the result differs from the previous call. The stored
            ' value starts as True, so the first call that returns False raises it.
            If Not Object.Equals(campoCanExecuteAnterior, Resultado) Then
                campoCanExecuteAnterior = Resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return Resultado
        End Function
        ''' <inheritdoc/>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            ' RutaGenerada changes only when Combine returns. If it throws, the previous value
            ' remains.
            _RutaGenerada = Combine(campoRutaInicial, campoRutaAñadida)
        End Sub

        ''' <inheritdoc cref="RutaCompletaParaAnalizar"/>
        Public Sub AuxConstructorAnaliza(paramRutaCompletaString As String)

            Dim Enumerar As RutaToCarpetasEnumerable
            Dim Ps As IEnumerator
            Dim Ruta As String
            Dim NombreCarpeta As String

            Try
                If String.IsNullOrWhiteSpace(paramRutaCompletaString) Then
                    ' This is thrown inside the Try so that it is rewrapped with the detailed
                    ' error text.
                    Throw New ArgumentException("Ruta completa tiene un valor NULL, empty o WhiteSpace")
                End If

                Enumerar = New RutaToCarpetasEnumerable(paramRutaCompletaString)
                Ps = Enumerar.GetEnumerator
                ' Reset places the enumerator before the first element, so the first MoveNext
                ' reads the first folder.
                Ps.Reset()

                ' Ruta starts at the root returned by RutaToCarpetasEnumerable. Folders are
                ' appended to it one at a time.
                Ruta = Enumerar.GetPathRoot
                NombreCarpeta = String.Empty

                ' On each pass the folder from the previous pass is appended to Ruta before the
                ' current one is read. After the loop Ruta holds the root and every folder except
                ' the last, and NombreCarpeta holds the last. If the enumerator yields nothing,
                ' Ruta stays the root and NombreCarpeta stays empty, so CanExecute then returns
                ' False.
                Do While Ps.MoveNext
                    Ruta = Ruta & NombreCarpeta
                    Ruta = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(Ruta)
                    NombreCarpeta = CStr(Ps.Current)
                Loop

                ' Both fields are assigned only after the whole walk succeeds. A failure leaves
                ' the previous values in place, and GenerarTextoError prints them.
                campoRutaInicial = Ruta
                campoRutaAñadida = NombreCarpeta

            Catch ex As ArgumentException
                ' Here a rethrown ArgumentNullException is caught as ArgumentException and comes
                ' out with that base type.
                Dim EstablecerErroCapturado = GenerarTextoError(ex)
                ' The inner exception is kept, so the original type and stack stay reachable after
                ' rewrapping.
                Throw New ArgumentException(EstablecerErroCapturado, ex)

            Catch ex As Exception
                Dim EstablecerErroCapturado = GenerarTextoError(ex)
                Throw New Exception(EstablecerErroCapturado, ex)
            End Try

        End Sub

        ''' <summary>
        ''' En construcción
        ''' </summary>
        Private Function Combine(paramRutaInicial As String, paramRutaAñadida As String) As String
            Dim Resultado As String
            Dim EncontradaRutaNoExistente As Boolean
            Dim ContadorOrdenDirectorio As Integer
            Try
                ' These checks run before Path.Combine, so a missing pair is reported as an
                ' argument error of this class.
                If (paramRutaInicial Is Nothing OrElse paramRutaAñadida Is Nothing) Then
                    Throw New ArgumentNullException
                End If
                If (paramRutaInicial Is Nothing AndAlso paramRutaAñadida.Length = 0) Then
                    Throw New ArgumentException
                End If
                If (paramRutaInicial.Length = 0 AndAlso paramRutaAñadida Is Nothing) Then
                    Throw New ArgumentException
                End If


                ' Path.Combine drops the first part when the second is rooted. The root check that
                ' follows therefore also rejects an added part such as "D:\". Only a result equal
                ' to its own root, such as "C:\", is refused.
                Resultado = System.IO.Path.Combine(paramRutaInicial, paramRutaAñadida)

                ''' Analizo el caso de que el resultado me retorne la unidad del disco, Ejemplo C:\
                ''' Por mi regla de negocio, no debe tener este valor, y disparo el error
                If System.IO.Path.GetPathRoot(Resultado) = Resultado Then

                    ' The message is assembled with the current culture and then rethrown through
                    ' the ArgumentNullException catch below.
                    Dim msg As String

                    Using Sw As New StringWriter(CultureInfo.CurrentCulture)
                        Sw.WriteLine("He recibido un directorio raíz  [{0}]", Resultado)
                        Sw.WriteLine("Por regla de negocio, esos valores no están permitidos")
                        Sw.WriteLine("Se dispara un error")
                        Sw.Flush()
                        msg = Sw.ToString
                    End Using
                    Throw New ArgumentNullException(msg)
                End If

                ''' Control
                Resultado = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(Resultado)
                EncontradaRutaNoExistente = False
                ' The counter starts at 1 and is raised before use, so the first suffix tried is "
                ' (2)". The unsuffixed name is always checked first.
                ContadorOrdenDirectorio = 1
                ' The loop stops at the first candidate that Directory.Exists reports as absent.
                ' No folder is created here; the result was only free when it was checked.
                Do
                    EncontradaRutaNoExistente = True
                    If Directory.Exists(Resultado) Then
                        EncontradaRutaNoExistente = False
                        ContadorOrdenDirectorio += 1
                        ' Each candidate is built from the original parameters rather than the
                        ' previous candidate, so suffixes never stack. For example "C:\Out\Datos\"
                        ' becomes "C:\Out\Datos (2)\" and then "C:\Out\Datos (3)\", never "Datos
                        ' (2) (3)".
                        Resultado = System.IO.Path.Combine(paramRutaInicial, $"{paramRutaAñadida} ({ContadorOrdenDirectorio})")
                        Resultado = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(Resultado)

                    End If

                Loop While EncontradaRutaNoExistente = False

                ' The returned path always ends with the directory separator.
                Return Resultado

            Catch ex As ArgumentNullException
                Dim EstablecerErroCapturado = GenerarTextoError(ex)
                Throw New ArgumentNullException(EstablecerErroCapturado, ex)

            Catch ex As ArgumentException
                Dim EstablecerErroCapturado = GenerarTextoError(ex)
                Throw New ArgumentException(EstablecerErroCapturado, ex)

            Catch ex As Exception
                Dim EstablecerErroCapturado = GenerarTextoError(ex)
                Throw New Exception(EstablecerErroCapturado, ex)
            End Try
        End Function

        Private Function GenerarTextoError(paramExcepcion As Exception) As String

            Dim Resultado As String

            Using Sw As New StringWriter(CultureInfo.CurrentCulture)

                ''' Parametrización del mensaje de error y cabeceras
                ''' ---------------------------------------------------------------------
                Sw.WriteLine("----")
                ' The timestamp is local time in the long "F" format of the current culture, so
                ' its text varies by machine settings.
                Sw.WriteLine("{0,-16} [{1}]", "Fecha local ",
                             DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' GetCurrentMethod runs inside GenerarTextoError, so this line names
                ' GenerarTextoError and its class, not the method that failed.
                Sw.WriteLine("ERROR {0} > {1} > {2}",
                                MethodBase.GetCurrentMethod().Module.Name,
                                MethodBase.GetCurrentMethod().DeclaringType.Name,
                                MethodBase.GetCurrentMethod().Name)
                Sw.WriteLine("Problemas al generar un nombre de directorio único.")
                Sw.WriteLine("----")

                ''' Impresión de las variables de trabajo del sistema.
                ''' ----------------------------------------------------------------------
                Sw.WriteLine("Valores de trabajo de la clase")
                ' Fields are read at the moment of the error and may still hold values from an
                ' earlier call.
                If String.IsNullOrWhiteSpace(campoRutaInicial) Then
                    Sw.WriteLine("Ruta (menos ultima carpeta)  [{0}]", "Tiene un valor NULL, [Empty +, o [WhiteSpace]")
                Else
                    Sw.WriteLine("Ruta (menos ultima carpeta) [{0}]", campoRutaInicial)
                End If

                If String.IsNullOrWhiteSpace(campoRutaAñadida) Then
                    Sw.WriteLine("Ruta ultima carpeta  [{0}]", "Tiene un valor NULL, [Empty +, o [WhiteSpace]")
                Else
                    Sw.WriteLine("Ruta ultima carpeta  [{0}]", campoRutaAñadida)
                End If

                If String.IsNullOrWhiteSpace(RutaGenerada) Then
                    Sw.WriteLine("Ruta Generada  [{0}]", "Tiene un valor NULL, [Empty +, o [WhiteSpace]")
                Else
                    Sw.WriteLine("Ruta Generada [{0}]", RutaGenerada)
                End If
                Sw.WriteLine("----")

                ''' Impresión del mensaje de error de la excepción en sí.
                ''' ----------------------------------------------------------------

                Sw.WriteLine("Mensaje de error del sistema:")

                ' Null is handled here so that building the error text never throws a second
                ' exception.
                If paramExcepcion Is Nothing Then
                    Sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If paramExcepcion.GetType Is Nothing Then
                        Sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        Sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If

                    Sw.WriteLine("Message: [{0}]", paramExcepcion.Message)

                End If
                Sw.WriteLine("/ Eof")
                Sw.Flush()
                ''' Retorno valores
                Resultado = Sw.ToString
            End Using
            Return Resultado
        End Function

        ''' <summary>
        ''' Parte de las plantillas de creación genéricas para la ayuda del tipo Dispose()
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Control de flujo interno de destrucción del objeto
        ''' </summary>
        ''' <value>
        ''' <list type="bullet">
        ''' <item>
        ''' Obj1.IsDisposed --&gt; Comprueba si el objeto ha sido destruido. 
        ''' </item>
        ''' <item>
        ''' True ha sido destruido, False no.
        ''' </item>
        ''' </list>
        ''' </value>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property


        ''' <summary>
        ''' Implementacion del vaciado del objeto mediante el desarrollo interno de 
        ''' Idisposable.
        ''' Según MSDN 2018, de acuerdo al registro del GC (Garbage Collector) Solo es posible
        ''' invocar a esta rutina una vez.
        ''' </summary>
        ''' <param name="paramQuienMeLLama">
        ''' <list type="bullet">
        ''' <item>
        ''' True - Invocado por programador o por defecto, marca los elementos para su eliminación.
        ''' </item>
        ''' <item>
        ''' False - Es usado solo por el GC con un Finalizer para motores automáticos
        ''' o de vaciado de la definición DISPOSE().
        ''' </item>
        ''' </list>
        ''' </param>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            '''<remarks>
            ''' Referencias
            ''' https://msdn.microsoft.com/es-es/library/b1yfkh5e(v=vs.110).aspx
            ''' https://msdn.microsoft.com/es-es/library/ms244737(v=vs.100).aspx
            ''' https://msdn.microsoft.com/es-es/library/344di290(v=vs.110).aspx
            ''' https://msdn.microsoft.com/es-es/library/b1yfkh5e(v=vs.110).aspx#Anchor_1
            ''' 
            ''' Buenas prácticas - Solo es posible destruirme una vez.
            ''' 
            ''' Either one calls dispose for a user (program). 
            ''' OR the Garbage Collector deletes the object by "finalize" definition (whose 
            ''' definition is made AUTOMATICALLY) 
            ''' 
            ''' If the control "disposing" is FALSE, only the Garbage-Collector can call to this.
            ''' 
            ''' https://msdn.microsoft.com/en-us/library/fs2xkftw(v=vs.110).aspx
            ''' In .NET, this happens as a last resort to clean up wasted resources in a managed 
            ''' object in the runtime...
            ''' 
            ''' It is recommended by most that Dispose(bool) be called in the case of a finalizer 
            ''' since the class should only ever have one instance...
            ''' 
            ''' Now, in the case of the following, it does not have unmanaged resources, no finalizer... 
            ''' 23/11/2015 - En ocasiones, en vez de implementar Finalize(), se puede implementar 
            ''' mediante finalizer, de esta manera se garantiza el correcto vaciado de la memoria.
            ''' https://msdn.microsoft.com/en-us/library/ms244737(v=vs.100).aspx
            ''' 
            ''' This allows the garbage collector to do its work more effectively, and 
            ''' finalize is never called by user code either.
            ''' 
            ''' So here the GC will still manage it, but this allows it to work better. 
            ''' Basically, it has no need to call the finalizer of classes it frees so long as its 
            ''' children are properly marked... 
            ''' </remarks>


            ''' Bandera de control.
            ''' Con la activación de esta parte del código, indico que los elementos administrables
            ''' o no, han sido marcados.
            If Not Me.campoDisposedValue Then
                ' The flag is set before any clearing, so a second call to Dispose does nothing.
                campoDisposedValue = True

                If paramQuienMeLLama Then
                    ''' Mi clase/destructor no tiene HD, disco, o subsistemas que deban ser
                    ''' liberados o controlados. Si fuese invocado desde el programador, y no fuese
                    ''' una estructura de recolección de basura, tendría en esta zona una parte
                    ''' del código para la destrucción "explicita", sin pasar por un 'fallback'
                    '''<remarks>
                    ''' Estamos dentro.
                    ''' -------------------------------------------------------------------
                    ''' Desbasto los recursos de la RAM primero
                    ''' En la secuencia de destrucción mediante el GC, esta zona
                    ''' tendría la parte de la programación de la destrucción de los objetos
                    ''' administrables, componentes, componentes de destrucción administrada
                    ''' 
                    ''' </remarks>
                    ''' La secuencia de destrucción de los objetos van unidos a la inserción posterior
                    ''' (usings de inserción)
                    ''' Si los use en la implementación/uso de la clase, aquí es donde se destruyen
                    ''' 
                End If


                ''' Desbasto los recursos comunes
                ''' Con las variables que manejo en esta clase.
                ''' Si la he definido como (Nothing As Integer), aquí no hay que destruirla
                ''' Sin embargo si las he definido como NEW clase/lista/etc, es utilizable
                ''' con objeto.Clear o NULL para liberar la RAM utilizada

                Me.campoRutaInicial = Nothing
                ' Once these are cleared, CanExecute returns False and Combine cannot run on stale
                ' values.
                Me.campoRutaAñadida = Nothing
                Me._RutaGenerada = Nothing

            End If

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ''' Con esta línea, evito que el Finalize se vuelva a ejecutar

            GC.SuppressFinalize(Me)

        End Sub
    End Class
End Namespace
