Imports Dll_Infraestructura2024.Util
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls
Imports System.Windows.Threading

Imports Dll_Infraestructura2024.Util.Ensamblado
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Dll_Infraestructura2024.Util.Log

Namespace Global.Dll_Infraestructura2024.LayerAccesoDatos

    ''' <summary>
    ''' RENOMBRADA PASADA A RETIRO
    ''' FUE UN EXPERIMENTO FUNCIONO
    ''' SE USO EN LA PAGINA DE AYUDA Y
    ''' SUSTITUY POR UN MEDIAELEMENT SIMPLE PORQUE
    ''' SE QUE FUNCIONA. HE DEJADO TODAS LAS IMPLEMENTACION
    ''' PARA PODER CREAR MAS DE UN SONIDO CON FUNCIONES IGUALES
    ''' 
    ''' Clase aue encapsula el proceso de
    ''' reproducir un sonido en la ayuda de la aplicación
    ''' 
    ''' Esta clase en si misma es un comando que se debe de pasar al XAML
    ''' 
    ''' Evito los sonidos TAN FUERTES Y NO DESEADOS en una primera aproximación
    ''' que tenia
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ReproducirUnSonidoGALVAREL
        Implements ICommandSencilla
        Implements IDisposable

#Region "Piezas sin implementar"


#End Region

#Region "Helpers privados"

#End Region

#Region "Helpers privados Compartidos"

        ''' <summary>
        ''' Clase auxiliar propia compartida (CON IMPLANTACION
        ''' EN ESTA CLASE para que pueda ser reutilizable
        ''' por cualquer otra clase que lo necesite
        ''' </summary>
        Private Shared Sub DoEventsLandavel()
            Dim d = Dispatcher.CurrentDispatcher

            Dim action = DirectCast(
                Sub()

                End Sub,
                EmptyDelegate)


            ' Invoke blocks until the empty delegate runs; the higher-priority items already
            ' queued on this thread's dispatcher run first.
            d.Invoke(DispatcherPriority.Background, action)

        End Sub

        Private Delegate Sub EmptyDelegate()

#End Region

#Region "Properties COMPARTIDAS"

#End Region

#Region "Properties locales SOLO PARA ESTA CLASE"


        ''' <summary>
        ''' This folder is relative to the executable folder. If it is blank, CanExecute returns
        ''' False and ExecuteTrabajo throws.
        ''' </summary>
        Public Property EntradaRutaLocalLayerEnSolucion As String
        ''' <summary>
        ''' This holds only the file name with its extension, for example "Help.wav", and follows
        ''' the same non-blank rule as the folder.
        ''' </summary>
        Public Property EntradaSoloNombreMasExtensionficheroMusicaString As String

#End Region

#Region "Contructor"

        ''' <summary>
        ''' Método para que el objeto reciba los parámetros
        ''' en el estado correcto y con los estados iniciales
        ''' previstos
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()

            'INICIALIZADORES
            ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")
            ' This starts as True while a fresh object has blank inputs and is invalid, so the
            ' first CanExecute raises CanExecuteChanged once.
            Me.campoCanExecuteAnterior = True 'Esto es para el icommandsencilla
            Me.EntradaRutaLocalLayerEnSolucion = String.Empty
            Me.EntradaSoloNombreMasExtensionficheroMusicaString = String.Empty

            'FIN DE LA INICIALIZACION

        End Sub

#End Region

#Region "Creador de la clase a usar"

        ''' <summary>
        ''' Factoría de la clase
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CreateNew() As ReproducirUnSonidoGALVAREL

            ' New is Protected, so from outside the class and its derived classes this factory is
            ' the only way to build one.
            Return New ReproducirUnSonidoGALVAREL

        End Function

#End Region

