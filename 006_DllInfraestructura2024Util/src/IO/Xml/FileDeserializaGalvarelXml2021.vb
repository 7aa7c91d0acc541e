#Region "Imports"

Imports System.IO
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.NomFic

#End Region
Namespace IO.Xml

    ''' <summary>
    ''' Loads the XML file named by the inherited NombreFicheroFileInfo and rebuilds an object of
    ''' the same runtime type as ObjetoQueSeDeserializa, replacing that object with the result.
    ''' CanExecute checks the inputs and ExecuteTrabajo performs the load.
    ''' </summary>
    Public Class FileDeserializaGalvarelXml2021 : Inherits NombreDeFichero2020 : Implements ICommandSencilla

        ''' <summary>
        ''' Raised synchronously on the calling thread at the end of a successful Load, after
        ''' ObjetoQueSeDeserializa and CadenaXml have been updated. Load does not raise it when
        ''' reading or deserializing throws.
        ''' </summary>
        Public Event TareaFinalizada As EventHandler(Of EventArgs)

        Protected Sub OnTareaFinalizada(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent TareaFinalizada(sender, e)
        End Sub
        Protected Sub OnTareaFinalizada()
            RaiseEvent TareaFinalizada(Me, New EventArgs)
        End Sub


#Region "Propiedades Automáticas"

        ''' <summary>
        ''' The same encoding is used to read the file text and to turn that text back into bytes
        ''' for the serializer.
        ''' </summary>
        Public Property Codificacion As System.Text.Encoding = System.Text.Encoding.UTF8

#End Region


#Region "Propiedades del Objeto que se va a Serializar-Deserializar"
        'Obleto que se va a guardo o carga de disco
        Private campoObjetoQueSeDeserializa As Object = Nothing

        ''' <summary>
        ''' Before a load this holds an instance whose runtime type picks the serializer. After a
        ''' load it holds the newly deserialized object. The setter is private, so only the
        ''' constructors, Load and Dispose change it.
        ''' </summary>
        Public Property ObjetoQueSeDeserializa As Object
            Get
                Return campoObjetoQueSeDeserializa
            End Get
            Private Set(value As Object)
                campoObjetoQueSeDeserializa = value
            End Set
        End Property

        'Forma temporal de rapida para acceder a la Cadena Xml leida desde el dispositivo fisico.
        Private campoCadenaXml As String

        ''' <summary>
        ''' Holds the raw text of the last file read; Nothing until the first Load.
        ''' </summary>
        Public ReadOnly Property CadenaXml As String
            Get
                Return campoCadenaXml
            End Get
        End Property

#End Region

#Region "Constructores"


        ''' <summary>
        ''' Leaves ObjetoQueSeDeserializa as Nothing, so CanExecute returns False for an instance
        ''' made this way or through CreateNew. The private setter gives outside code no way to
        ''' supply the object later.
        ''' </summary>
        Protected Sub New()
            ObjetoQueSeDeserializa = Nothing
        End Sub

        Public Shared Function CreateNew() As FileDeserializaGalvarelXml2021

            Return New FileDeserializaGalvarelXml2021()

        End Function

        ''' <summary>
        ''' paramObjetoQueSeDeserializa must be an instance of the type to load, not Nothing; only
        ''' its type is used.
        ''' </summary>
        Public Sub New(paramNombreFicheroFileInfo As FileInfo, ByVal paramObjetoQueSeDeserializa As Object)

            MyBase.New(paramNombreFicheroFileInfo)

            Me.ObjetoQueSeDeserializa = paramObjetoQueSeDeserializa

        End Sub

        Public Sub New(ByVal paramObjNombreFichero As NombreDeFichero2020, ByVal paramObjetoQueSeDeserializa As Object)

            MyBase.New(paramObjNombreFichero)

            Me.ObjetoQueSeDeserializa = paramObjetoQueSeDeserializa
        End Sub

#End Region

        ''' <summary>
        ''' Steps run in this order: the file is read into CadenaXml, the text is deserialized, then
        ''' TareaFinalizada is raised. If reading or deserializing throws, the exception propagates,
        ''' the event is not raised and ObjetoQueSeDeserializa keeps its previous value. CadenaXml
        ''' may already hold the new text when only deserializing fails. ObjetoQueSeDeserializa must
        ''' not be Nothing here, since its type selects the serializer.
        ''' </summary>
        Private Function Load() As Object

            'Cargamos el Fichero syystema y leemos del disco su contenido 
            'que se supone es una Cadena Xml
            campoCadenaXml = LeeDelFicheroUnaCadenaXml(Me.NombreFicheroFileInfo, Me.Codificacion)

            'Si todo ha ido bien hemos leido una cadena Xml desde el disco, 
            'ahora la pasamos ha un objeto 
            Me.ObjetoQueSeDeserializa = DeseriazaUnaCadenaXml(campoCadenaXml, Me.ObjetoQueSeDeserializa, Me.Codificacion)

            'Informamos de que la tarea ha Terminado
            OnTareaFinalizada()

            Return Me.ObjetoQueSeDeserializa
        End Function

        ''' <summary>
        ''' Reads the whole file as text in the given encoding. The reader object is disposed before
        ''' the text is returned.
        ''' </summary>
        Private Shared Function LeeDelFicheroUnaCadenaXml(ByVal paramNombreFicheroFileInfo As FileInfo, paramCodificacion As Encoding) As String

            Try
                Dim textoLeido As String

                Using FicheroCargareAdo As New FileLoadTxtGalvarel2024 'No necesita saber si es de entrada o salida

                    FicheroCargareAdo.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                    FicheroCargareAdo.Codificacion = paramCodificacion
                    FicheroCargareAdo.ExecuteTrabajo()
                    textoLeido = FicheroCargareAdo.ValorSalidaTextoLeidoDelFichero

                End Using
                Return textoLeido

            Catch excep As Exception

                Throw
            End Try
        End Function

        ''' <summary>
        ''' The passed object only supplies a runtime type. Its field values are not read, and a new
        ''' instance built from the XML is returned. Because GetType is used, an instance of a
        ''' derived class selects a serializer, and a root element name, for that derived class.
        ''' </summary>
        Private Shared Function DeseriazaUnaCadenaXml(ByVal paramCadenaXml As String, ByVal paramObjetoQueSeDeserializa As Object, ByVal paramCodificacion As Encoding) As Object
            ' GetBytes adds no byte-order mark, so the XML reader must recognise the encoding from
            ' the bytes themselves and any encoding named in the XML declaration. Codificacion has
            ' to agree with that declaration. If Deserialize returns Nothing, Load stores Nothing
            ' in ObjetoQueSeDeserializa, and a later Load then has no type to build a serializer
            ' from.
            Dim ObjetoCreadoDeserializar As Object

            'Creamos un seriaizador para el tipo muy concreto de Class.

            Dim Mybuf() As Byte = paramCodificacion.GetBytes(paramCadenaXml)

            'Creamos un espacio de memoria  para guardar o cargar la cadena XML
            Using Ms As MemoryStream = New MemoryStream

                'Grabamos en el buzon la cadena 
                Ms.Write(Mybuf, 0, Mybuf.Length)

                '  Creamos un serializador 
                Dim deserealizerDisco As XmlSerializer = New XmlSerializer(paramObjetoQueSeDeserializa.GetType)

                ' The handlers are attached before Deserialize runs, so unknown elements and
                ' attributes are reported instead of stopping the load. The known members are
                ' still filled in. The stream is then rewound, because Write leaves the position
                ' at the end and Deserialize would otherwise find no data.
                AddHandler deserealizerDisco.UnknownNode, New XmlNodeEventHandler(AddressOf Deserializador_NodoDesconocido)
                AddHandler deserealizerDisco.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Deserializador_AtributoDesconocido)

                'Nos situamos al principio de la secuencia, dado que la escritura
                'lleva al final de la secuencia.
                Ms.Seek(0, SeekOrigin.[Begin])

                'lo deserializamos
                ObjetoCreadoDeserializar = deserealizerDisco.Deserialize(Ms)
            End Using 'para que libere espacio de memoria
            '-----------------------------------------
            Return ObjetoCreadoDeserializar
        End Function

        ''' <summary>
        ''' This reads straight from the file stream, so the XML reader takes the encoding from the
        ''' file's byte-order mark or declaration. paramCodificacion is only checked for Nothing and
        ''' shown in error messages. All three arguments are checked before the file is opened.
        ''' FileShare.Read lets other readers open the file while it is held, but not writers.
        ''' </summary>
        Private Shared Function ExecuteLoadFile(ByVal paramNombreFicheroFileInfo As FileInfo, ByVal paramObjetoQueSeDeserializa As Object, ByVal paramCodificacion As Encoding) As Object
            'Comprobamos que NO hay ningún valor Null que no pueda tener
            AuxArgumentNullException(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion)

            ' Catch order matters here. FileNotFoundException, DirectoryNotFoundException and
            ' PathTooLongException derive from IOException, ArgumentOutOfRangeException derives
            ' from ArgumentException, and ObjectDisposedException derives from
            ' InvalidOperationException. Each of these must stay above the catch for its base
            ' type, or it would never be reached. Every catch rethrows the same exception type
            ' with the original as InnerException, so callers can still filter by type.
            Try
                Dim ObjetoCreadoDeserializar As Object

                'Creamos un seriaizador para el tipo muy concreto de Class.
                Using fileStream = New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.Read)

                    '  Creamos un serializador 
                    Dim deserealizerDisco As XmlSerializer = New System.Xml.Serialization.XmlSerializer(paramObjetoQueSeDeserializa.GetType)

                    AddHandler deserealizerDisco.UnknownNode, New XmlNodeEventHandler(AddressOf Deserializador_NodoDesconocido)
                    AddHandler deserealizerDisco.UnknownAttribute, New XmlAttributeEventHandler(AddressOf Deserializador_AtributoDesconocido)

                    'lo deserializamos
                    ObjetoCreadoDeserializar = deserealizerDisco.Deserialize(fileStream)

                End Using
                Return ObjetoCreadoDeserializar
            Catch ex As System.ArgumentOutOfRangeException
                'bufferSize es un valor negativo o es cero.
                'o bien mode, access o share contienen un valor no válido.


                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("ArgumentOutOfRangeException")
                    swExcep.WriteLine("[bufferSize] es un valor negativo o es cero.")
                    swExcep.WriteLine("o bien [mode], [access] o [share] contienen un valor no válido.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                ' The (String, Exception) constructor takes the message first, so the assembled
                ' text becomes Message and ParamName stays empty.
                Throw New ArgumentOutOfRangeException(TextoExcepcion, ex)

            Catch ex As ArgumentException

                '* path es una cadena vacía (""), solo contiene espacios en blanco o uno o más caracteres no válidos.
                'o bien
                'path hace referencia a un dispositivo que no es un archivo, como "con:", "com1:", "lpt1:", etc.en un entorno NTFS.

                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("ArgumentException")
                    swExcep.WriteLine("Path es una cadena vacía (Empty), solo contiene espacios en blanco o uno o más caracteres no válidos.")
                    swExcep.WriteLine("o bien path hace referencia a un dispositivo que no es un archivo, como [con:], [com1:], [lpt1:], etc.en un entorno NTFS.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New ArgumentException(TextoExcepcion, ex)

            Catch ex As DirectoryNotFoundException
                'La ruta de acceso especificada no es válida (por ejemplo, está en una unidad no asignada).
                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.IO.DirectoryNotFoundException")
                    swExcep.WriteLine("La ruta de acceso especificada no es válida (por ejemplo, está en una unidad no asignada).")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New DirectoryNotFoundException(TextoExcepcion, ex)

            Catch ex As PathTooLongException
                'La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema.
                '  For example, on Windows-based platforms, paths must be less than 248 characters,
                '  and file names must be less than 260 characters.

                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.IO.PathTooLongException")
                    swExcep.WriteLine("La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New PathTooLongException(TextoExcepcion, ex)

            Catch ex As FileNotFoundException

                ' FileNotFoundException
                'No se encuentra el archivo.
                'como cuando mode es FileMode.Truncate o FileMode.Open, y el archivo especificado por path no existe.
                'El archivo ya debe existir en estos modos.

                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("FileNotFoundException.")
                    swExcep.WriteLine("No se encuentra el archivo.")
                    swExcep.WriteLine("como cuando mode es FileMode.Truncate o FileMode.Open, y el archivo especificado por path no existe.")
                    swExcep.WriteLine("El archivo ya debe existir en estos modos.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New FileNotFoundException(TextoExcepcion, ex)

            Catch ex As IOException

                'Se ha producido un Error de E/S, como cuando se especifica FileMode.CreateNew cuando el archivo especificado por path ya existe.
                'o bien, El sistema dispone de Windows 98 o Windows 98 Second Edition y share está establecido en FileShare.Delete.
                'o bien, Se ha cerrado la secuencia.
                'o bien, path incluye una sintaxis no correcta o no válida para el nombre de archivo, el nombre de directorio o la etiqueta de volumen.

                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.IO.IOException")
                    swExcep.WriteLine("Se ha producido un Error de E/S, como cuando se especifica FileMode.CreateNew cuando el archivo especificado por path ya existe.")
                    swExcep.WriteLine("o bien, El sistema dispone de Windows 98 o Windows 98 Second Edition y share está establecido en FileShare.Delete.")
                    swExcep.WriteLine("o bien, Se ha cerrado la secuencia.")
                    swExcep.WriteLine("o bien, Path incluye una sintaxis no correcta o no válida para el nombre de archivo, el nombre de directorio o la etiqueta de volumen.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New IOException(TextoExcepcion, ex)

            Catch ex As SecurityException
                'El llamador no dispone del permiso requerido.
                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.Security.SecurityException")
                    swExcep.WriteLine("El llamador no dispone del permiso requerido.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New SecurityException(TextoExcepcion, ex)

            Catch ex As UnauthorizedAccessException
                'System.UnauthorizedAccessException
                'Acceso denegado.
                'El sistema operativo no permite el objeto access solicitado para el objeto path especificado, 
                'como cuando access es Write o ReadWrite y el archivo o directorio está establecido para el acceso de solo lectura.

                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine(" System.UnauthorizedAccessException")
                    swExcep.WriteLine(" Acceso denegado.")
                    swExcep.WriteLine(" El sistema operativo no permite el objeto access solicitado para el objeto path especificado,")
                    swExcep.WriteLine(" como cuando access es Write o ReadWrite y el archivo o directorio está establecido para el acceso de solo lectura.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New UnauthorizedAccessException(TextoExcepcion, ex)

            Catch ex As ObjectDisposedException
                ' Se desecha el sistema de escritura de secuencias
                ' Se produce una excepción ObjectDisposedException cuando se intenta obtener acceso a un miembro de 
                'un objeto que implementa la interfaz IDisposable y ese objeto se ha eliminado . 
                'Ha llamado al método de Dispose un objeto y está intentando obtener acceso a un miembro de instancia que obtiene o establece el estado del objeto. 
                'Ha llamado al método de Close un objeto y está intentando obtener acceso a un miembro de instancia que obtiene o establece el estado del objeto. 
                'A menudo, Close el método proporciona la implementación pública IDisposable.Dispose de un tipo del método. 
                'Ha llamado varias veces al método Dispose de un objeto. Normalmente, esto no produce una excepción. 
                'Sin embargo, en función de la implementación IDisposable.Disposede un tipo, es posible que no permita varias llamadas a Dispose 

                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.ObjectDisposedException")
                    swExcep.WriteLine("Se desecha el sistema de escritura de secuencias ")
                    swExcep.WriteLine("Se produce una excepción [ObjectDisposedException] cuando se intenta obtener acceso a un miembro de")
                    swExcep.WriteLine("un objeto que implementa la interfaz IDisposable y ese objeto se ha eliminado")
                    swExcep.WriteLine("Ha llamado al método de Dispose un objeto y está intentando obtener acceso a un miembro de instancia que obtiene o establece el estado del objeto.")
                    swExcep.WriteLine("Ha llamado al método de Close un objeto y está intentando obtener acceso a un miembro de instancia que obtiene o establece el estado del objeto.")
                    swExcep.WriteLine("A menudo, Close el método proporciona la implementación pública IDisposable.Dispose de un tipo del método.")
                    swExcep.WriteLine("Ha llamado varias veces al método Dispose de un objeto. Normalmente, esto no produce una excepción.")
                    swExcep.WriteLine("Sin embargo, en función de la implementación IDisposable.Disposede un tipo, es posible que no permita varias llamadas a Dispose")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New ObjectDisposedException(TextoExcepcion, ex)


            Catch ex As SerializationException

                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.Runtime.Serialization.SerializationException")
                    swExcep.WriteLine("Falla el proceso de Serialización.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New SerializationException(TextoExcepcion, ex)

            Catch ex As InvalidOperationException

                'System.InvalidOperationException
                'El escritor de secuencias está actualmente en uso por una operación de escritura anterior.


                Dim ExceptionMsg As String
                ' XmlSerializer.Deserialize reports malformed XML, and content that does not fit
                ' the type, as InvalidOperationException, so those failures end here. The position
                ' and cause are in ex and its own InnerException.
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.InvalidOperationException")
                    swExcep.WriteLine("El escritor de secuencias está actualmente en uso por una operación de escritura anterior.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New InvalidOperationException(TextoExcepcion, ex)

            Catch ex As NotSupportedException
                'System.NotSupportedException
                'path hace referencia a un dispositivo que no es un archivo, 
                'como con:, com1:, lpt1:, etc.en un entorno distinto de NTFS.

                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.NotSupportedException")
                    swExcep.WriteLine("Path hace referencia a un dispositivo que no es un archivo, como [con:], [com1:], [lpt1:], etc.en un entorno distinto de NTFS.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New NotSupportedException(TextoExcepcion, ex)

            Catch ex As Exception

                ' Any other failure is wrapped as a plain Exception, so its original type survives
                ' only as InnerException.
                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("system.Exception")
                    swExcep.WriteLine("Error no previsto")
                    swExcep.WriteLine("Falla el proceso de serialización Xml de un objeto en un fichero del disco.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using
                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, ex, ExceptionMsg)
                Throw New Exception(TextoExcepcion, ex)
            End Try
        End Function

        'Declaramos los métodos que VA a gestionar los siguientes evento
        Private Shared Sub Deserializador_NodoDesconocido(ByVal sender As Object, ByVal e As XmlNodeEventArgs)
            ' Unknown elements are written to the console and skipped, and deserialization
            ' continues. e.Text holds the node's text.
            Console.WriteLine("Nodo Desconocido:" + e.Name + vbTab + e.Text)
        End Sub
        Private Shared Sub Deserializador_AtributoDesconocido(ByVal sender As Object, ByVal e As XmlAttributeEventArgs)
            Dim attr As XmlAttribute = e.Attr
            Console.WriteLine("Atributo Desconocido: " + attr.Name + "='" + attr.Value + "'")
        End Sub
        ''' <summary>
        ''' Throws when any of the three arguments is Nothing. The message lists the state of each
        ''' one, so the missing one can be identified. No exception exists yet at this point, hence
        ''' Nothing is passed for it.
        ''' </summary>
        Private Shared Sub AuxArgumentNullException(ByVal paramNombreFicheroFileInfo As FileInfo, ByVal paramObjetoQueSeDeserializa As Object, ByVal paramCodificacion As Encoding)

            If paramNombreFicheroFileInfo Is Nothing OrElse
               paramObjetoQueSeDeserializa Is Nothing OrElse
               paramCodificacion Is Nothing Then
                Dim ExceptionMsg As String
                Using swExcep = New StringWriter
                    swExcep.WriteLine("")
                    swExcep.WriteLine("System.ArgumentNullException")
                    swExcep.WriteLine("Un objeto necesario para el trabajo, tiene un valor Null que no debe tener.")
                    swExcep.Flush()
                    ExceptionMsg = swExcep.ToString
                End Using

                Dim TextoExcepcion As String = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeDeserializa, paramCodificacion, Nothing, ExceptionMsg)
                Throw New ArgumentNullException(TextoExcepcion)
            End If
        End Sub
        ''' <summary>
        ''' Builds the multi-line text used by every wrapped exception. Each argument may be Nothing
        ''' and is then described rather than dereferenced, which lets the null check call this too.
        ''' The original stack trace is not copied; it stays on the inner exception.
        ''' </summary>
        Private Shared Function AuxMontarTextoExcepcion(paramNombreFicheroFileInfo As FileInfo, paramObjetoQueSeSerializa As Object, ParamCodificacion As Encoding, paramExcepcion As Exception, paramMensajeAuxiliar As String) As String
            Dim TextoExcepcion As String = String.Empty

            Using swExcep = New StringWriter
                swExcep.Write("ERROR EN:")
                ' GetCurrentMethod here returns AuxMontarTextoExcepcion itself. These lines
                ' therefore give this class's module file name and class name, not those of the
                ' method where the failure happened.
                swExcep.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod().Module.Name) 'Ensamblado
                swExcep.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                swExcep.Write(">{0}", "Save")
                swExcep.WriteLine(".")
                swExcep.WriteLine("Problema detectado: ")
                swExcep.WriteLine("Falla el proceso de Deserialización (Xml).")
                swExcep.WriteLine("Valores de las variables importantes:")

                If paramNombreFicheroFileInfo Is Nothing Then
                    swExcep.WriteLine("El Objeto [FileInfo] con el nombre del fichero tiene un valor Null. ")
                    swExcep.WriteLine("No es un nombre de fichero valido ")
                Else
                    ' For a file datos\config.xml this writes [config.xml] here, and the next line
                    ' writes the full folder path ending in datos.
                    swExcep.WriteLine("Nombre de fichero : [{0}] ", paramNombreFicheroFileInfo.Name)
                    swExcep.WriteLine("Ruta  del fichero : [{0}] ", paramNombreFicheroFileInfo.DirectoryName)
                End If
                If paramObjetoQueSeSerializa Is Nothing Then
                    swExcep.WriteLine("El [objeto] que se va a serializar tiene un valor Null.")
                Else
                    swExcep.WriteLine("Objeto [Type]     : [{0}] ", paramObjetoQueSeSerializa.GetType)
                End If

                If ParamCodificacion Is Nothing Then
                    swExcep.WriteLine("El Objeto [Codificación] tiene un valor NULL. ")
                Else
                    ' Encoding does not override ToString, so this prints the encoding object's
                    ' type name rather than a name such as utf-8.
                    swExcep.WriteLine("Codificación      : [{0}] ", ParamCodificacion.ToString)
                End If

                If Not String.IsNullOrWhiteSpace(paramMensajeAuxiliar) Then
                    swExcep.WriteLine(paramMensajeAuxiliar)
                End If
                If paramExcepcion IsNot Nothing Then
                    swExcep.WriteLine("Mensaje de error del sistema:")
                    swExcep.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    swExcep.WriteLine("Message: [{0}]", paramExcepcion.Message)
                End If
                swExcep.WriteLine("La operación de deserialización Xml no puede realizarse ")
                swExcep.WriteLine(" /Eof")
                swExcep.Flush()
                TextoExcepcion = swExcep.ToString

            End Using
            Return TextoExcepcion
        End Function

#Region "Implementación de la Interface CanExecuteChanged"

        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Returns False while the file, the target object or the encoding is Nothing.
        ''' CanExecuteChanged is raised only from here, and only when the result differs from the
        ''' previous call. The stored value starts as True, so the first call on an incomplete
        ''' instance raises it once with False. Changing the properties alone raises nothing until
        ''' CanExecute is called again.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            Dim auxCanExecute As Boolean

            If NombreFicheroFileInfo Is Nothing OrElse
            ObjetoQueSeDeserializa Is Nothing OrElse
            Codificacion Is Nothing Then

                auxCanExecute = False

            Else
                auxCanExecute = True

            End If

            'Vemos si el valor ha cambiado respecto al valor 'CanExecute()' proporcionó la última vez
            If Not Object.Equals(campoCanExecuteAnterior, auxCanExecute) Then
                campoCanExecuteAnterior = auxCanExecute
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If
            Return auxCanExecute

        End Function

#End Region

#Region "Implementación de la Interface ExecuteTrabajo()"


        ''' <summary>
        ''' Runs the load without consulting CanExecute. The result is read from
        ''' ObjetoQueSeDeserializa afterwards.
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

            Load()

        End Sub

#End Region

        ''' <summary>
        ''' Only references are cleared; neither the encoding nor the target object is disposed.
        ''' Afterwards Codificacion is Nothing, so CanExecute returns False. The IsDisposed check
        ''' skips the work on repeated calls once the base class has set it.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            'Si no dispused ya...entonces
            If Not IsDisposed Then

                If paramQuienMeLLama Then

                    'eliminamos referencias a los objetos gestinados, pero revisados-modificados 
                    'por esta propia clase.

                    If Codificacion IsNot Nothing Then
                        Codificacion = Nothing
                    End If


                    If ObjetoQueSeDeserializa IsNot Nothing Then
                        ObjetoQueSeDeserializa = Nothing
                    End If

                End If

                '* Llamamos al padre para que libere sus recursos '*
                MyBase.Dispose(True)

            End If

        End Sub

    End Class
End Namespace
