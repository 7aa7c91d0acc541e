Imports System.IO
Imports System.Reflection
Imports System.Globalization
Namespace Net.Mime
''' <summary>
''' <para>
''' Utilidades para trabajar con los tipos mime de Internet.
''' </para>
''' <para>
''' Los tipos mime son los que en la cabecera de un fichero
''' nos indican que extension va asociada:
''' </para>
''' <list type="bullet">
'''  <listheader>Por ejemplo:</listheader>
'''   <item><description>text/html -&gt; .html</description></item>
'''   <item><description>text/xml -&gt; .xml</description></item>
'''   <item><description>image/jpeg -&gt; .jpg y .jpeg</description></item>
'''   <item><description>image/png -&gt; .png</description></item>
''' </list>
''' <para>
''' El listado de mimeTypes  para archivo se ha tomado de:
''' <c>https://www.freeformatter.com/mime-types-list.html#mime-types-list-10</c>
''' en las extensiones en mayusculas hay que interpretar, para el archivo mimeTypes que
''' estan XML:XT = text/xml
''' </para>
''' <example>
''' <para>Este es el uso habitual (en un bloque "Using...End Using") que se
''' le puede dar a esta clase.
''' </para>
''' <code>
'''  Using miConvertidor As New InternetMimeType
'''                   Console.WriteLine("")
'''
'''                   Console.WriteLine("Buscar un tipo mime por una extension (propia o inventada):")
'''Console.WriteLine("")
'''
'''                  Dim miResultado As List(Of MimeTypeVO) = Nothing
'''                  Dim extension As String = Nothing
'''
'''                  extension = "mp3"
'''                  Console.Write("El Mime Type de [{0}] es: ", extension)
'''                  miResultado = miConvertidor.BuscarTiposMime(extension)
'''                  console.WriteLine("{0}", miConvertidor.MimeType)
'''
'''                  extension = "mpe"
'''                  Console.Write("El Mime Type de [{0}] es: ", extension)
'''                  miResultado = miConvertidor.BuscarTiposMime(extension)
'''                  console.WriteLine("{0}", miConvertidor.MimeType)
'''
'''                  extension = "CWK"
'''                  Console.Write("El Mime Type de [{0}] es: ", extension)
'''                  miResultado = miConvertidor.BuscarTiposMime(extension)
'''                  console.WriteLine("{0}", miConvertidor.MimeType)
'''
'''                  console.WriteLine("")
'''                  console.WriteLine("Obtener la extension que corresponde a un tipo Mime Conocido")
'''                  Console.WriteLine("")
'''
'''                  Dim cadenaMimeType As string = "text/xml"
'''                  Console.Write("La extension que le corresponde a [{0}] es: ", cadenaMimeType)
'''
'''                  miConvertidor.BuscarLasExtensionesDeUnValorMime(cadenaMimeType)
'''
'''                  console.WriteLine("{0}", miConvertidor.Extension)
'''
'''                  cadenaMimeType = "audio/mp3"
'''                  Console.Write("La extension que le corresponde a [{0}] es: ", cadenaMimeType)
'''
'''                  miConvertidor.BuscarLasExtensionesDeUnValorMime(cadenaMimeType)
'''
'''                  console.WriteLine("{0}", miConvertidor.Extension)
'''
'''                  cadenaMimeType = "application/vnd.wordperfect"
'''                  Console.Write("La extension que le corresponde a [{0}] es: ", cadenaMimeType)
'''
'''                  miConvertidor.BuscarLasExtensionesDeUnValorMime(cadenaMimeType)
'''
'''                  console.WriteLine("{0}", miConvertidor.Extension)
'''
'''                  console.WriteLine("")
'''                  Console.WriteLine("Obtener una pseudo cadena mime generada con la extension y la palabra file")
'''                  console.WriteLine("")
'''
'''                  extension = "miExt"
'''                  console.Write("la cadena mime [{0}] es: ", extension)
'''                  miResultado = miConvertidor.BuscarTipoMimeInventado (extension)
'''                  console.WriteLine("{0}", miResultado(0).CadenaMime)
'''
'''              End Using
'''
''' </code>
''' </example>
<Serializable()>
Public Class InternetMimeType
    Implements IDisposable

    ''' <summary>
    ''' This instance owns the collection, and it is disposed together with it.
    ''' </summary>
    Private ReadOnly campoColeccionDeTiposMime As New MimeTypeColeccion()
    Private campoListaConLosResultados As List(Of MimeTypeVO) = New List(Of MimeTypeVO)
    Private campoExtensionBuscada As String = Nothing

    '===[CAMPOS PARA MANEJAR LAS PROPIEDADES]===
    '******* PROPIEDADES GET DE SOLO LECTURA **********
    Public ReadOnly Property ListaMimeTypesEncontrados As List(Of MimeTypeVO)
        Get
            ' The field starts as an empty list and only becomes Nothing after Dispose or when a
            ' search result of Nothing is stored, so reading this after Dispose throws instead of
            ' returning stale data.
            If campoListaConLosResultados Is Nothing Then
                Dim mensaje As String = Nothing

                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("")
                    sw.Write("ERROR EN:")
                    ' Inside a property getter, GetCurrentMethod gives the accessor method, so the
                    ' message names the getter rather than just the property.
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine(".")
                    ' The local clock is converted to UTC so messages from different machines can
                    ' be compared.
                    sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine("La lista de objetos mime encontrada tiene un valor NULL. revisa el código")
                    sw.WriteLine("/Eof ")
                    sw.Flush()
                    mensaje = sw.ToString()
                End Using
                ' The property name is passed as the parameter name, and the formatted text
                ' becomes the exception message.
                Throw New ArgumentNullException(NameOf(ListaMimeTypesEncontrados), mensaje)
            End If
            Return campoListaConLosResultados
        End Get
    End Property

    Public ReadOnly Property Extension As String
        Get
            If campoListaConLosResultados Is Nothing Then
                Dim mensaje As String = Nothing

                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("")
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine(".")
                    sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine("La lista de objetos mime encontrada tiene un valor NULL. revisa el código")
                    sw.WriteLine("/Eof ")
                    sw.Flush()
                    mensaje = sw.ToString()
                End Using
                Throw New ArgumentNullException(NameOf(Extension), mensaje)
            End If

            ' An empty list means no match is held, which is reported as an empty string rather
            ' than an error.
            If campoListaConLosResultados.Count < 1 Then
                Return String.Empty
            End If

            ' Only the first result is reported. For a mime type with several extensions, such as
            ' image/jpeg with .jpg and .jpeg, the rest are only reachable through
            ' ListaMimeTypesEncontrados.
            Return campoListaConLosResultados(0).Extension

        End Get
    End Property
    Public ReadOnly Property MimeType As String
        Get
            If campoListaConLosResultados Is Nothing Then
                Dim mensaje As String = Nothing

                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("")
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine(".")
                    sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine("La lista de objetos mime encontrada tiene un valor NULL. revisa el código")
                    sw.WriteLine("/Eof ")
                    sw.Flush()
                    mensaje = sw.ToString()
                End Using
                Throw New ArgumentNullException(NameOf(MimeType), mensaje)
            End If

            If campoListaConLosResultados.Count < 1 Then
                Return String.Empty
            End If

            ' As with Extension, only the first match is reported, even when one extension maps to
            ' several mime strings.
            Return campoListaConLosResultados(0).CadenaMime

        End Get
    End Property

    '===[Constructores de la clase]===
    Sub New()
    End Sub

    ''' <summary>
    ''' Crea una instancia del objeto
    ''' </summary>
    ''' <returns>
    ''' Devuelve un objeto de este tipo creado "en vivo" .
    ''' Util si se va a usar dentro de un "bloque Using . End Using"
    ''' </returns>
    Public Shared Function CreateNew() As InternetMimeType
        ' This is the same as New; it exists so an instance can be created inline, for example at
        ' the head of a Using block.
        Return New InternetMimeType
    End Function