#Region "Metodos Main de la clase"


        ''' <summary>
        ''' Indica si se puede ejecutar y esta listo para ejecutarse 
        ''' hoy por hoy en esta instancia del sistema
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            'Lo dejo ejecutable a ultranza
            Dim resultadoCanExecute As Boolean = True

            ' Every call revalidates and overwrites ResultadoValidacion, including the result left
            ' by the last HacerTrabajo.
            Me.Validate() 'Lanzo la validación del objeto
            resultadoCanExecute = Me.IsValid


            If Object.Equals(Me.campoCanExecuteAnterior, resultadoCanExecute) Then

                'Pues no hago nada

            Else
                'Genero el evento
                Me.campoCanExecuteAnterior = resultadoCanExecute

                ' The field is updated before the event is raised, so a handler that calls
                ' CanExecute again sees no change and does not raise the event again.
                RaiseEvent CanExecuteChanged(Me, New EventArgs())

            End If


            Return resultadoCanExecute
        End Function

        ''' <summary>
        ''' Metodo que realmente viene a hacer el trabajo de la reproducción
        ''' del sonido y la ayuda de la aplicación
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

            ' CanExecute is evaluated again here, so the inputs are checked at the moment of
            ' execution.
            If CanExecute() = False Then

                ' This logs, shows the text and then throws, so the caller must be ready for an
                ' ArgumentException.
                AuxDisparararErrorExecute()

            Else

                ' The returned result is not used here; read ResultadoValidacion or IsValid after
                ' the call.
                HacerTrabajo()

            End If

        End Sub

        ''' <summary>
        ''' Se separa esta pieza porque también se va a llamar
        ''' desde el botón para lanzar un error cuando el sistema
        ''' no pueda ejecutarse
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub AuxDisparararErrorExecute()

            ' This is reached only when validation failed, so ErrorContent holds the message built
            ' in AuxFuncionValidadora.
            Dim errorContenido As String =
                Me.ResultadoValidacion.ErrorContent.ToString

            Using miLog As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                miLog.WriteEntryError(errorContenido)
            End Using

            WpfLanzarNotepad.MostarTextoToNotePad(errorContenido)

            ' The throw comes last so that the log entry and the shown text exist even when the
            ' caller swallows the exception.
            Throw New ArgumentException(errorContenido)

        End Sub

