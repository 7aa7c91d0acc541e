' Holds a list of author objects and turns it into HTML meta lines, an XML string or an XML file,
' and rebuilds the list from XML. Every output is built by asking each UnAutorVO in list order for
' its own fragment: ToMeta and ToMetaDublinCore join per-author lines, and XMLToCadena wraps
' per-author XML in a root element named after this class. XMLFromCadena reverses that by cutting
' each author element out of the text and handing it to a fresh UnAutorVO. The file and dialog
' methods build on these two string methods and share the private XMLCodificacion encoding, set to
' UTF-16 in the constructor, for writing and reading. Dispose disposes the authors still held and
' empties the list.
Option Explicit On
Option Infer Off
Option Strict On

Imports System
'-----------------------------------
Imports System.IO
Imports System.Xml
'-----------------------------------
Imports Microsoft.Win32

Namespace LayerModelo


    <Serializable()>
    <System.Xml.Serialization.XmlInclude(GetType(System.Text.UnicodeEncoding))>
    Public Class MuchosAutoresVO
        Inherits System.Collections.Generic.List(Of UnAutorVO)
        Implements System.IDisposable

#Region "Constructores "

        ''' <summary>
        ''' Protected, so outside code goes through CreateNew; it sets the encoding that
        ''' XMLToCadena, XMLLoadFile and XMLSaveFile use, so files written here are UTF-16 and are
        ''' read back as UTF-16.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            Me.XMLCodificacion = System.Text.Encoding.Unicode
        End Sub

#End Region

#Region "Metodos objeto "

        ''' <summary>
        ''' Factory for an empty list; outside derived classes it is the only way to get an
        ''' instance, since the constructor is protected.
        ''' </summary>
        Public Shared Function CreateNew() As MuchosAutoresVO
            Return New MuchosAutoresVO()

        End Function

#End Region

#Region "Dispose --> SuppressFinalize "

        ''' <summary>
        ''' Set on the first Dispose call and never reset, so the authors are disposed at most once
        ''' through this list.
        ''' </summary>
        Private campoDisposedValue As Boolean

        ' Este código agregado por Visual Basic para implementar correctamente el patrón descartable.
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        'Propiedades IDisposable
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            'MSDN:
            '-----
            'Do not make the parameterless Dispose() virtual.
            'Do not make the Dispose(bool) method overload public.
            '-----
            'MUY IMPORTANTE: Aquí solo debe de haber LIBERACION de recursos NO GESTIONADOS 
            '                por el CLR.NET
            'NO HABRA SUPRESION NINGUNA.
            'Hay que tener presente que las referencias circulares entre clases COM
            'NO DEBERIAN DE ESISTIR.
            'Es decir, entre MI... y su PADRE..
            'RECORDAR que lo que entra por COM, sale siempre por COM, de lo 
            'contrario el NET no destruye la clase ya que no puede.
            'Para evitar este problema basta con que las clases HIJAS no dependan
            'de los PADRES a traves de COM, simplemente bastaria
            'con que exista una dependencia de este tipo para que el GC.NET se olvide
            'de liberar a memoria o R.C.W. de estos Objetos
            '-----
            If Not Me.campoDisposedValue Then
                ' The flag is raised before the work, so a second call returns at once, even one
                ' made while the loop below is running.
                Me.campoDisposedValue = True

                ' Authors are disposed only when True is passed; with False the list is just
                ' emptied by the Clear below.
                If paramQuienMeLLama Then
                    ' No hay que añadir al Dispose propiedades o métodos que ya tengan .Dispose()
                    Dim unDato As UnAutorVO
                    For Each unDato In Me
                        If Not (unDato) Is Nothing Then
                            ' An author already disposed elsewhere is skipped rather than disposed
                            ' again.
                            If Not unDato.IsDisposed Then
                                unDato.Dispose()
                                unDato = Nothing
                            End If 'Not .IsDisposed 
                        End If 'If Not (unDato) Is Nothing
                    Next
                End If 'paramQuienMeLLama
                ' Runs on both paths; afterwards Count is 0, so the ToMeta methods return an empty
                ' string and XMLToCadena writes only the root element.
                Me.Clear()
            End If 'Me.disposedValue
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            ' Tells the runtime not to finalize this object, since its cleanup has already run.
            GC.SuppressFinalize(Me)
            'Con la implementacion de IDisposable                              
        End Sub