#Region "metodos para buscar tipos mime"

    ''' <summary>
    ''' <para>
    ''' El la lista existente, busca los tipos mime que le 
    ''' correspondan a las extensiones de archivo proporcionadas.
    ''' </para>
    ''' <para>
    ''' Hay extensiones de archivo que pueden tener varias cadenas mime asociadas 
    ''' (en la def. html, por ejemplo, se pueden asociar tipos mime de display).
    ''' </para>
    ''' </summary>
    ''' <param name="paramExtension">Extension de archivo por la que se busca la cadena mime correspondiente</param>
    ''' <returns>Lista de objetos de tipo MimeTypeVO con los resultados</returns>

    Friend Function BuscarTiposMime(paramExtension As String) As List(Of MimeTypeVO)
        Dim miListaBusqueda As List(Of MimeTypeVO)
        'comprobar que la cadena Extension es valida
        Try
            ' The cache comparison and the search both use the value returned by ControlExtension,
            ' not the raw argument.
            Dim extensionControlada As String = campoColeccionDeTiposMime.ControlExtension(paramExtension)

            'controlar que la busqueda actual sea distinta a la de la
            'propiedad Extension
            If String.Equals(extensionControlada, Me.Extension) AndAlso String.Equals(extensionControlada, campoExtensionBuscada) Then
                ' The held list is only reused when it came from an earlier search by this same
                ' extension; results of a search by mime string or of an invented type are
                ' queried again.
                Return campoListaConLosResultados
            End If

            'limpiar las variables resultados
            campoListaConLosResultados = New List(Of MimeTypeVO)

            'buscar
            miListaBusqueda = New List(Of MimeTypeVO)

            ' The field is replaced before the Nothing/empty check below, so after a failed search
            ' it holds that empty list (or Nothing) and the properties report no result.
            miListaBusqueda = campoColeccionDeTiposMime.BuscarTiposMime(extensionControlada)

            'Actualizar la variable global con los resultados
            campoListaConLosResultados = miListaBusqueda
            campoExtensionBuscada = extensionControlada

        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace; the exception reaches the
            ' caller unchanged.
            Throw
        End Try

        'Si tengo problemas con la busqueda, lanzo la alerta
        If miListaBusqueda Is Nothing OrElse
               miListaBusqueda.Count = 0 Then
            'Lanzo una excepcion personalizada

            Dim mensaje As String
            'seria una pena, pero hay que formatear el dichoso mensaje
            Dim ex3 As FormatException
            Using sw As New StringWriter()
                sw.WriteLine("")
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("La extension proporcionada [{0}]", paramExtension)
                sw.WriteLine(" no figura en el listado de extensiones disponibles,")
                sw.WriteLine(" y (por lo tanto), no se puede calcular el tipo Mime que le puede corresponder.")
                ' NameOf keeps the suggested method name in step with the real member if it is
                ' renamed.
                sw.WriteLine("Puedes usar la función [{0}] para obtener una", NameOf(BuscarTipoMimeInventado))
                sw.WriteLine("pseudo cadena mime generada con la extension y la palabra file.")
                sw.WriteLine("Por ejemplo: de un archivo con extension [.abc] devuelve la cadena mime [abc/file]")
                sw.WriteLine("/Eof")
                sw.Flush()
                mensaje = sw.ToString
            End Using
            ' The FormatException carries the same text and becomes the InnerException of the
            ' MimeTypeException thrown next.
            ex3 = New FormatException(mensaje)
            ' The TipoProblemaE value lets callers tell an unknown extension apart from an unknown
            ' mime string without parsing the message.
            Throw New MimeTypeException(mensaje, ex3, MimeTypeException.TipoProblemaE.ExtensionBuscadaNoExisteEnLaListaMime)

        End If

        'Si llego hasta aqui, es que todo fue bien, devuelvo la lista con los resultados
        Return miListaBusqueda

    End Function

    ''' <summary>
    ''' Devuelve la extension (o extensiones) asociada a un tipo mime.
    ''' Normalmente un tipo Mime esta asociado a una extension, pero hay
    ''' casos donde puede existir más de una extesion para el mismo tipo mime.
    ''' (por ejemplo, en tipo  <c>image/jpeg</c>) le estan asociados 
    ''' dos extensiones : <c>.jpg </c>o <c>.jpeg</c>)
    ''' <para>
    ''' Los resultados los encontraras en  la propiedad <c>ListaMimeTypesEncontrados</c>
    ''' o en la propiedad <c>Extension</c> de este objeto
    ''' </para>
    ''' </summary>
    ''' <param name="paramCadenaMimeType">Cadena mime de la que quieres la extension que le corresponde.</param>
    ''' <returns>
    ''' Lista de objetos de tipo MimeTypeVO donde encontraras los resultados
    ''' </returns>
    Public Function BuscarLasExtensionesDeUnValorMime(paramCadenaMimeType As String) As List(Of MimeTypeVO)
        'limpiar las variables resultados
        campoListaConLosResultados = New List(Of MimeTypeVO)
        campoExtensionBuscada = Nothing

        ' The field was cleared above, so if this search fails, the properties return empty
        ' strings instead of the previous result.
        Dim miListaBusqueda As List(Of MimeTypeVO)
        Try
            miListaBusqueda = New List(Of MimeTypeVO)
            miListaBusqueda = campoColeccionDeTiposMime.BuscarLasExtensionesDeUnValorMime(paramCadenaMimeType)
        Catch ex As Exception
            Throw
        End Try

        'Si tengo problemas con la busqueda, lanzo la alerta
        If miListaBusqueda Is Nothing OrElse
                   miListaBusqueda.Count = 0 Then
            'Lanzo una excepcion personalizada

            Dim mensaje As String
            'seria una pena, pero hay que formatear el dichoso mensaje
            Dim miFormatExcept As FormatException
            Using sw As New StringWriter()
                sw.WriteLine("")
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(".")
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("La cadena mime proporcionada [{0}]", paramCadenaMimeType)
                sw.WriteLine(" no figura en el listado de tipos mime disponibles,")
                sw.WriteLine(" y (por lo tanto), no se puede calcular la extension que le puede corresponder.")
                sw.WriteLine("/Eof")
                sw.Flush()
                mensaje = sw.ToString
            End Using
            miFormatExcept = New FormatException(mensaje)
            ' This uses CadenaMimeBuscadaNoExisteEnLaListaMime, so callers can tell it apart from
            ' the extension lookup failure.
            Throw New MimeTypeException(mensaje, miFormatExcept, MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNoExisteEnLaListaMime)
        End If

        'actualizar el campo con los resultados
        campoListaConLosResultados = miListaBusqueda
        'si llego hasta aqui, es que todo ha ido bien
        Return miListaBusqueda

    End Function


    ''' <summary>
    ''' Unlike the other searches, this one does not check for an empty or Nothing result; whatever
    ''' the collection returns is stored and returned as is.
    ''' </summary>
    Public Function BuscarTipoMimeInventado(paramExtension As String) As List(Of MimeTypeVO)
        'limpiar las variables resultados
        campoListaConLosResultados = New List(Of MimeTypeVO)
        campoExtensionBuscada = Nothing

        Dim miListaBusqueda As List(Of MimeTypeVO)
        Try
            miListaBusqueda = New List(Of MimeTypeVO)
            miListaBusqueda = campoColeccionDeTiposMime.BuscarTipoMimeInventado(paramExtension)
        Catch ex As Exception
            Throw
        End Try

        'actualizar el campo con los resultados
        campoListaConLosResultados = miListaBusqueda
        'si llego hasta aqui, es que todo ha ido bien
        Return miListaBusqueda

    End Function

#End Region

#Region "control de destruccion de objetos"
    Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' The flag is set before anything is released, so a second Dispose call, or one made
        ' during release, does nothing.
        If Not Me.campoDisposedValue Then
            ' IMPORTANTE: Compruebe que ninguna referencia mutua evita que se recopile GC.
            Me.campoDisposedValue = True

            ' Managed members are only touched when the call comes from Dispose(); on the False
            ' path they may already have been collected.
            If paramQuienMeLLama Then
                'Libero objetos.
                If Me.campoColeccionDeTiposMime IsNot Nothing Then
                    ' The collection is checked for IsDisposed first so it is never disposed
                    ' twice.
                    If Not Me.campoColeccionDeTiposMime.IsDisposed Then
                        Me.campoColeccionDeTiposMime.Dispose()
                    End If
                End If

                If Me.campoListaConLosResultados IsNot Nothing Then
                    Me.campoListaConLosResultados.Clear()
                    ' With the field set to Nothing, ListaMimeTypesEncontrados, Extension and
                    ' MimeType throw ArgumentNullException after Dispose, and so does
                    ' BuscarTiposMime through its Me.Extension check.
                    Me.campoListaConLosResultados = Nothing
                End If

            End If

        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código . Ponga el código de limpieza en Dispose(disposing As Boolean).
        Me.Dispose(True)
        ' The class declares no finalizer, but a derived class might, and this keeps it from
        ' running after an explicit Dispose.
        GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class

End Namespace
