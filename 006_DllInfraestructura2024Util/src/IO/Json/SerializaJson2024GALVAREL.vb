' Serializes an object to a JSON text file and reports failures as a detailed
' SerializaJson2024Exception. Callers either call SerializaJson directly, or set
' ValorEntradaNombreFicheroFI and ValorEntradaObjetoQueSeSerializa, check CanExecute and call
' ExecuteTrabajo, which runs SerializaJson on a task and waits for it. SerializaJson validates its
' arguments and optionally checks the object's exact runtime type against
' ValorEntradaTypeObjetoQueSeSerializa. It then serializes with camel-case indented options, saves
' the text as UTF-8 and stores the result and inputs in the properties. On any failure it builds
' the exception from the current property values, writes its message to the application log and
' throws it.
Imports System.IO
Imports System.Text
Imports System.Text.Json
Namespace IO.Json

    ''' <summary>
    ''' GALVAREL -Comman Query separation- / Method Extension
    ''' Clase para serializar un objeto a un fichero en formato JSON
    '''</summary>
    Public Class SerializaJson2024GALVAREL
        Implements IDisposable

#Region "Variables de Trabajo o de Contexto"

        ''' <summary>
        ''' Backing store for the target file; it holds its own FileInfo built from the full path,
        ''' never the instance the caller passed.
        ''' </summary>
        Private campoNombreFicheroFI As FileInfo
        ''' <summary>
        ''' Setting Nothing clears the path. A path equal under ordinal, case-sensitive comparison
        ''' keeps the stored instance, and any other path replaces it. Each Get returns a new
        ''' FileInfo, so callers never hold the stored instance.
        ''' </summary>
        Public Property ValorEntradaNombreFicheroFI As FileInfo
            Set(value As FileInfo)
                If value Is Nothing Then
                    campoNombreFicheroFI = Nothing
                Else
                    If campoNombreFicheroFI Is Nothing Then
                        campoNombreFicheroFI = New FileInfo(value.FullName)
                    Else
                        If Not String.Equals(campoNombreFicheroFI.FullName, value.FullName) Then
                            campoNombreFicheroFI = New FileInfo(value.FullName)
                        End If
                    End If
                End If
            End Set
            Get
                If campoNombreFicheroFI Is Nothing Then
                    Return Nothing
                Else : Return New FileInfo(campoNombreFicheroFI.FullName)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Optional expected type. When set, SerializaJson rejects any object whose runtime type is
        ''' not exactly this type; when Nothing, no type check is made.
        ''' </summary>
        Public Property ValorEntradaTypeObjetoQueSeSerializa As Type
        ''' <summary>
        ''' Read by CanExecute and ExecuteTrabajo; SerializaJson overwrites it only after a
        ''' successful write.
        ''' </summary>
        Public Property ValorEntradaObjetoQueSeSerializa As Object


        ''' <summary>
        ''' Holds the JSON from the latest Serialize call. It is assigned before the file write, so
        ''' after a failed write it still holds the text that was not saved.
        ''' </summary>
        Private campoValorSalidaCadenaJson As String
        ''' <summary>
        ''' Valor generado en la Serialización como Cadena Json
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property ValorSalidaCadenaJson As String
            Private Set(value As String)
                campoValorSalidaCadenaJson = value

            End Set
            Get
                Return campoValorSalidaCadenaJson
            End Get
        End Property

#Disable Warning IDE0044 ' Agregar modificador de solo lectura
        ''' <summary>
        ''' Built once in the constructor and reused for every call; the Friend property exposes the
        ''' same instance to code in this assembly.
        ''' </summary>
        Private CampoOpcionesDeSerializacion As JsonSerializerOptions
#Enable Warning IDE0044 ' Agregar modificador de solo lectura
        ''' <summary>
        ''' Opciones de serialización y Deserialización
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Friend ReadOnly Property OpcionesDeSerializacion As JsonSerializerOptions
            Get
                Return CampoOpcionesDeSerializacion
            End Get
        End Property

#End Region

#Region "Constructor y similares"
        ''' <summary>
        ''' Constructor general de la clase
        ''' Inicializar valores por defecto
        ''' </summary>
        Public Sub New()
            'Inicializar en el formato de serializacion
            ValorEntradaNombreFicheroFI = Nothing
            ValorEntradaObjetoQueSeSerializa = Nothing
            ValorEntradaTypeObjetoQueSeSerializa = Nothing
            ' Starts empty rather than Nothing; the exception report prints the same NULL sentence
            ' for both.
            ValorSalidaCadenaJson = String.Empty
            'Generar Objeto para serializar a JSON
            CampoOpcionesDeSerializacion = New JsonSerializerOptions() With {
                .PropertyNamingPolicy = JsonNamingPolicy.CamelCase,
                .WriteIndented = True
            }
        End Sub

        ''' <summary>
        ''' Constructor para DI e instanciación masiva
        ''' </summary>
        Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo,
                       ByVal paramObjetoQueSeSerializa As Object)
            ' Chains to the parameterless constructor first so the serializer options exist. The
            ' type check stays off because ValorEntradaTypeObjetoQueSeSerializa is left Nothing.
            Me.New()
            ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
            ValorEntradaObjetoQueSeSerializa = paramObjetoQueSeSerializa
        End Sub