#Region "Parte Dispose"

        ''' <summary>
        ''' Codificado para poder ser testeado SIN CAUSAR UNA
        ''' EXCEPCION en el caso de que se pase el FLAG
        ''' para hacer un DISPOSE duplicado
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Private campoDisposedValue As Boolean         ' Creado para detectar  llamadas redundantes

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' A second call does nothing, and the flag is set only on the True path.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    Me.campoDisposedValue = True
                    ' Clearing the inputs makes any later CanExecute return False.
                    Me.EntradaRutaLocalLayerEnSolucion = Nothing
                    Me.EntradaSoloNombreMasExtensionficheroMusicaString = Nothing

                Else

                    ' Si desea usar disposable

                End If
            End If
        End Sub

        ' Visual Basic agrega este código para implementar correctamente el patrón Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Ponga el código de limpieza en Dispose (paramQuienMeLLama As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
        ''' <summary>
        ''' Reproduce el sonido indicado por la ruta local y el nombre
        ''' del fichero, partiendo de la carpeta del ejecutable
        ''' </summary>
        ''' <remarks></remarks>
        Private Function HacerTrabajo() As ValidationResult

            ' This starts as a failure, and every path below replaces it before the Finally copies
            ' it.
            Dim resultadoValidacionTrabajo As New ValidationResult(False, "Proceso Hacer el trabajo Iniciado")

            Dim rutaNombreficheroNombreMasExtension As String =
                String.Empty

            Dim fichero As FileInfo = Nothing

            'Averigüo la ruta en la arquitectura de mi aplicación
            Try
                Dim rutaLocalLayerEnSolucion =
                Me.EntradaRutaLocalLayerEnSolucion

                Dim soloNombreMasExtension As String =
                Me.EntradaSoloNombreMasExtensionficheroMusicaString


                Dim rutaRaiz As String
                Dim rutaAplicacion As String

                ' Worked example: root "C:\App", folder "Sonidos\" and name "Help.wav" give
                ' "C:\App\Sonidos\Help.wav". Path.Combine returns the second part alone when it is
                ' rooted, so an absolute folder or name replaces everything before it.
                Using yoGeneradorRuta = New GeneradorRutaFichero2024
                    'Rescato en la propiedad [rutaCompleta] la ruta preparada en el
                    'fabricador de rutas y le paso como parámetro el tipo de salida
                    'que quiero en este caso es la carpeta del ejecutable (la raiz)
                    rutaRaiz = yoGeneradorRuta.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable)
                End Using

                'Completo la ruta de salida hasta la carpeta que contiene la imagen
                rutaAplicacion = Path.Combine(rutaRaiz, rutaLocalLayerEnSolucion) 'imgRutaHermana

                'Añado el nombre del fichero y la extensión
                rutaNombreficheroNombreMasExtension = Path.Combine(rutaAplicacion, soloNombreMasExtension)

                'La cargo en el objeto de trabajo [miFicheroSonidoHelp]
                fichero = New FileInfo(rutaNombreficheroNombreMasExtension)


                ' A missing file does not throw: the full text is logged as an error and returned
                ' as a failed ValidationResult.
                If fichero.Exists Then

                    Dim reproductorMini = UtilMediaPlayer.CreateNew()


                    'El truco funciona
                    'ahora lo cojo y lo meto en una clase
                    'que ya me devuelve el estado
                    ':-)

                    Threading.Tasks.Task.Run(Sub()

                                 'Hay que prepara el stream, cerrarlo y abrirlo
                                 'otra vez, con eso evito el problema

                                 reproductorMini = UtilMediaPlayer.CreateNew()

                                 'Se lo paso a la clase que se encarga
                                 'de la misión
                                 reproductorMini.NombreCompletoFicheroFI = fichero
                                 ' Task.Run is not awaited, so HacerTrabajo goes on at once, and
                                 ' an exception inside the task never reaches the Catch below.
                                 reproductorMini.Play()

                                 Do
                                 Loop While Not reproductorMini.HaTerminado

                             End Sub)

                    Dim aviso As String

                    'Se toca esperando que salga bien y se pulse el botón (esto no debe funcionar)
                    If reproductorMini.IsValid Then

                        aviso = $"Ha sonado sin problemas [{fichero.Name}]"

                        resultadoValidacionTrabajo =
                            New ValidationResult(True, aviso)

                    Else

                        'El mensaje de error devuelto por el
                        'proceso auxiliar [reproductorMini]
                        aviso =
                        reproductorMini.ResultadoValidacion.ErrorContent.ToString

                        resultadoValidacionTrabajo =
                            New ValidationResult(False, aviso)

                    End If

                    ' The notice is written as Info whether the player reports valid or not.
                    Using miLog As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                        miLog.WriteEntryInfo(aviso)
                    End Using

                Else


                    'Tengo un problema, ese fichero no existe
                    'Tratado en la aplicación
                    '
                    'Recupero el StringBuilder
                    Dim sError As String

                    Using writer = New StringWriter()
                        writer.WriteLine("----")
                        writer.WriteLine("PROBLEMA")

                        ' "Fecha local " is 12 characters and is padded to 16; the date text
                        ' follows the current culture.
                        writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))

                        writer.WriteLine("PROBLEMA {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)

                        writer.WriteLine("----")

                        writer.WriteLine("Ha habido algún PROBLEMA al tocar El sonido ")
                        writer.WriteLine("El sonido no se toca y no se genera ningún error")
                        writer.WriteLine("Pero se apunta en el LOG de la aplicación")
                        writer.WriteLine("----")
                        writer.WriteLine(" Observación")
                        writer.WriteLine(" Al distribuir elementos multimedia con la aplicación, NO se puede usar un archivo multimedia como recurso del proyecto.")
                        writer.WriteLine(" En el archivo de proyecto, debe establecer en su lugar el tipo de elemento multimedia en [Contenido] ")
                        writer.WriteLine(" y establecer  [Copiar en el directorio de salida] como [Copiar siempre] o [Copiar si es posterior]")
                        writer.WriteLine("----")

                        writer.WriteLine("PROBLEMA, NO HE ENCONTRADO EL FICHERO EN EL DISCO")
                        writer.WriteLine("----")
                        writer.WriteLine("Datos del error")

                        writer.WriteLine("Ruta local en la aplicación [{0}]", Me.EntradaRutaLocalLayerEnSolucion)
                        writer.WriteLine("Nombre y extension fichero [{0}]", Me.EntradaSoloNombreMasExtensionficheroMusicaString)


                        If fichero Is Nothing Then

                            writer.WriteLine("Problemas. No se calculo la ruta del fichero (valor NULL)")

                        Else

                            writer.WriteLine("Ruta final calculada [{0}]", fichero.FullName)
                            writer.WriteLine("Ese fichero NO EXISTE en el disco [FileNotFoundException]")

                        End If

                        writer.WriteLine("/Eof")

                        writer.Flush()
                        sError = writer.ToString()

                    End Using

                    Using miLog As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                        miLog.WriteEntryError(sError)
                    End Using


                    ' ErrorContent carries the whole log text, so an IsValid of False comes with
                    ' the same message the log holds.
                    resultadoValidacionTrabajo = New ValidationResult(False, sError)

                End If


            Catch ex As Exception

                Dim sError As String

                Using writer = New StringWriter()

                    writer.WriteLine()
                    writer.WriteLine("----")
                    writer.WriteLine("ERROR")
                    writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                    writer.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                    writer.WriteLine("----")
                    writer.WriteLine("Ha habido algún ERROR al tocar El sonido ")
                    writer.WriteLine("El sonido no se toca y no se genera ningún error")
                    writer.WriteLine("Pero se apunta en el LOG de la aplicación")
                    writer.WriteLine("----")
                    writer.WriteLine(" Observación")
                    writer.WriteLine(" Al distribuir elementos multimedia con la aplicación, NO se puede usar un archivo multimedia como recurso del proyecto.")
                    writer.WriteLine(" En el archivo de proyecto, debe establecer en su lugar el tipo de elemento multimedia en [Contenido] ")
                    writer.WriteLine(" y establecer  [Copiar en el directorio de salida] como [Copiar siempre] o [Copiar si es posterior]")
                    writer.WriteLine("----")
                    writer.WriteLine("Datos del error")
                    writer.WriteLine("Ruta local en la aplicación [{0}]", Me.EntradaRutaLocalLayerEnSolucion)
                    writer.WriteLine("Nombre y extension fichero [{0}]", Me.EntradaSoloNombreMasExtensionficheroMusicaString)

                    ' fichero stays Nothing when the failure happens before the FileInfo is built,
                    ' for example in the path generator or in Path.Combine.
                    If fichero Is Nothing Then

                        writer.WriteLine("Problemas. No se calculo la ruta del fichero (valor NULL)")

                    Else

                        writer.WriteLine("Ruta final calculada [{0}]", fichero.FullName)

                    End If

                    writer.WriteLine("Mensaje de error del sistema:")

                    If ex Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else

                        If ex.GetType() Is Nothing Then
                            writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else

                            writer.WriteLine("GetType: [{0}]", ex.GetType().ToString())

                        End If

                        writer.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    writer.WriteLine("/ Eof")

                    writer.Flush()

                    sError = writer.ToString()

                End Using

                Using miLog As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                    miLog.WriteEntryError(sError)
                End Using

                ' The exception is not rethrown; the failure reaches the caller only through this
                ' result.
                resultadoValidacionTrabajo = New ValidationResult(False, sError)

            Finally

                ' This runs on every path, so after HacerTrabajo, IsValid reflects this run until
                ' the next Validate or CanExecute replaces it.
                Me.ResultadoValidacion =
                        New ValidationResult(resultadoValidacionTrabajo.IsValid,
                                             resultadoValidacionTrabajo.ErrorContent)

                rutaNombreficheroNombreMasExtension = Nothing
                fichero = Nothing

            End Try

            Return resultadoValidacionTrabajo

        End Function

#End Region

#Region "Metodos Main de la clase completos"

#End Region


#Region "Metodos Main de una mini implementacion de ICommandSencilla"


#Region "MEMBERS MINI ATRIBUTOS DE ICommandSencilla"
        ''' <summary>
        ''' This is raised only from CanExecute, and only when its result differs from the previous
        ''' call.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

        'MIRAR AQUI
        'Nota para conseguir este punto de ruptura ir al
        'IDE vb y Depurar so pena de romper el CanExecuteChanged
        ''' <summary>
        ''' Flag necesario para el mini patrón ICommandSencilla
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean


