Option Strict On
Option Infer On

Imports System.IO
Imports System.Runtime
Imports System.Text.Json

Imports Dll_Infraestructura2024.Util.Log


Namespace IO.Json
    ''' <summary>
    ''' Esta clase proporciona una capa de abstracción driectamente
    ''' en el control de CMS para la serialización de objetos sobre
    ''' JSON.
    ''' GALVAREL significa Command Query Separation
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DeserializaJson2024GALVAREL

        Implements IDisposable

        ''' <summary>
        ''' Nombre del fichero que será utilizado para Leer o Grabar
        ''' </summary>
        Private campoNombreFicheroFI As FileInfo
        ''' <summary>
        ''' Each read returns a new FileInfo, so callers never share the cached instance or its
        ''' cached attributes.
        ''' </summary>
        Property ValorEntradaNombreFicheroFI As FileInfo
            Get
                If campoNombreFicheroFI Is Nothing Then
                    Return Nothing
                Else
                    Return New FileInfo(campoNombreFicheroFI.FullName)
                End If
            End Get
            Set(value As FileInfo)
                If value Is Nothing Then
                    Me.campoNombreFicheroFI = value
                Else
                    If campoNombreFicheroFI Is Nothing Then
                        campoNombreFicheroFI = New FileInfo(value.FullName)
                    Else
                        ' This comparison is ordinal and case-sensitive. For example, "C:\a.json"
                        ' and "c:\A.json" count as different and replace the cached FileInfo,
                        ' while equal paths keep it.
                        If Not String.Equals(campoNombreFicheroFI.FullName,
                                             value.FullName) Then
                            campoNombreFicheroFI = New FileInfo(value.FullName)
                        End If
                    End If

                End If

            End Set
        End Property

        ''' <summary>
        ''' Type del objeto que se va a deserializar
        ''' </summary>
        ''' <returns></returns>
        Public Property ValorEntradaTypeObjetoQueSeDeserializa As Type

        ''' <summary>
        ''' Valor de salida del objeto deserializado
        ''' </summary>
        ''' <returns></returns>
        Public Property ValorSalidaObjetoQueSeDeserializa As Object

        ''' <summary>
        ''' Cadena de carácteres codificados en Json que se lee del fichero
        ''' para la deserialización
        ''' </summary>
        ''' <returns></returns>
        Public Property ValorSalidaCadenaJson As String
            Get
                Return campoValorSalidaCadenaJson
            End Get
            Private Set(value As String)
                campoValorSalidaCadenaJson = value
            End Set
        End Property
        Private campoValorSalidaCadenaJson As String

        ''' <summary>
        ''' Definicion de las opciones de serializacion
        ''' </summary>
        Private CampoOpcionesDeSerializacion As JsonSerializerOptions

        ''' <summary>
        ''' Constructor por defecto
        ''' </summary>
        Public Sub New()

            ValorEntradaNombreFicheroFI = Nothing
            ValorSalidaObjetoQueSeDeserializa = Nothing
            ValorSalidaCadenaJson = String.Empty
            ' With CamelCase, JSON names are expected in camelCase. A property Name binds from
            ' "name", not from "Name", because case-insensitive matching is not enabled.
            ' WriteIndented has no effect on reading.
            CampoOpcionesDeSerializacion = New JsonSerializerOptions With {
                .PropertyNamingPolicy = JsonNamingPolicy.CamelCase,
                .WriteIndented = True
            }

        End Sub

        ''' <summary>
        ''' Constructor que recibe los parámetros 
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Nombre del fichero que se va a crear</param>
        ''' <param name="paramObjetoQueSeSerializa">Objeto que se serializa</param>
        Public Sub New(paramNombreFicheroFileInfo As FileInfo,
                       paramObjetoQueSeSerializa As Object)
            Me.New
            ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
            ' The object passed here is not a deserialization target. It only fixes the type that
            ' DeserializaJson will accept.
            ValorSalidaObjetoQueSeDeserializa = paramObjetoQueSeSerializa
        End Sub

        ''' <summary>
        ''' Demos este constructor como STATIC ya que nos proporciona
        ''' una forma directa de crear el contructo 
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As DeserializaJson2024GALVAREL

            Return New DeserializaJson2024GALVAREL

        End Function

        Public Function DeserializaJson(paramNombreFicheroFileInfo As FileInfo,
                                        paramTypeObjetoQueSeDeserializa As Type) As Object

            Try

                'Antes de hacer nada realizamos dos controles de seguridad
                '1. Que el parámetro NombreFicheroFI NO llegue con un valor a NOTHING
                '2. Que el parámetro TYPE del objeto no contenga un valor nulo
                '   es decir Nothing
                If paramNombreFicheroFileInfo Is Nothing Then

                    Throw New ArgumentNullException(paramName:=NameOf(paramNombreFicheroFileInfo),
                                                     message:="[Control parámetros] El valor del fichero donde se graban los datos tiene un valor NULL ")

                End If

                If paramTypeObjetoQueSeDeserializa Is Nothing Then

                    Throw New ArgumentNullException(paramName:=NameOf(paramTypeObjetoQueSeDeserializa),
                                                     message:="[Control parámetros] El TYPE del objeto que se deserializa tiene un valor NULL")

                End If

                '3. Vamos a utilizar el objeto previo de MODO REFLECTION CLR para comprobar que los
                '   dos tipos de objetos CORRESPONDES EFECTIVAMENTE A LA MISMA CLASE u objeto

                If ValorSalidaObjetoQueSeDeserializa IsNot Nothing Then
                    ' Any previous output, from the constructor or an earlier call, must have
                    ' exactly the requested type. Type equality ignores inheritance, so a derived
                    ' type fails. A second call on the same instance with another type therefore
                    ' throws.
                    If Not Object.Equals(ValorSalidaObjetoQueSeDeserializa.GetType, paramTypeObjetoQueSeDeserializa) Then

                        '4. Si los tipos previos NO CORRESPONDEN
                        '   La opción por defecto es TIRAR UNA EXCEPTIÓN
                        '   Son dos classes distintas. Dos tipos distintos de datos
                        Dim miMessageException As String
                        Using miSW As New StringWriter
                            miSW.WriteLine("Los tipos de valores de los objetos no coinciden")
                            miSW.WriteLine("El Objeto que se deserializa tiene un tipo.: [{0}]",
                                           ValorSalidaObjetoQueSeDeserializa.GetType.ToString)
                            miSW.WriteLine("La declaración TYPE para deserializar es...: [{0}]",
                                           paramTypeObjetoQueSeDeserializa.ToString)
                            miSW.WriteLine("Problema - Algo has hecho mal. Tiene que ser el mimo tipo porque es el mismo objeto")
                            miSW.Flush()
                            miMessageException = miSW.ToString
                        End Using

                        Throw New ArgumentException(miMessageException)

                    End If
                End If

                '4. Leemos el fichero de entrada y nos posicionamos en la cadena de serialización JSOn

                Using miFileLoadTxtCqrs2024 As New FileLoadTxtGalvarel2024

                    miFileLoadTxtCqrs2024.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo

                    miFileLoadTxtCqrs2024.ExecuteTrabajo()

                    ' The text is kept on the instance even if parsing below fails, so the
                    ' exception can report it.
                    ValorSalidaCadenaJson = miFileLoadTxtCqrs2024.ValorSalidaTextoLeidoDelFichero

                End Using

                ' The JSON literal null gives Nothing. Empty or malformed text throws
                ' JsonException, which ends in the catch below.
                ValorSalidaObjetoQueSeDeserializa = System.Text.Json.JsonSerializer.Deserialize(ValorSalidaCadenaJson,
                                                               paramTypeObjetoQueSeDeserializa,
                                                               Me.CampoOpcionesDeSerializacion)

                ' The inputs are stored only after a successful read. On failure, the exception
                ' reports the file and type as they stood before this call.
                ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo

                ValorEntradaTypeObjetoQueSeDeserializa = paramTypeObjetoQueSeDeserializa

                'Lo devuelve igual que el método TryDeserialice como FUNCION
                Return ValorSalidaObjetoQueSeDeserializa

            Catch ex As Exception

                '(1) Cremos el objeto Exception
                Dim miDeserializacionException As New SerializaJson2024Exception(
                          SerializaJson2024Exception.TipoExceptionE.Deserializacion,
                          ValorEntradaNombreFicheroFI,
                          ValorSalidaObjetoQueSeDeserializa,
                          ValorEntradaTypeObjetoQueSeDeserializa,
                          Me.CampoOpcionesDeSerializacion,
                          ValorSalidaCadenaJson,
                          "Error no previsto",
                          ex)

                '(2) Grabamos el LOG

                Using miLog2020 As New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    miLog2020.WriteEntryError(miDeserializacionException.Message,
                                            "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_10_Util_IO\Json\DeserializaJson2024GALVAREL.vb")
                End Using


                '(3) Tiramos la Exception
                Throw miDeserializacionException

            End Try

        End Function


#Region "Implementacion de un command GALVAREL"

        Public Event CanExecuteChanged As EventHandler

        ''' <summary>
        ''' Starts as True, so the first CanExecute that returns False raises CanExecuteChanged.
        ''' Repeated equal results raise nothing.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Verifica que no tengo ningún parámetro fuera de sitio
        ''' </summary>
        ''' <returns></returns>
        Public Function CanExecute() As Boolean
            Dim respuesta = True

            ' Only the file is checked. A Nothing type still passes here and fails later in
            ' DeserializaJson.
            If ValorEntradaNombreFicheroFI Is Nothing Then
                respuesta = False
            End If

            If Not Object.Equals(campoCanExecuteAnterior, respuesta) Then
                campoCanExecuteAnterior = respuesta
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return respuesta
        End Function

        ''' <summary>
        ''' Ejecuta el proceso de grabar en el objeto
        ''' </summary>
        Public Sub ExecuteTrabajo()

            ' Runs on a task and blocks until it finishes. The result is left in
            ' ValorSalidaObjetoQueSeDeserializa, and failures arrive wrapped in an
            ' AggregateException.
            Dim execute As New Threading.Tasks.Task(Sub()
                                        DeserializaJson(ValorEntradaNombreFicheroFI,
                                       ValorEntradaTypeObjetoQueSeDeserializa)
                                    End Sub)
            execute.Start()
            execute.Wait()

        End Sub

#End Region


#Region "Dispose"

        ''' <summary>
        ''' Para detectar las llamadas redundantes
        ''' </summary>
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            ' The flag is set only when called with True. A call with False leaves the object
            ' marked as not disposed.
            If Not campoDisposedValue Then
                If paramQuienMeLLama Then

                    'Indico que ya estoy disposed
                    campoDisposedValue = True

                    'Vamos liberando el contenido de nuestras variables
                    If campoNombreFicheroFI IsNot Nothing Then
                        campoNombreFicheroFI = Nothing
                    End If

                    If ValorEntradaTypeObjetoQueSeDeserializa IsNot Nothing Then
                        ValorEntradaTypeObjetoQueSeDeserializa = Nothing
                    End If

                    If ValorSalidaObjetoQueSeDeserializa IsNot Nothing Then
                        ValorSalidaObjetoQueSeDeserializa = Nothing
                    End If

                    If CampoOpcionesDeSerializacion IsNot Nothing Then
                        CampoOpcionesDeSerializacion = Nothing
                    End If

                    'Ponemos la cadena de carácteres en valor NOTHING
                    ValorSalidaCadenaJson = Nothing

                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el elemento Dispose(paramQuienMeLLama As Boolean)
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class

End Namespace