#End Region

#Region "Metodos de Negocio"

        Public Function ToMeta() As String
            ' No HTML comment header.
            Return Me.ToMeta(False)

        End Function

        ''' <summary>
        ''' Joins one line per author, each from UnAutorVO.ToMeta(False), in list order. An empty
        ''' list gives an empty string, with no header even when MostrarComentarios is True. With
        ''' two authors and comments on, the result is the two header lines followed by two author
        ''' lines, each ended by a newline from WriteLine.
        ''' </summary>
        Public Function ToMeta(ByVal MostrarComentarios As Boolean) As String
            'http://dublincore.org/documents/dcq-html/

            Dim resultado As String = String.Empty

            ' The text is copied out of the StringWriter before End Using disposes it.
            Using output As New System.IO.StringWriter
                Dim unDato As UnAutorVO

                If Me.Count > 0 Then

                    If MostrarComentarios Then
                        output.WriteLine("<!--  '  --> ")
                        output.WriteLine("<!-- Autor(es), El autor del documento  --> ")
                    End If

                    With Me
                        Dim MeEnum As System.Collections.IEnumerator = Me.GetEnumerator
                        MeEnum.Reset()

                        Do While MeEnum.MoveNext
                            unDato = UnAutorVO.CreateNew()
                            unDato = CType(MeEnum.Current, UnAutorVO)
                            ' Authors are always asked without comments here, whereas
                            ' ToMetaDublinCore passes the flag on to each author.
                            output.WriteLine(unDato.ToMeta(False))
                        Loop
                    End With

                Else
                    ' Si no existen autores igual sería mejor no hacer nada
                    ' no es obligatorio que existan autores.

                End If

                resultado = output.ToString()
            End Using

            Return resultado

        End Function

        Public Function ToMetaDublinCore() As String
            Return Me.ToMetaDublinCore(False)

        End Function

        ''' <summary>
        ''' Same layout as ToMeta, but each author gives its Dublin Core form and MostrarComentarios
        ''' also reaches each author's ToMetaDublinCore, not just the shared header.
        ''' </summary>
        Public Function ToMetaDublinCore(ByVal MostrarComentarios As Boolean) As String
            'http://dublincore.org/documents/dcq-html/

            Dim resultado As String = String.Empty

            Using output As New System.IO.StringWriter
                Dim unDato As UnAutorVO = Nothing

                If Me.Count > 0 Then

                    If MostrarComentarios Then
                        output.WriteLine("<!--  '  --> ")
                        output.WriteLine("<!-- Autor(es), El autor del documento  --> ")
                    End If
                    With Me
                        Dim MeEnum As System.Collections.IEnumerator = Me.GetEnumerator
                        MeEnum.Reset()

                        Do While MeEnum.MoveNext
                            unDato = UnAutorVO.CreateNew()
                            unDato = CType(MeEnum.Current, UnAutorVO)
                            output.WriteLine(unDato.ToMetaDublinCore(MostrarComentarios))
                        Loop
                    End With
                Else

                End If
                resultado = output.ToString()
            End Using

            Return resultado

        End Function


        ''' <summary>
        ''' Opcional, si no se definde nada , sera Unicode
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Property XMLCodificacion As System.Text.Encoding

        ''' <summary>
        ''' Variant without the generated file comment; XMLToDocumento is the one with it.
        ''' </summary>
        Public Shadows Function XMLToCadena() As String
            'http://www.codeproject.com/KB/XML/SerializeAnyObject.aspx
            Return Me.XMLToCadena(False)
        End Function

        ''' <summary>
        ''' Builds the XML by hand: a root element named after this class, an optional generated
        ''' comment, then each author's XML pasted in raw on its own line, then the closing root
        ''' tag, which is the shape XMLFromCadena reads back. With no authors and no comment the
        ''' root comes out as an empty element.
        ''' </summary>
        Public Shadows Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String
            'NO OLVIDAD
            'Add a reference to System.Xml.dll. 
            'Import the System.Xml namespace into the file you want to 
            'make changes to by adding Imports System.Xml to the file.

            Dim mistream As System.IO.MemoryStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Dim resultado As String = String.Empty
            Dim xmlTextWriter As System.Xml.XmlTextWriter = Nothing

            Try
                ' 2048 is only the starting capacity; the stream grows as needed.
                mistream = New System.IO.MemoryStream(2048)

                ' Uses the instance encoding, UTF-16 unless changed, so the bytes in the stream
                ' are UTF-16 rather than UTF-8.
                xmlTextWriter = New System.Xml.XmlTextWriter(mistream, Me.XMLCodificacion)
                xmlTextWriter.Formatting = System.Xml.Formatting.Indented

                ' Ponemos el nombre del nodo principal de la Clase actual
                xmlTextWriter.WriteStartElement(Me.XMLGetNombreNodoRaiz)

                ' Ponemos un comentario predefinido
                If paramMostrarComentarios Then
                    ' WriteComment rejects text containing a double hyphen or ending in a hyphen,
                    ' so the generated comment text has to avoid both.
                    xmlTextWriter.WriteComment(XMLGetTextoComentarioFichero)
                End If

                Dim datoUnico As UnAutorVO = UnAutorVO.CreateNew()
                Dim iContador As Int32 = 0

                If Me.Count > 0 Then
                    For iContador = 0 To (Me.Count - 1)
                        ' Read by index in list order, which fixes the order of the elements here
                        ' and of the authors after a round trip through XMLFromCadena.
                        datoUnico = Me.Item(iContador)

                        xmlTextWriter.WriteRaw(System.Environment.NewLine)
                        ' WriteRaw inserts the author's XML as is, without escaping or checking,
                        ' so each UnAutorVO must return a well-formed element for the result to
                        ' parse.
                        xmlTextWriter.WriteRaw(datoUnico.XMLToCadena)
                    Next
                    ' The closing newline is added only when there are authors, putting the end
                    ' tag on its own line.
                    xmlTextWriter.WriteRaw(System.Environment.NewLine)
                End If


                xmlTextWriter.WriteEndElement()
                ' Pushes the buffered characters into the memory stream; without it the read below
                ' would see an incomplete document.
                xmlTextWriter.Flush()

                ' Rewinds, since the writer left the position at the end and ReadToEnd would
                ' otherwise return nothing.
                mistream.Seek(0, SeekOrigin.Begin)
                ' No encoding is given to the reader, so decoding the UTF-16 bytes depends on its
                ' byte-order-mark detection.
                sr = New System.IO.StreamReader(mistream)

                resultado = sr.ReadToEnd

            Catch ex As System.Exception
                'En caso de error, System.NullReferenceException
                Throw
            Finally
                'LIBERAR recursos
                If Not (sr Is Nothing) Then
                    ' Closing the reader also closes the memory stream under it; the XmlTextWriter
                    ' is only released, not closed.
                    sr.Close()
                    sr = Nothing
                End If

                If Not (xmlTextWriter Is Nothing) Then
                    xmlTextWriter = Nothing
                End If

                If Not mistream Is Nothing Then
                    mistream = Nothing
                End If
            End Try


            Return resultado

        End Function


        ''' <summary>
        ''' Replaces the list contents with the authors found in the XML text. Nothing is rejected
        ''' with an exception, an empty string just empties the list, and malformed XML or an
        ''' InvalidCastException is shown in a message box and swallowed, so the call returns
        ''' normally with whatever authors were read before the error. Any other exception is
        ''' rethrown.
        ''' </summary>
        Public Sub XMLFromCadena(ByVal pUnaCadenaXML As String)
            ' http://www.csharphelp.com/2006/08/serialize-an-object-to-xml/
            ' http://www.thescripts.com/forum/thread3815.html
            If pUnaCadenaXML Is Nothing Then
                Throw New System.ArgumentNullException("pUnaCadenaXML", "La cadena con el documento XML no puede ser nothing")
            End If

            ' Checked before parsing, so an empty string clears the list instead of making the
            ' reader raise an XmlException.
            If pUnaCadenaXML = String.Empty Then
                Me.Clear()
                'No hacemos nada
                Return
            End If

            Dim mistream As System.IO.MemoryStream = Nothing
            Dim flujowriter As System.IO.StreamWriter = Nothing
            Dim xmlTextRead As System.Xml.XmlTextReader = Nothing

            Try
                mistream = New System.IO.MemoryStream(2048)
                ' The string is re-encoded with the StreamWriter's default encoding, not
                ' XMLCodificacion, and the XmlTextReader decodes those bytes.
                flujowriter = New System.IO.StreamWriter(mistream)
                'Simplest method to deserialize
                flujowriter.Write(pUnaCadenaXML)
                flujowriter.Flush()
                ' Rewinds so the reader starts at the first byte just written.
                mistream.Seek(0, SeekOrigin.Begin)

                ' Cleared only once the text is staged, so a failure in the writer leaves the old
                ' authors in place; from here on a parse error leaves a partly filled list.
                Me.Clear()

                xmlTextRead = New System.Xml.XmlTextReader(mistream)
                ' With no resolver, external resources referenced by the text are not resolved.
                xmlTextRead.XmlResolver = Nothing
                ' Skips any declaration, comments and whitespace to land on the root element; the
                ' root's name is never checked.
                xmlTextRead.MoveToContent()

                Dim datoUnico As UnAutorVO = UnAutorVO.CreateNew()

                ' Every element in the document is examined, not only direct children of the root,
                ' so an author element nested deeper is picked up too.
                Do While xmlTextRead.Read()
                    If xmlTextRead.NodeType = Xml.XmlNodeType.Element Then
                        ' Matches the name UnAutorVO reports as its root node, which must be the
                        ' same name its own XMLToCadena output uses.
                        If xmlTextRead.Name.Equals(datoUnico.XMLGetNombreNodoRaiz) Then
                            ' ReadOuterXml returns the whole author element and leaves the reader
                            ' on the node after it, which the outer Read would skip; this inner
                            ' loop takes back-to-back author elements directly. When a newline
                            ' sits between authors, as XMLToCadena writes, the reader stops on
                            ' that whitespace node, the inner loop ends and the outer Read moves
                            ' on to the next author.
                            Do
                                Dim XMLdelDato As String = xmlTextRead.ReadOuterXml()
                                ' A fresh author for each element; reusing one object would add
                                ' the same instance several times.
                                datoUnico = UnAutorVO.CreateNew()
                                datoUnico.XMLFromCadena(XMLdelDato)
                                Me.Add(datoUnico)
                            Loop While xmlTextRead.NodeType = Xml.XmlNodeType.Element AndAlso xmlTextRead.Name.Equals(datoUnico.XMLGetNombreNodoRaiz)
                        End If
                    End If ''If xmlTextRead.NodeType = 
                Loop ''Do While xmlTextRead.Read()

            Catch ex As System.Xml.XmlException
                ' No está correctamente formateado, o bien viene vacío
                ' No hacemos nada, y nos salimos
                ' No Cerramos nada
                ' Convertimos la excepcion
                Using output As New System.IO.StringWriter
                    ' The XmlException is turned into a message for the user instead of being
                    ' rethrown, so XMLLoadFile still returns the file text after a parse failure.
                    output.WriteLine("Problemas en la lectura del fichero")
                    output.WriteLine("ERROR : System.Xml.XmlException")
                    output.WriteLine()
                    output.WriteLine("Normalmente se produce porque el formato del fichero")
                    output.WriteLine("no es el adecuado y los datos no se pueden leer.")
                    output.WriteLine("Este error puede deberse:")
                    output.WriteLine(" a) Has elegido un fichero que no es XML ")
                    output.WriteLine()
                    output.WriteLine("SOLUCION: No se lee nada")
                    output.Flush()

                    ' Once the box is closed, execution continues after the Try, leaving in the
                    ' list the authors read before the error.
                    System.Windows.MessageBox.Show(output.ToString(), "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information, System.Windows.MessageBoxResult.OK, System.Windows.MessageBoxOptions.None)

                End Using

            Catch ex As System.InvalidCastException
                ' No está correctamente formateado, o bien viene vacío
                Using output As New System.IO.StringWriter
                    ' InvalidCastException gets the same treatment, with a longer list of possible
                    ' causes and a different title.
                    output.WriteLine("Problemas en la lectura del fichero")
                    output.WriteLine("ERROR : System.InvalidCastException")
                    output.WriteLine("")
                    output.WriteLine("Normalmente se produce porque el formato del fichero")
                    output.WriteLine(" no es el adecuado y los datos no se pueden leer.")
                    output.WriteLine("Este error puede deberse:")
                    output.WriteLine(" a) Has elegido un fichero que no es XML, ")
                    output.WriteLine(" b) El fichero ha sido modificado manualmente de")
                    output.WriteLine(" forma poco afortunada.")
                    output.WriteLine("")
                    output.WriteLine("SOLUCION: No se lee nada")
                    output.Flush()
                    System.Windows.MessageBox.Show(output.ToString(), "Problemas", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information, System.Windows.MessageBoxResult.OK, System.Windows.MessageBoxOptions.None)
                End Using

            Catch ex As System.Exception
                ' Error desconocido.
                ' No hacemos nada. 
                ' No Cerramos nada
                Throw
            Finally

                ' Closing the StreamWriter also closes the memory stream; the XmlTextReader is
                ' only released.
                If Not (flujowriter Is Nothing) Then
                    flujowriter.Close()
                    flujowriter = Nothing
                End If

                If Not (xmlTextRead Is Nothing) Then
                    xmlTextRead = Nothing
                End If

                If Not (mistream Is Nothing) Then
                    mistream = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Reflection gives the type that declares this method, so the root name is MuchosAutoresVO
        ''' even on an instance of a derived class; XMLToCadena writes it as the root tag.
        ''' </summary>
        Friend Function XMLGetNombreNodoRaiz() As String

            Dim mimetodoInfo As System.Reflection.MethodBase = System.Reflection.MethodInfo.GetCurrentMethod()
            Return mimetodoInfo.DeclaringType.Name

        End Function

        ''' <summary>
        ''' Builds the file comment text: a dotted frame around the UTC time of the call, formatted
        ''' with the current culture, and the declaring class name, ending with four spaces so the
        ''' closing comment marker is indented like the lines above.
        ''' </summary>
        Friend Function XMLGetTextoComentarioFichero() As String

            Dim resultados As String = String.Empty

            Using output As New System.IO.StringWriter
                output.WriteLine("")
                output.WriteLine("     ............................................................ ")
                output.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Now.ToUniversalTime())
                output.WriteLine("     Generado por la clase: {0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                output.WriteLine("     Autor: mailto:administrador@autor.example")
                output.WriteLine("     ............................................................ ")
                output.Write("    ")
                output.Flush()
                resultados = output.ToString()
            End Using

            Return resultados

        End Function


        ''' <summary>
        ''' Shared, so it works before any list exists. For the input autores it returns the
        ''' ApplicationData folder, then a fixed subfolder, then autores, then autores.xml, creating
        ''' that directory if needed but not the file. Null or empty input throws before any path
        ''' work; any failure while building the path or creating the folder is wrapped in a
        ''' System.Exception naming module, class and method, with the original as InnerException.
        ''' </summary>
        Public Shared Function XMLGetNombreFichero(ByVal soloElNombreFicheroSinExtension As String) As String
            Dim resultado As String = String.Empty

            If String.IsNullOrEmpty(soloElNombreFicheroSinExtension) Then
                ' https://msdn.microsoft.com/es-es/library/system.argumentexception(v=vs.80).aspx
                Using output As New System.IO.StringWriter
                    output.WriteLine()
                    output.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    output.WriteLine("DESCRIPCION: ")
                    output.WriteLine("La cadena recibida como [solo] el nombre del fichero no es correcta ")
                    output.WriteLine("Cadena recibida = [{0}] ", soloElNombreFicheroSinExtension)
                    output.Flush()
                    ' Si es de un tipo de excepcion derivada de ApplicationException, que usaríamos?
                    Throw New System.ArgumentNullException(output.ToString)
                End Using 'output As New StringWriter 
            End If

            Try
                Dim appDataPath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                ' The subfolder name is fixed; changing it moves every path this method returns.
                appDataPath = System.IO.Path.Combine(appDataPath, "evsatix")


                ' Each list name gets its own directory, named like the file without its
                ' extension.
                appDataPath = System.IO.Path.Combine(appDataPath, soloElNombreFicheroSinExtension)
                resultado = System.IO.Path.Combine(appDataPath, soloElNombreFicheroSinExtension & ".xml")
                'Si no existe el directorio, me lo creo
                If Not System.IO.Directory.Exists(appDataPath) Then
                    ' CreateDirectory also creates any missing parent folders.
                    System.IO.Directory.CreateDirectory(appDataPath)
                End If
            Catch ex As System.Exception
                ' Si la ruta no se encuentra
                Using output As New System.IO.StringWriter
                    output.WriteLine()
                    output.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    output.WriteLine("MENSAJE DEL SISTEMA: ")
                    output.WriteLine(ex.Message)
                    output.Flush()
                    ' Si es de un tipo de excepcion derivada de ApplicationException, que usaríamos?
                    Throw New System.Exception(output.ToString, ex)
                End Using
            End Try
            Return resultado

        End Function


        ''' <summary>
        ''' Reads the whole file with XMLCodificacion, loads it through XMLFromCadena, replacing the
        ''' current authors, and returns the raw text. Since XMLFromCadena reports malformed XML in
        ''' a message box and returns, the text is returned in that case too; a missing file or
        ''' other I/O error is wrapped in a System.Exception with the original as InnerException.
        ''' </summary>
        Public Function XMLLoadFile(ByVal paramNombreFicheroXML As String) As String
            Dim resultado As String = String.Empty
            Try

                Dim cadenaDocumento As String = String.Empty
                ' A StreamReader given an encoding still honours a byte-order mark, so a file
                ' whose mark names another encoding is decoded by that mark rather than as UTF-16.
                Using sr As New System.IO.StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                    cadenaDocumento = sr.ReadToEnd

                End Using
                Me.XMLFromCadena(cadenaDocumento)
                resultado = cadenaDocumento

            Catch ex As System.Exception
                ' Si la ruta no se encuentra
                Using output As New System.IO.StringWriter
                    output.WriteLine()
                    output.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    output.WriteLine("MENSAJE DEL SISTEMA: ")
                    output.WriteLine(ex.Message)
                    output.Flush()
                    ' Si es de un tipo de excepcion derivada de ApplicationException, que usaríamos?
                    Throw New System.Exception(output.ToString, ex)
                End Using

            End Try

            Return resultado

        End Function

        ''' <summary>
        ''' Writes the commented XML from XMLToDocumento to the given path, encoded with
        ''' XMLCodificacion, which XMLLoadFile also uses. FileMode.Create makes a new file or
        ''' truncates an existing one, so the previous content is replaced completely.
        ''' </summary>
        Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)
            Try

                ' The document is built before the file is opened, so a failure while building it
                ' leaves any existing file untouched.
                Dim cadenaDocumento As String = XMLToDocumento()

                Dim archivo As New System.IO.FileStream(paramNombreFicheroXML, System.IO.FileMode.Create)
                ' Disposing the StreamWriter flushes it and closes the FileStream it wraps.
                Using sw As New System.IO.StreamWriter(archivo, Me.XMLCodificacion)
                    sw.Write(cadenaDocumento)
                End Using

            Catch ex As System.Exception
                ' Si la ruta no se encuentra
                Using output As New System.IO.StringWriter
                    output.WriteLine()
                    output.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    output.WriteLine("MENSAJE DEL SISTEMA: ")
                    output.WriteLine(ex.Message)
                    output.Flush()
                    ' Si es de un tipo de excepcion derivada de ApplicationException, que usaríamos?
                    Throw New System.Exception(output.ToString, ex)
                End Using

            End Try

        End Sub
        ''' <summary>
        ''' Asks the user for a target path and saves there; cancelling does nothing. Errors from
        ''' XMLSaveFile arrive already wrapped, so the exception thrown here has two wrapping levels
        ''' above the original cause.
        ''' </summary>
        Public Sub XMLSaveFileDialog()
            Try
                Dim salvaComoDialog As New Microsoft.Win32.SaveFileDialog()
                salvaComoDialog.DefaultExt = ".xml"
                salvaComoDialog.Filter = "xml documents (.xml)|*.xml"

                ' Si el usuario acepta el dialogo, se guarda el fichero
                If salvaComoDialog.ShowDialog() = True Then
                    ' ShowDialog returns a nullable Boolean; only an explicit True reaches this
                    ' save, so a cancelled or undetermined result skips it.
                    Me.XMLSaveFile(salvaComoDialog.FileName)
                End If

            Catch ex As System.Exception
                Using output As New System.IO.StringWriter
                    ' The message is built piece by piece in the same module>class>method form as
                    ' the other methods and ends with a /Eof line.
                    output.Write("ERROR EN:")

                    output.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)

                    output.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)


                    output.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)

                    output.WriteLine(".")
                    output.WriteLine("MENSAJE DEL SISTEMA: ")
                    output.WriteLine(ex.Message)
                    output.WriteLine("/Eof")
                    Throw New System.Exception(output.ToString, ex)
                End Using
            End Try

        End Sub
        ' http://www.switchonthecode.com/tutorials/csharp-tutorial-simple-app-preferences
        Public Sub XMLOpenFileDialog()
            Try

                ' Lets the user pick an XML file and loads it through XMLLoadFile, replacing the
                ' current authors; the returned text is discarded, and a cancelled dialog leaves
                ' the list unchanged.
                Dim openDialog As New Microsoft.Win32.OpenFileDialog()

                openDialog.DefaultExt = ".xml"
                openDialog.Filter = "Xml documents (.xml)|*.xml"

                ' Si el usuario acepta el dialogo, se lee el fichero
                If openDialog.ShowDialog() = True Then
                    Me.XMLLoadFile(openDialog.FileName)
                End If

            Catch ex As System.Exception
                Using output As New System.IO.StringWriter
                    output.Write("ERROR EN:")

                    output.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)

                    output.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)


                    output.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)

                    output.WriteLine(".")
                    output.WriteLine("MENSAJE DEL SISTEMA: ")
                    output.WriteLine(ex.Message)
                    output.WriteLine("/Eof")
                    Throw New System.Exception(output.ToString, ex)
                End Using
            End Try

        End Sub

        ''' <summary>
        ''' XMLToCadena with the generated file comment, the form XMLSaveFile writes; any error is
        ''' wrapped with this method's location in the message and the original as InnerException.
        ''' </summary>
        Public Function XMLToDocumento() As String
            Try
                Return Me.XMLToCadena(True)
            Catch ex As System.Exception
                Using output As New System.IO.StringWriter
                    output.WriteLine()
                    output.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    output.WriteLine("MENSAJE DEL SISTEMA: ")
                    output.WriteLine(ex.Message)
                    output.Flush()
                    ' Si es de un tipo de excepcion derivada de ApplicationException, que usaríamos?
                    Throw New System.Exception(output.ToString, ex)
                End Using
            End Try

        End Function
#End Region

    End Class

End Namespace