#End Region

#Region "GALVAREL Metodos Automaticos"
        ''' <summary>
        ''' Método Auto generador de la clase
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As SerializaJson2024GALVAREL
            ' Returns an instance with no file, object or expected type set; both inputs must be
            ' filled before ExecuteTrabajo can succeed.
            Return New SerializaJson2024GALVAREL
        End Function

        ''' <summary>
        ''' Serializar el objeto al fichero
        ''' Excepcion Standar: SerializaJson2024Exception
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo"></param>
        ''' <param name="paramObjetoQueSeSerializa"></param>
        Public Sub SerializaJson(ByVal paramNombreFicheroFileInfo As FileInfo,
                       ByVal paramObjetoQueSeSerializa As Object)

            ' Everything, including the argument checks, runs inside this Try, so every failure
            ' leaves the method as a SerializaJson2024Exception with the original error as
            ' InnerException.
            Try
                'Control de los valores de los parámetros de entrada
                If paramNombreFicheroFileInfo Is Nothing Then Throw New ArgumentNullException(NameOf(paramNombreFicheroFileInfo), "[Control parámetros] El valor del fichero donde se graban los datos tiene un valor NULL ")
                If paramObjetoQueSeSerializa Is Nothing Then Throw New ArgumentNullException(NameOf(paramObjetoQueSeSerializa), "[Control parámetros] El objeto que se serializa tiene un valor NULL")

                If ValorEntradaTypeObjetoQueSeSerializa IsNot Nothing Then
                    ' Requires an exact type match. Example: with the expected type set to a base
                    ' class, an instance of a derived class fails here even though it is
                    ' assignable to the base.
                    If True = Object.Equals(paramObjetoQueSeSerializa.GetType(), ValorEntradaTypeObjetoQueSeSerializa) Then
                        ' los tipos son iguales y por tanto se serializa
                    Else
                        Dim MessageError As String
                        Using miSW As StringWriter = New StringWriter
                            miSW.WriteLine("Los tipos de valores de los objetos no coinciden")
                            miSW.WriteLine("El Objeto que se serializa tiene un tipo.: [{0}]", paramObjetoQueSeSerializa.GetType().ToString)
                            miSW.WriteLine("La declaración TYPE para serializar es...: [{0}]", ValorEntradaTypeObjetoQueSeSerializa.ToString)
                            miSW.WriteLine("Problema - Algo has hecho mal. Tiene que ser el mimo tipo porque es el mismo objeto")
                            miSW.Flush()
                            MessageError = miSW.ToString()
                        End Using
                        ' Caught below and wrapped, so its two type lines appear under the system
                        ' message in the final report.
                        Throw New ArgumentException(MessageError)
                    End If
                End If

                'Serializar el objeto a Cadena JSON
                ValorSalidaCadenaJson = JsonSerializer.Serialize(paramObjetoQueSeSerializa, paramObjetoQueSeSerializa.GetType, CampoOpcionesDeSerializacion)

                ' The Using block disposes the writer object even when its ExecuteTrabajo throws,
                ' and any exception it raises lands in the Catch below.
                Using miFSC2024 As FileSaveTxtGalvarel2024 = New FileSaveTxtGalvarel2024
                    miFSC2024.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                    miFSC2024.ValorEntradaTextoQueSeGraba = ValorSalidaCadenaJson
                    ' The JSON text is handed over with UTF-8 as the encoding.
                    miFSC2024.Codificacion = Encoding.UTF8
                    miFSC2024.ExecuteTrabajo()
                End Using

                'Propiedades del objeto serializado a JSON
                ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                ValorEntradaObjetoQueSeSerializa = paramObjetoQueSeSerializa
            Catch ex As Exception
                Dim miEx As SerializaJson2024Exception
                miEx = New SerializaJson2024Exception(SerializaJson2024Exception.TipoExceptionE.Serializacion,
                                          ValorEntradaNombreFicheroFI, ValorEntradaObjetoQueSeSerializa,
                                          ValorEntradaTypeObjetoQueSeSerializa,
                                          CampoOpcionesDeSerializacion, ValorSalidaCadenaJson,
                                          "Error no previsto", ex)

                ' The composed message is written as an error entry to the application log, named
                ' after the module, before the exception leaves the method.
                Using miLog As Log.LogAplicacion2020 = New Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    miLog.WriteEntryError(miEx.Message, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_10_Util_IO\Json\SerializaJson2024GALVAREL.vb")
                End Using
                ' Throwing miEx starts a new stack trace here; the original trace survives in
                ' InnerException.
                Throw miEx
            End Try
        End Sub

#Region "Miembros tipo ICommand"
        ''' <summary>
        ''' Raised from CanExecute only when its result differs from the previous result.
        ''' </summary>
        Public Event CanExecuteChanged As System.EventHandler

        ''' <summary>
        ''' Remembers the last CanExecute result; starting at True means the first call that finds a
        ''' missing input raises CanExecuteChanged.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean =
            True

        ''' <summary>
        ''' Returns False when the file or the object is missing; the expected type is not checked
        ''' here. Example: previous True and file Nothing returns False, stores False and raises the
        ''' event once; a second identical call returns False without raising it.
        ''' </summary>
        Public Function CanExecute() As Boolean
            Dim ValorCanExecute As Boolean =
            True

            If ValorEntradaNombreFicheroFI Is Nothing OrElse
               ValorEntradaObjetoQueSeSerializa Is Nothing Then
                ValorCanExecute = False
            End If

            'Controlar si ha habido un cambio en la selección
            If False = Object.Equals(campoCanExecuteAnterior, ValorCanExecute) Then
                'Cambio la propiedad anterior con el valor actual de maximo
                campoCanExecuteAnterior = ValorCanExecute
                'Lanzar el evento
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If
            Return ValorCanExecute
        End Function

        ''' <summary>
        ''' Does not consult CanExecute, so missing inputs surface as the ArgumentNullException
        ''' wrapped by SerializaJson. The properties are read when the task body runs.
        ''' </summary>
        Public Sub ExecuteTrabajo()
            ' Start schedules SerializaJson and Wait blocks until it finishes, so the call is
            ' synchronous for the caller. Wait rethrows a failure as an AggregateException whose
            ' inner exception is the SerializaJson2024Exception.
            Dim comand As Threading.Tasks.Task = New Threading.Tasks.Task(Sub() SerializaJson(ValorEntradaNombreFicheroFI, ValorEntradaObjetoQueSeSerializa))
            comand.Start()
            comand.Wait()
        End Sub

#End Region

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' Set on the first Dispose(True); any later call then does nothing.
        ''' </summary>
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Only the True path does work; called with False, nothing is cleared and the flag
            ' stays unset.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' Libera los recursos administrados llamados en la sección Finalize() de otros objetos.
                    Me.campoDisposedValue = True

                    If campoNombreFicheroFI IsNot Nothing Then
                        campoNombreFicheroFI = Nothing
                    End If

                    If ValorEntradaObjetoQueSeSerializa IsNot Nothing Then
                        ValorEntradaObjetoQueSeSerializa = Nothing
                    End If

                    If ValorEntradaTypeObjetoQueSeSerializa IsNot Nothing Then
                        ValorEntradaTypeObjetoQueSeSerializa = Nothing
                    End If

                    If CampoOpcionesDeSerializacion IsNot Nothing Then
                        CampoOpcionesDeSerializacion = Nothing
                    End If

                    ' After this, OpcionesDeSerializacion returns Nothing and every input property
                    ' reads as Nothing.
                    ValorSalidaCadenaJson = Nothing

                Else
                End If
            End If
        End Sub


        ' Visual Basic agrega este código para implementar correctamente el modelo disposable.
        '
        ' No agregue este código a ningún otro sitio si cambia ahora.
        ' No ponga código en Sub Dispose(disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Ponga el código de limpieza en Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

#Region "Excepcion Personalizada"

    ''' <summary>
    ''' Carries a diagnostic report for JSON serialization and deserialization failures; its Message
    ''' is assembled once, in the constructor.
    ''' </summary>
    <Serializable>
    Public Class SerializaJson2024Exception
        Inherits Exception

        ''' <summary>
        ''' Selects the header sentence of the report; the value is not stored in the exception.
        ''' </summary>
        Public Enum TipoExceptionE As Integer
            Serializacion = 0
            Deserializacion = 1
        End Enum

        ''' <summary>
        ''' Shared because it is evaluated inside the MyBase.New argument list. Each null or blank
        ''' input yields a fixed sentence, and only a kind outside the enum throws.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal paramTipoException As TipoExceptionE,
                                                     ByVal paramNombreFicheroFileInfo As FileInfo,
                                                     ByVal paramValorEntradaObjetoQueSeSerializa As Object,
                                                     ByVal paramValorEntradaTypeObjetoQueSeSerializa As Type,
                                                     ByVal paramCampoOpcionesDeSerializacion As JsonSerializerOptions,
                                                     ByVal paramValorGeneradoCadenaJson As String,
                                                     ByVal paramMessageDeError As String,
                                                     ByVal paramExcepcion As Exception) As String
            Dim Retorno As String

            Using miSW As StringWriter = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                miSW.WriteLine()
                miSW.WriteLine("----")
                miSW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                ' Reflection runs inside this method, so the line always names this module,
                ' SerializaJson2024Exception and ComponerMensajeERROR, not the method that failed.
                miSW.WriteLine("ERROR {0} > {1} > {2}",
                               System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                               System.Reflection.MethodBase.GetCurrentMethod().Name)

                Select Case paramTipoException
                    Case TipoExceptionE.Serializacion
                        miSW.WriteLine("Se ha producido un error en una operación de Serialización JSON de un objeto")
                    Case TipoExceptionE.Deserializacion
                        miSW.WriteLine("Se ha producido un error en una operación de Deserialización JSON de un objeto")
                    Case Else
                        ' Reached for a value outside the enum, such as CType(2, TipoExceptionE).
                        ' This exception then escapes from the constructor call in place of the
                        ' one being built.
                        Throw New Util.Enumeraciones.EnumeracionElseException2020(paramTipoException, NameOf(ComponerMensajeERROR), "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_10_Util_IO\Json\SerializaJson2024Exception.vb", 70)
                End Select

                miSW.WriteLine("----")

                miSW.WriteLine("Valores de trabajo de la clase")

                ' For the file, object, type and options, only presence, path or type name is
                ' reported, never the object's contents.
                If paramNombreFicheroFileInfo Is Nothing Then
                    miSW.WriteLine("El Objeto FileInfo con el nombre completo del fichero tiene un valor [NULL]")
                Else
                    miSW.WriteLine("El Objeto FileInfo tiene el valor: [{0}]", paramNombreFicheroFileInfo.FullName)
                End If

                If paramValorEntradaObjetoQueSeSerializa Is Nothing Then
                    miSW.WriteLine("El objeto que se (De)serializa tiene un valor NULL")
                Else
                    miSW.WriteLine("El objeto que se (De)serializa esta instanciado")
                    miSW.WriteLine("El objeto que se (De)serializa es del tipo [{0}]", paramValorEntradaObjetoQueSeSerializa.GetType.ToString())
                End If

                If paramValorEntradaTypeObjetoQueSeSerializa Is Nothing Then
                    miSW.WriteLine("El Tipo del objeto que se (De)serializa no esta declarado y tiene un valor NULL")
                Else
                    miSW.WriteLine("El Tipo del objeto que se (De)serializa esta instanciado")
                    miSW.WriteLine("El Tipo del objeto que se (De)serializa [{0}]", paramValorEntradaTypeObjetoQueSeSerializa.ToString)
                End If

                If paramCampoOpcionesDeSerializacion Is Nothing Then
                    miSW.WriteLine("El objeto con las opciones de (De)serialización tiene un valor NULL")
                Else
                    miSW.WriteLine("El objeto con las opciones de (De)serialización esta instanciado")
                End If
                ' A whitespace-only JSON string gets the same NULL sentence as Nothing or empty;
                ' otherwise only its length is printed, not the text.
                If String.IsNullOrWhiteSpace(paramValorGeneradoCadenaJson) Then
                    miSW.WriteLine("La cadena con el objeto serializado en formato texto JSON tiene un valor NULL")
                Else
                    miSW.WriteLine("La cadena con el objeto serializado en formato texto JSON esta instanciado")
                    miSW.WriteLine("Tiene un tamaño de [{0}] caracteres", paramValorGeneradoCadenaJson.Length)
                End If
                If String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    miSW.WriteLine("La cadena con el mensaje de error personalizado tiene un valor NULL")
                Else
                    miSW.WriteLine("La cadena con el mensaje de error personalizado")
                    miSW.WriteLine("[{0}]", paramMessageDeError)
                End If
                miSW.WriteLine("----")

                ' As in the other report, only the inner exception's type and Message are copied.
                If paramExcepcion IsNot Nothing Then
                    miSW.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        miSW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        miSW.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    miSW.WriteLine("Message del sistema:")
                    miSW.WriteLine("{0}", paramExcepcion.Message)
                Else
                    miSW.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If

                miSW.WriteLine("/ Eof")
                miSW.WriteLine()
                miSW.Flush()
                Retorno = miSW.ToString()
            End Using

            Return Retorno
        End Function

        ''' <summary>
        ''' Constructor Protegido para evitar fallo en serialización
        ''' https://docs.microsoft.com/en-us/visualstudio/code-quality/ca2229-implement-serialization-constructors?view=vs-2019
        ''' </summary>
        Protected Sub New()
            ' Protected, so only derived types can call it; it uses a fixed message and builds no
            ' report.
            MyBase.New("Se ha producido un error al realizarse una operación de serialización JSON de un objeto")
        End Sub

        ''' <param name="paramNombreFicheroFileInfo">Nombre y path del fichero que se va a serializar</param>
        ''' <param name="paramValorEntradaObjetoQueSeSerializa">Objeto que se serializa</param>
        ''' <param name="paramValorEntradaTypeObjetoQueSeSerializa">Tipo del Objeto que se serializa</param>
        ''' <param name="paramCampoOpcionesDeSerializacion">Opciones de Serialización</param>
        ''' <param name="paramValorGeneradoCadenaJson">Cadena con los datos que se serializa</param>
        ''' <param name="paramMessageDeError">Mensaje de error personalizado</param>
        ''' <param name="paramExcepcion">Excepción del error</param>
        Public Sub New(paramTipoException As TipoExceptionE,
                       paramNombreFicheroFileInfo As FileInfo,
                       paramValorEntradaObjetoQueSeSerializa As Object,
                       paramValorEntradaTypeObjetoQueSeSerializa As Type,
                       paramCampoOpcionesDeSerializacion As JsonSerializerOptions,
                       paramValorGeneradoCadenaJson As String,
                       paramMessageDeError As String,
                       paramExcepcion As Exception)
            ' The report becomes Message and paramExcepcion becomes InnerException. Every argument
            ' except an out-of-range paramTipoException may be Nothing.
            MyBase.New(ComponerMensajeERROR(paramTipoException,
                                            paramNombreFicheroFileInfo,
                                            paramValorEntradaObjetoQueSeSerializa,
                                            paramValorEntradaTypeObjetoQueSeSerializa,
                                            paramCampoOpcionesDeSerializacion,
                                            paramValorGeneradoCadenaJson,
                                            paramMessageDeError,
                                            paramExcepcion), paramExcepcion)
        End Sub

    End Class
#End Region

End Namespace