#End Region

#End Region


#Region "Metodos DELEGADOS de ICommandSencilla"

#End Region

#Region "Metodos Main de IDataErrorInfo"

        ''' <summary>
        ''' Solución a englobar BE EL LAYER APPICACION para respetar
        ''' SRP en los BE y no tener repertidos los problemas de validacion
        ''' en cada BE. Lo hará un helper
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ResultadoValidacion As ValidationResult

        ''' <summary>
        ''' DEBE devolver siempre los datos actualizados
        ''' Se usa en las reglas de negocio
        ''' Main, siempre llamar a esta función en primer lugar
        ''' si se quiere saber si esta o no validado
        ''' repetida como puerta de salida
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Validate() As ValidationResult

            ' The result is always recomputed from the current inputs, and nothing is cached
            ' between calls.
            ResultadoValidacion = AuxFuncionValidadora()

            Return ResultadoValidacion

        End Function

        ''' <summary>
        ''' DEBE devolver siempre los datos actualizados
        ''' Se usa en las reglas de negocio
        ''' Main, siempre llamar a esta función en primer lugar
        ''' si se quiere saber si esta o no validado
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' The constructor always sets a value, so Nothing means it was cleared through the
                ' public setter.
                If Me.ResultadoValidacion Is Nothing Then
                    'No se ha ejecutado la validación
                    'no se puede usar esto
                    Return False
                End If


                Return Me.ResultadoValidacion.IsValid

            End Get
        End Property


        ''' <summary>
        ''' Función que realmente ejecuta las reglas de negocio
        ''' Se puede llamar muchas veces
        ''' Se usa dentro del VALIDATE de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Private Function AuxFuncionValidadora() As ValidationResult

            '
            '-----------------------------------------------
            'OJO ESTA PIEZA ES LA PIEDRA DE TOQUE IMPLANTATIVA DE LA
            ' REGLA DE NEGOCIO DEL PROYECTO QUE SE VA A ESTUDIAR

            Dim listaErrores As New List(Of String)


            'Puedo probar campo a campo con IF que van poblando
            'los mensajes de errores

            'Puedo controlar directamente cada valor con código directamente
            If String.IsNullOrWhiteSpace(Me.EntradaRutaLocalLayerEnSolucion) Then
                ' Whitespace-only text counts as missing, the same as Nothing or empty.
                listaErrores.Add(
                    String.Format("{0} -- {1}",
                                  "Parámetro - Texto a [RutaLocal]",
                                  "ERROR - Regla de negocio, El texto [RutaLocal] No puede tener un valor [NULL], [Empty], o [WhiteSpace] "))
            End If

            If String.IsNullOrWhiteSpace(Me.EntradaSoloNombreMasExtensionficheroMusicaString) Then
                listaErrores.Add(
                    String.Format("{0} -- {1}",
                                  "Parámetro - Texto [Reemplazar Por]",
                                  "ERROR - Regla de negocio, El texto [NombreMasExtension] No puede tener un valor [NULL], [Empty], o [WhiteSpace] "))
            End If

            ' This stays valid unless at least one rule above added an error.
            Dim resultadoFuncion As ValidationResult = ValidationResult.ValidResult

            If listaErrores.Count > 0 Then

                ' The current culture is used so that formatted values match the user's locale.
                Using escritor As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                    escritor.WriteLine("----")

                    escritor.WriteLine("[{0}]/[{1}]", MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                    ' "Fecha local" is exactly 11 characters, so {0,-11} adds no padding.
                    escritor.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))

                    escritor.WriteLine("----")

                    escritor.WriteLine("PROBLEMAS DE VALIDACION ")
                    ' The count line appears only with two or more errors. With both inputs blank,
                    ' it prints 2 followed by the two messages.
                    If listaErrores.Count > 1 Then escritor.WriteLine("Encontrados  {0}", listaErrores.Count)

                    For Each itemMensajeError In listaErrores
                        escritor.WriteLine(itemMensajeError)
                    Next

                    escritor.Flush()

                    Dim mensajeDeErrorcompleto As String =
                            escritor.ToString()

                    resultadoFuncion =
                        New ValidationResult(False, mensajeDeErrorcompleto)

                End Using

            End If

            Return resultadoFuncion


        End Function


#End Region

#Region "Metodos AUXILIARES de la clase"

#End Region

#Region "Metodos FACTORIA DE MENSAJES"

#End Region

    End Class

End Namespace
