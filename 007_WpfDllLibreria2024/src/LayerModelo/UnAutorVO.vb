' Holds one person or organisation credited on a document (name, company, two UnaUriVO addresses,
' comments and a role taken from EnumTipoAutor) as a bindable object whose setters raise
' PropertyChanged only when the value really changes. The same state is rendered as a plain-text
' report, a semicolon-separated list, and HTML meta tags in two naming schemes chosen by the role.
' XMLToCadena writes the fields as XML using the shared element-name constants, and XMLFromCadena
' first calls Reset and then reads the elements back by those same names. The file and dialog
' methods wrap these two calls with stream handling, the XMLCodificacion encoding and formatted
' error messages. Dispose clears every field, so the instance should not be used after it.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Runtime.CompilerServices


Namespace LayerModelo

    ''' <summary>
    ''' Clase que sirve para manejar la información sobre los autores
    ''' </summary>
    <Serializable>
    <System.Xml.Serialization.XmlInclude(GetType(System.Text.UnicodeEncoding))>
    Public Class UnAutorVO
        Implements INotifyPropertyChanged
        Implements IDisposable

        ''' <summary>
        ''' Element names written by XMLToCadena and matched by XMLFromCadena with a case-sensitive
        ''' String.Equals, so renaming one makes files written before the change stop loading that
        ''' field. Several of them are also passed as the PropertyChanged name by the setters, which
        ''' only works because each value happens to equal its property's name.
        ''' </summary>
        Private Const XML_Nodo_NOMBRE As String = "Nombre"
        Private Const XML_Nodo_Company As String = "Company"
        Private Const XML_Nodo_WebPersonal As String = "WebPersonal"
        Private Const XML_Nodo_CorreoE As String = "CorreoE"
        Private Const XML_Nodo_Comentarios As String = "Comentarios"
        Private Const XML_Nodo_TipoAutor As String = "TipoAutor"

        ''' <summary>
        ''' Child element names used inside both the WebPersonal and the CorreoE elements, one per
        ''' UnaUriVO member that is persisted.
        ''' </summary>
        Private Const XML_Nodo_Uri_Generada As String = "UriGenerada"
        Private Const XML_Nodo_Direccion_Salida As String = "DireccionSalida"
        Private Const XML_Nodo_Direccion_Llegada As String = "DireccionLlegada"
        Private Const XML_Nodo_TipoDeDireccionQueSeGenera As String = "TipoDeDireccionQueSeGenera"


#Region "Rutinas comunes de los lenguajes de programación"

#Region "The Event implements the INotifyPropertyChanged interface"

        'Nota: no es serializable el campo PropertyChangedEvent
        'Las reglas dicen que los únicos miembros que se serializan son los miembros de datos,
        'y esta definición no es un miembro de datos

        <NonSerialized>
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Lets callers that already hold event arguments raise the event through the same
        ''' filtering path as the string overload. A Nothing argument is rejected with
        ''' ArgumentException rather than ArgumentNullException.
        ''' </summary>
        Protected Sub OnPropertyChanged(
            ByVal e As System.ComponentModel.PropertyChangedEventArgs)

            If e Is Nothing Then
                Throw New ArgumentException("No se admiten valores Nothing")
            End If

            OnPropertyChanged(e.PropertyName)
        End Sub

        ''' <summary>
        ''' When the argument is omitted, CallerMemberName fills in the calling property's name.
        ''' Names that are Nothing, empty or whitespace raise nothing, so this class never sends the
        ''' empty name that WPF bindings read as "all properties changed".
        ''' </summary>
        Protected Sub OnPropertyChanged(
            <CallerMemberName()>
            Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)

            If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) = False Then
                'Este modo de hacerlo es Thread Safe.
                '(Crea una copia antes de comprobar)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
            End If
        End Sub

#End Region

#End Region

        ''' <summary>
        ''' Backing field for Nombre, set to String.Empty by both constructors but able to become
        ''' Nothing through the setter, Create or the six-argument constructor.
        ''' </summary>
        Private campoNombre As String
        Public Property Nombre() As String
            Get
                Return campoNombre
            End Get

            Set(ByVal paramNombre As String)
                ' Shared String.Equals accepts Nothing on either side and compares ordinally.
                ' Nothing and String.Empty count as different, so assigning Nothing to an empty
                ' name still stores it and raises the event.
                If String.Equals(Me.campoNombre, paramNombre) Then : Return : End If
                Me.campoNombre = paramNombre
                OnPropertyChanged(XML_Nodo_NOMBRE)
            End Set
        End Property


        ''' <summary>
        ''' Uses the literal "Companyia" for notification because the XML element for this field is
        ''' named "Company" and would not match the property name that bindings listen for.
        ''' </summary>
        Private campoCompanyia As String
        Public Property Companyia() As String
            Get
                Return campoCompanyia
            End Get
            Set(ByVal paramCompanyia As String)
                If String.Equals(Me.campoCompanyia, paramCompanyia) Then : Return : End If
                Me.campoCompanyia = paramCompanyia
                OnPropertyChanged("Companyia")
            End Set
        End Property

        Private campoWebPersonal As UnaUriVO  'Uri
        Public Property WebPersonal() As UnaUriVO
            Get
                Return campoWebPersonal
            End Get
            Set(ByVal paramWebPersonal As UnaUriVO)
                ' Object.Equals handles Nothing on both sides and otherwise defers to UnaUriVO's
                ' Equals; without an override there, this is reference identity, so a different
                ' instance with equal contents still counts as a change.
                If Object.Equals(Me.campoWebPersonal, paramWebPersonal) Then : Return : End If
                Me.campoWebPersonal = paramWebPersonal
                OnPropertyChanged(XML_Nodo_WebPersonal)
            End Set
        End Property


        Private campoCorreoE As UnaUriVO  'Uri
        Public Property CorreoE() As UnaUriVO
            Get
                Return campoCorreoE
            End Get
            Set(ByVal paramCorreoE As UnaUriVO)
                If Object.Equals(Me.campoCorreoE, paramCorreoE) Then : Return : End If
                Me.campoCorreoE = paramCorreoE
                OnPropertyChanged(XML_Nodo_CorreoE)
            End Set
        End Property


        Private campoComentarios As String
        Public Property Comentarios() As String
            Get
                Return campoComentarios
            End Get
            Set(ByVal paramComentarios As String)
                If String.Equals(Me.campoComentarios, paramComentarios) Then : Return : End If
                Me.campoComentarios = paramComentarios
                OnPropertyChanged(XML_Nodo_Comentarios)
            End Set
        End Property


        'Para saber si es un autor, colaborador, publicador
        Private campoTipoDeAutor As EnumTipoAutor
        ''' <summary>
        ''' The backing field starts at the enum's default value, which both constructors leave
        ''' untouched until a role is assigned.
        ''' </summary>
        Public Property TipoDeAutor() As EnumTipoAutor
            Get
                Return campoTipoDeAutor
            End Get
            Set(ByVal paramTipoDeAutor As EnumTipoAutor)
                ' Compares the two values by their enum names rather than numerically; for
                ' distinct named members this gives the same result and skips the event when the
                ' role is unchanged.
                If String.Equals(Me.campoTipoDeAutor.ToString, paramTipoDeAutor.ToString) Then : Return : End If
                Me.campoTipoDeAutor = paramTipoDeAutor
                OnPropertyChanged("TipoDeAutor")
            End Set
        End Property


        'Constructor protegido sin parámetros
        'Los tipos enumerados no pueden tener valor nulo
        'Los String, no pueden nunca tener valor nulo o vacio
        Protected Sub New()
            ' Gives Nombre and both addresses non-Nothing starting values, which
            ' ToListaDeValoresDublinCore and ToMeta rely on when they read Length and
            ' ZUriGenerada. Companyia and Comentarios stay Nothing, which IsEmpty and the output
            ' methods treat as empty.
            Me.campoNombre = String.Empty
            Me.campoWebPersonal = UnaUriVO.CreateNew
            Me.campoCorreoE = UnaUriVO.CreateNew
            Me.XMLCodificacion = System.Text.Encoding.Unicode
        End Sub

#Region "Metodos FACTORIA de creación de la clase desde fuera"


        'Para paso de parámetros utilizando "Named Parameters"
        Public Shared Function CreateNew() As UnAutorVO

            ' Each call returns a fresh instance built by the protected constructor; Empty
            ' delegates here, so it never returns a shared singleton.
            Return New UnAutorVO
        End Function

        'Para paso de parámetros utilizando "Named Parameters"
        Public Shared Function Create(
            ByVal paramTipoDeAutor As EnumTipoAutor,
            ByVal paramNombre As String,
            ByVal paramCompanyia As String,
            ByVal paramWebPersonal As UnaUriVO,
            ByVal paramCorreoE As UnaUriVO,
            ByVal paramComentarios As String) As UnAutorVO

            ' Assigns through the property setters, so each assignment runs the equality check and
            ' raises PropertyChanged, though a brand-new object has no subscribers yet.
            Dim Miembro As UnAutorVO
            Miembro = New UnAutorVO

            Miembro.Nombre = paramNombre
            Miembro.Companyia = paramCompanyia
            ' The addresses are stored as whatever UnaUriVO.Create returns for the argument, not
            ' as the argument reference itself.
            Miembro.WebPersonal = UnaUriVO.Create(paramWebPersonal)
            Miembro.CorreoE = UnaUriVO.Create(paramCorreoE)
            Miembro.Comentarios = paramComentarios
            Miembro.TipoDeAutor = paramTipoDeAutor

            Return Miembro
        End Function

#End Region

        'Constructor con parámetros: Va a llamar al llamador con parámetros String.Empty
        Public Sub New(ByVal paramTipoDeAutor As EnumTipoAutor)
            ' Delegates to the full constructor with empty strings and new UnaUriVO instances, so
            ' only the role is meaningful on the new object.
            Me.New(paramTipoDeAutor, String.Empty, String.Empty, UnaUriVO.CreateNew, UnaUriVO.CreateNew, String.Empty)
        End Sub


        'Constructor con parámetros
        Public Sub New(ByVal paramTipoDeAutor As EnumTipoAutor,
                       ByVal paramNombre As String,
                       ByVal paramCompanyia As String,
                       ByVal paramWebPersonal As UnaUriVO,
                       ByVal paramCorreoE As UnaUriVO,
                       ByVal paramComentarios As String)

            ' Defaults are set first so the setters below compare against known values. Passing
            ' Nothing for paramNombre still replaces the empty default, because String.Equals
            ' treats Nothing and String.Empty as different.
            Me.campoNombre = String.Empty
            Me.campoWebPersonal = UnaUriVO.CreateNew
            Me.campoCorreoE = UnaUriVO.CreateNew
            Me.XMLCodificacion = System.Text.Encoding.Unicode

            ' Role is assigned last; each assignment raises PropertyChanged, which has no
            ' listeners while the constructor runs.
            Nombre = paramNombre
            Companyia = paramCompanyia
            WebPersonal = UnaUriVO.Create(paramWebPersonal)
            CorreoE = UnaUriVO.Create(paramCorreoE)
            Comentarios = paramComentarios
            TipoDeAutor = paramTipoDeAutor

        End Sub

        ''' <summary>
        ''' Used by XMLFromCadena before every load, so fields missing from the input end up empty
        ''' instead of keeping their previous values.
        ''' </summary>
        Public Sub Reset()

            Me.TipoDeAutor = EnumTipoAutor.None

            Me.Nombre = String.Empty
            Me.Companyia = String.Empty

            ' Clears the existing UnaUriVO objects in place instead of replacing them, so the
            ' WebPersonal and CorreoE setters do not run, no PropertyChanged is raised for them,
            ' and any outside reference to those objects sees them cleared.
            Me.WebPersonal.Reset()
            Me.CorreoE.Reset()

            Me.Comentarios = String.Empty
        End Sub

        ''' <summary>
        ''' Same as CreateNew; returns an object for which IsEmpty reports True as long as the
        ''' default role is None and a new UnaUriVO reports itself empty.
        ''' </summary>
        Public Shared Function Empty() As UnAutorVO
            Return CreateNew()
        End Function

        ''' <summary>
        ''' True only when every field is empty at once: role None, the three strings Nothing or "",
        ''' and both addresses reporting IsEmpty. A string of spaces counts as content here, unlike
        ''' in ToInforme.
        ''' </summary>
        Public Function IsEmpty() As Boolean
            Dim Vacio As Boolean = False

            Try

                ' The nested Ifs stop at the first non-empty field, so Vacio keeps its False start
                ' value unless all six tests pass.
                If Me.TipoDeAutor = Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.None Then
                    If String.IsNullOrEmpty(Me.Nombre) Then
                        If String.IsNullOrEmpty(Me.Companyia) Then
                            If Me.WebPersonal.IsEmpty Then
                                If Me.CorreoE.IsEmpty Then
                                    If String.IsNullOrEmpty(Me.Comentarios) Then
                                        Vacio = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                Throw
            End Try

            Return Vacio
        End Function

        ''' <summary>
        ''' Returns the bare name, possibly Nothing or empty, which is what lists and combo boxes
        ''' show when they display the object.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Nombre
        End Function

        'Para mostrar el contenido y los campos del objeto completo
        Public Function ToInforme() As String

            ' Builds a multi-line diagnostic text; each label is left-aligned to 25 characters by
            ' the {0,-25} format, for example " - Tipo" padded out and followed by ": [Autor]".
            Using Writer As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                Writer.WriteLine("----")
                ' DeclaringType is the class that declares this method, so the header reads
                ' "UnAutorVO" even when called on a derived instance.
                Writer.WriteLine("Clase [{0}]",
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Writer.WriteLine("{0,-25}: [{1}]", " - Tipo         ", Me.TipoDeAutor.ToString)
                ' IsNullOrWhiteSpace makes blank and whitespace-only names print as "Null /
                ' Empty", so the report does not show an empty pair of brackets.
                If String.IsNullOrWhiteSpace(Me.Nombre) Then
                    Writer.WriteLine("{0,-25}: [{1}]", " - Nombre       ", "Null / Empty")
                Else
                    Writer.WriteLine("{0,-25}: [{1}]", " - Nombre       ", Me.Nombre)
                End If
                Writer.WriteLine("{0,-25}", " - Web personal ")
                Writer.WriteLine(Me.WebPersonal.ToInforme)

                Writer.WriteLine("{0,-25}", " - CorreoE      ")
                Writer.WriteLine(Me.CorreoE.ToInforme)

                If String.IsNullOrWhiteSpace(Me.Companyia) Then
                    Writer.WriteLine("{0,-25}: [{1}]", " - Compañía     ", "Null / Empty")
                Else
                    Writer.WriteLine("{0,-25}: [{1}]", " - Compañía     ", Me.Companyia)
                End If
                If String.IsNullOrWhiteSpace(Me.Comentarios) Then
                    ' Uses Write instead of WriteLine, so the report ends without a trailing line
                    ' break.
                    Writer.Write("{0,-25}: [{1}]", " - Comentarios  ", "Null / Empty")
                Else
                    Writer.Write("{0,-25}: [{1}]", " - Comentarios  ", Me.Comentarios)
                End If

                Writer.Flush()
                Return Writer.ToString
            End Using
        End Function


        'Para que me devuelva los meta datos tipo DublinCore.
        Public Function ToListaDeValoresDublinCore() As String

            ' Produces unescaped "key=value" items, each indented by five spaces; a separator "; "
            ' plus a line break is placed before every item except the first, and one final line
            ' break closes the block.
            Using Writer As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                ' Tracks whether anything has been written yet, so the separator appears only
                ' between items. Example: Nombre "abc" and Companyia "xyz" give five spaces,
                ' "name=abc; ", a line break, five spaces, "cia=xyz", then the closing line break.
                Dim HuboInsercion As Boolean = False

                ' Nombre must not be Nothing here because its Length is read directly. No
                ' escaping is applied in this list.
                If Me.Nombre.Length > 0 Then
                    Writer.Write("    ") : Writer.Write(" name=" & Me.Nombre)
                    HuboInsercion = True
                End If

                ' Only the generated URI is listed; ZUriGenerada must not be Nothing because its
                ' Length is read directly.
                If Me.WebPersonal.ZUriGenerada.Length > 0 Then
                    If HuboInsercion Then Writer.WriteLine("; ")
                    Writer.Write("    ") : Writer.Write(" web=" & Me.WebPersonal.ZUriGenerada)
                    HuboInsercion = True
                End If

                If Me.CorreoE.ZUriGenerada.Length > 0 Then
                    If HuboInsercion Then Writer.WriteLine("; ")
                    Writer.Write("    ") : Writer.Write(" email=" & Me.CorreoE.ZUriGenerada)
                    HuboInsercion = True
                End If
                If Not String.IsNullOrEmpty(Me.Companyia) Then
                    If HuboInsercion Then Writer.WriteLine("; ")
                    Writer.Write("    ") : Writer.Write(" cia=" & Me.Companyia)
                    HuboInsercion = True
                End If

                ' Comments are always the last possible item, so HuboInsercion is not updated
                ' after writing them.
                If Not String.IsNullOrEmpty(Me.Comentarios) Then
                    If HuboInsercion Then Writer.WriteLine("; ")
                    Writer.Write("    ") : Writer.Write(" comments=" & Me.Comentarios)
                End If

                'Terminamos el bloque de etiquetas
                Writer.WriteLine()

                ' When every field is empty, the result is just the line break written above.
                Return Writer.ToString
            End Using

        End Function

#Region "Implementation of IDisposable"


        ''' <summary>
        ''' NonSerialized keeps the flag out of binary serialization, so a deserialized copy always
        ''' starts as not disposed.
        ''' </summary>
        <NonSerialized()>
        Private campoDisposedValue As Boolean 'To detect redundant calls

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The flag is set before any clearing, so a second call returns immediately and repeated
        ''' Dispose calls are harmless.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            If Me.campoDisposedValue Then : Return : End If
            Me.campoDisposedValue = True

            ' The encoding is released only on an explicit Dispose; the field clearing below runs
            ' for either argument value.
            If paramQuienMeLLama Then
                'Libero recursos Manejados explicitamente
                If (Me.XMLCodificacion IsNot Nothing) Then Me.XMLCodificacion = Nothing
                'Liberar otros objetos implementer IDisposable
            End If

            'Libero recursos no manejados de forma directa o los objetos que no implementan IDisposable
            Me.campoNombre = Nothing
            ' After this, Companyia and Comentarios are Nothing and both addresses are Nothing, so
            ' IsEmpty, ToInforme, the meta methods and the XML methods all read members that no
            ' longer exist.
            Me.campoCompanyia = Nothing
            Me.campoWebPersonal = Nothing
            Me.campoCorreoE = Nothing
            Me.campoComentarios = Nothing
            Me.campoTipoDeAutor = EnumTipoAutor.None
        End Sub

        ''' <summary>
        ''' Standard public entry point: disposes with managed cleanup and tells the garbage
        ''' collector not to run a finalizer for this object.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        ''' <summary>
        ''' Same output as ToMeta(True) but without the explanatory HTML comment lines.
        ''' </summary>
        Public Function ToMeta() As String
            Return ToMeta(False) 'Sin comentarios
        End Function

        ''' <summary>
        ''' Builds a single HTML meta tag whose name depends on the role: author, Publisher or
        ''' Contributor. The content attribute holds the same items as ToListaDeValoresDublinCore,
        ''' except that name, company and comments pass through MontarTextoParaNodoXhtml and the two
        ''' URIs are inserted as they are.
        ''' </summary>
        Public Function ToMeta(MostrarComentarios As Boolean) As String

            ' An empty instance produces no tag at all. The Length read below needs Nombre
            ' to be non-Nothing.
            If IsEmpty() Then Return String.Empty

            ' Cadena collects the content items; Texto receives the optional comments and the
            ' finished tag.
            Dim Cadena As New System.Text.StringBuilder(2048) 'Cadena donde me llegarán las propiedades
            Dim Texto As New System.Text.StringBuilder(2048)  'Cadena donde me llegará el texto completo

            'http://es.selfhtml.org/elementos/interior/metadaten.htm
            'NOTA. Si se va a generar con Char.ConvertFromUtf32(34) no hay que poner las secuencias de escape en nada
            Dim Comillas As Char = CChar(Char.ConvertFromUtf32(34))

            'Nombre
            If (Me.Nombre.Length > 0) Then
                ' The name item starts with a line break; each later item starts with "; " and a
                ' line break, so the items appear on separate lines inside the attribute value.
                Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" name=" & Dll_Infraestructura2024.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Nombre))
            End If
            'Personal Web
            If (WebPersonal.ZUriGenerada.Length > 0) Then
                Cadena.Append("; ") : Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" web=" & Me.WebPersonal.ZUriGenerada)
            End If
            'CorreoE
            If (CorreoE.ZUriGenerada.Length > 0) Then
                Cadena.Append("; ") : Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" email=" & Me.CorreoE.ZUriGenerada)
            End If
            'Compañia
            If (Not String.IsNullOrEmpty(Companyia)) Then
                Cadena.Append("; ") : Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" cia=" & Dll_Infraestructura2024.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Companyia))
                'Comentarios
            End If
            If (Not String.IsNullOrEmpty(Me.Comentarios)) Then
                Cadena.Append("; ") : Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" comments=" & Dll_Infraestructura2024.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Comentarios))
            End If

            ' An object that is not empty can still have role None, for example role None with
            ' Nombre "abc". In that case the items above are built and then discarded by returning
            ' String.Empty.
            Select Case Me.TipoDeAutor

                Case EnumTipoAutor.None
                    Return String.Empty 'OJO, salimos de la función

                Case EnumTipoAutor.Autor

                    If MostrarComentarios Then
                        Texto.Append("<!--  '  --> " & vbCrLf)
                        Texto.Append("<!-- Autor, El autor del documento  --> " & vbCrLf)
                    End If
                    ' With Comillas being the double quote, Nombre "abc" and role Autor yield:
                    ' <meta name="author" content=" followed by a line break, five spaces, name=
                    ' plus the converted name, then " />.
                    Texto.Append(String.Format("<meta name={0}author{0} content={0}{1}{0} />", Comillas, Cadena.ToString))

                Case EnumTipoAutor.Publicador

                    If MostrarComentarios Then
                        Texto.Append("<!--  '  --> " & vbCrLf)
                        Texto.Append("<!-- Publicador (editor), quien lo pone en la red  --> " & vbCrLf)
                    End If
                    Texto.Append(String.Format("<meta name={0}Publisher{0} content={0}{1}{0} />", Comillas, Cadena.ToString))

                Case EnumTipoAutor.Colaborador

                    If MostrarComentarios Then
                        Texto.Append("<!--  '  --> " & vbCrLf)
                        Texto.Append("<!-- Contribuidor (Contributor), alguien que contribuye a escribir el documento --> " & vbCrLf)
                    End If
                    Texto.Append(String.Format("<meta name={0}Contributor{0} content={0}{1}{0} />", Comillas, Cadena.ToString))

                ' Reached only for an EnumTipoAutor value not listed above, such as an integer
                ' cast into the enum; the thrown message names the module, the class, "ToMeta",
                ' the UTC time and the value received.
                Case Else

                    Using Writer As New System.IO.StringWriter
                        Writer.Write("ERROR EN:")
                        Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                        Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                        Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                        Writer.WriteLine(".")
                        Writer.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                        Writer.WriteLine("DESCRIPCION  : ")
                        Writer.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                        Writer.WriteLine("Valor recibido : {0} ", Me.TipoDeAutor.ToString)
                        Writer.WriteLine("Este error se ha producido porque se han modificado los miembros")
                        Writer.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                        Writer.WriteLine("/Eof")
                        Throw New System.ComponentModel.InvalidEnumArgumentException(Writer.ToString)
                    End Using

            End Select

            ' Holds the optional comment lines plus exactly one meta tag, since each role case
            ' appends one tag.
            Return Texto.ToString
        End Function


        'Para que me devuelva los meta datos tipo DublinCore.
        Public Function ToMetaDublinCore() As String
            ' Same output as ToMetaDublinCore(True) but without the explanatory HTML comment
            ' lines.
            Return ToMetaDublinCore(False) 'Sin comentarios
        End Function

        ''' <summary>
        ''' Same item layout and escaping as ToMeta, but the tag names follow the Dublin Core
        ''' scheme: DC.creator, DC.publisher or DC.contributor.
        ''' </summary>
        Public Function ToMetaDublinCore(MostrarComentarios As Boolean) As String

            ' Returns an empty string for a fully empty object before any item is built.
            If IsEmpty() Then Return String.Empty

            Dim Cadena As New System.Text.StringBuilder(2048) 'Cadena donde me llegarán las propiedades
            Dim Texto As New System.Text.StringBuilder(2048)  'Cadena donde me llegará el texto completo

            'http://es.selfhtml.org/elementos/interior/metadaten.htm
            'NOTA. Si se va a generar con Char.ConvertFromUtf32(34) no hay que poner las secuencias de escape en nada
            Dim Comillas As Char = CChar(Char.ConvertFromUtf32(34))

            'Nombre
            If (Me.Nombre.Length > 0) Then
                Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" name=" & Dll_Infraestructura2024.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Nombre))
            End If
            'Personal Web
            If (WebPersonal.ZUriGenerada.Length > 0) Then
                Cadena.Append("; ") : Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" web=" & Me.WebPersonal.ZUriGenerada)
            End If
            'CorreoE
            If (CorreoE.ZUriGenerada.Length > 0) Then
                Cadena.Append("; ") : Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" email=" & Me.CorreoE.ZUriGenerada)
            End If
            'Compañia
            If (Not String.IsNullOrEmpty(Companyia)) Then
                Cadena.Append("; ") : Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" cia=" & Dll_Infraestructura2024.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Companyia))
            End If
            'Comentarios
            If (Not String.IsNullOrEmpty(Me.Comentarios)) Then
                Cadena.Append("; ") : Cadena.Append(vbCrLf)
                Cadena.Append("    ") : Cadena.Append(" comments=" & Dll_Infraestructura2024.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Comentarios))
            End If

            Select Case Me.TipoDeAutor

                Case EnumTipoAutor.Autor

                    If MostrarComentarios Then
                        Texto.Append("<!--  '  --> " & vbCrLf)
                        Texto.Append("<!-- Autor, El autor del documento  --> " & vbCrLf)
                    End If
                    ' For role Autor with only Nombre "abc" the result is <meta name="DC.creator"
                    ' content=" then a line break, five spaces, name= plus the converted name,
                    ' then " />.
                    Texto.Append(String.Format("<meta name={0}DC.creator{0} content={0}{1}{0} />", Comillas, Cadena.ToString))

                Case EnumTipoAutor.Publicador

                    If MostrarComentarios Then
                        Texto.Append("<!--  '  --> " & vbCrLf)
                        Texto.Append("<!-- Publicador (editor), quien lo pone en la red  --> " & vbCrLf)
                    End If
                    Texto.Append(String.Format("<meta name={0}DC.publisher{0} content={0}{1}{0} />", Comillas, Cadena.ToString))

                Case EnumTipoAutor.Colaborador

                    If MostrarComentarios Then
                        Texto.Append("<!--  '  --> " & vbCrLf)
                        Texto.Append("<!-- Contribuidor, alguien que contribuye en el documento --> " & vbCrLf)
                    End If
                    Texto.Append(String.Format("<meta name={0}DC.contributor{0} content={0}{1}{0} />", Comillas, Cadena.ToString))

                ' Unlike ToMeta, this case does not return early; Texto stays empty and the method
                ' returns String.Empty at the end.
                Case EnumTipoAutor.None
                    'No hay nada que contar, es decir esta clase no está definida

                Case Else
                    Using Writer As New System.IO.StringWriter
                        Writer.Write("ERROR EN:")
                        Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                        Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                        Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                        Writer.WriteLine(".")
                        Writer.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                        Writer.WriteLine("DESCRIPCION  : ")
                        Writer.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                        Writer.WriteLine("Valor recibido : {0} ", Me.TipoDeAutor.ToString)
                        Writer.WriteLine("Este error se ha producido porque se han modificado los miembros")
                        Writer.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                        Writer.WriteLine("/Eof")
                        Throw New System.ComponentModel.InvalidEnumArgumentException(Writer.ToString)
                    End Using
            End Select

            ' Either empty (empty object or role None) or one meta tag, optionally preceded by the
            ' two comment lines.
            Return Texto.ToString
        End Function

#Region "Serialización XML"


        ''' <summary>
        ''' Set to Encoding.Unicode (UTF-16 little-endian) by both constructors and used both to
        ''' read files in XMLOpenFile and to write them in XMLSaveFile and XMLToCadena; Dispose sets
        ''' it to Nothing.
        ''' </summary>
        Private _XMLCodificacion As System.Text.Encoding
        Private Property XMLCodificacion() As System.Text.Encoding
            Get
                Return _XMLCodificacion
            End Get
            Set(ByVal value As System.Text.Encoding)
                _XMLCodificacion = value
            End Set
        End Property

        ''' <summary>
        ''' Always returns "UnAutorVO", because DeclaringType refers to this class and not to the
        ''' runtime type; XMLToCadena uses it as the root element name.
        ''' </summary>
        Friend Function XMLGetNombreNodoRaiz() As String
            Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        End Function

        ''' <summary>
        ''' Text for the XML comment placed after the root start tag: a leading line break, the UTC
        ''' generation time, the class name and a contact line, each indented by five spaces. The
        ''' four trailing spaces line up the comment's closing marker with the indented elements.
        ''' </summary>
        Friend Function XMLGetTextoComentarioFichero() As String
            Using Writer As New System.IO.StringWriter
                Writer.WriteLine("")
                Writer.WriteLine("     ............................................................ ")
                Writer.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", DateAndTime.Now.ToUniversalTime)
                Writer.WriteLine("     Generado por la clase: {0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Writer.WriteLine("     Autor: mailto:administrador@autor.example")
                Writer.WriteLine("     ............................................................ ")
                ' Writer.Flush is not needed for a StringWriter; the text is complete once
                ' ToString is called.
                Writer.Write("    ")
                Writer.Flush()
                Return Writer.ToString
            End Using
        End Function

        ''' <summary>
        ''' Reads the whole file, loads this object from it through XMLFromCadena, and returns the
        ''' raw text that was read. The previous field values are replaced even by a file that lacks
        ''' some elements, because XMLFromCadena resets first.
        ''' </summary>
        Public Function XMLOpenFile(ByVal paramNombreFicheroXML As String) As String

            Try

                Dim Documento As String = String.Empty
                ' The two-argument StreamReader still detects a byte-order mark, so a file with a
                ' UTF-8 or UTF-16 BOM is decoded correctly; without a BOM it is read as UTF-16.
                Using Lector As New System.IO.StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                    Documento = Lector.ReadToEnd
                End Using
                ' Malformed XML makes XMLFromCadena throw XmlException, which the general Catch
                ' below wraps, so no file text is returned for it.
                Me.XMLFromCadena(Documento)
                Return Documento

            Catch ex As System.IO.FileNotFoundException
                ' This handler must come before the general Catch, or a missing file would be
                ' reported as a plain System.Exception; the original exception is kept as
                ' InnerException.
                Using Writer As New System.IO.StringWriter
                    Writer.Write("ERROR EN:")
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    Writer.WriteLine(".")
                    Writer.WriteLine("MENSAJE DEL SISTEMA: ")
                    Writer.WriteLine(ex.Message)
                    Writer.WriteLine("/Eof")
                    Throw New System.IO.FileNotFoundException(Writer.ToString, ex)
                End Using

            Catch ex As Exception
                ' Any other failure, including a malformed document or an unknown role name, is
                ' rethrown as System.Exception with a formatted message and the original as
                ' InnerException.
                Using Writer As New System.IO.StringWriter
                    Writer.Write("ERROR EN:")
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    Writer.WriteLine(".")
                    Writer.WriteLine("MENSAJE DEL SISTEMA: ")
                    Writer.WriteLine(ex.Message)
                    Writer.WriteLine("/Eof")
                    Throw New System.Exception(Writer.ToString, ex)
                End Using
            End Try
        End Function

        ''' <summary>
        ''' Writes the commented form from XMLToDocumento, including the XML declaration, to the
        ''' given path. FileMode.Create replaces any existing file.
        ''' </summary>
        Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)

            Try

                ' The document is built before the file is opened, so a serialization error leaves
                ' an existing file untouched.
                Dim Documento As String = Me.XMLToDocumento

                Dim EscritorStream As System.IO.FileStream = New System.IO.FileStream(paramNombreFicheroXML, System.IO.FileMode.Create)
                ' Disposing the StreamWriter also closes the FileStream it wraps. Encoding.Unicode
                ' makes the writer emit a UTF-16 byte-order mark ahead of the text.
                Using Escritor As New System.IO.StreamWriter(EscritorStream, Me.XMLCodificacion)
                    Escritor.Write(Documento)
                End Using

            Catch ex As Exception
                Using Writer As New System.IO.StringWriter
                    Writer.Write("ERROR EN:")
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    Writer.WriteLine(".")
                    Writer.WriteLine("MENSAJE DEL SISTEMA: ")
                    Writer.WriteLine(ex.Message)
                    Writer.WriteLine("/Eof")
                    Throw New System.Exception(Writer.ToString, ex)
                End Using
            End Try
        End Sub

        ''' <summary>
        ''' Asks the user for a target path with the WPF save dialog and saves there; cancelling
        ''' does nothing. Errors from XMLSaveFile arrive already wrapped and are wrapped again here,
        ''' so the message nests two "ERROR EN" blocks.
        ''' </summary>
        Public Sub XMLSaveFileDialog()

            Try
                Dim MiDialogo As New Microsoft.Win32.SaveFileDialog

                ' Default file extension
                MiDialogo.DefaultExt = ".xml"

                ' Filter files by extension
                MiDialogo.Filter = "xml documents (.xml)|*.xml"

                Dim NombreFichero As String
                ' ShowDialog returns a nullable Boolean; comparing it with True is true only when
                ' the user confirms, so both False and Nothing skip the save.
                If MiDialogo.ShowDialog = True Then
                    'Coger el nombre de fichero que me pasa el diálogo
                    NombreFichero = MiDialogo.FileName
                    Me.XMLSaveFile(NombreFichero)
                End If
            Catch ex As Exception
                Using Writer As New System.IO.StringWriter
                    Writer.Write("ERROR EN:")
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    Writer.WriteLine(".")
                    Writer.WriteLine("MENSAJE DEL SISTEMA: ")
                    Writer.WriteLine(ex.Message)
                    Writer.WriteLine("/Eof")
                    Throw New System.Exception(Writer.ToString, ex)
                End Using
            End Try
        End Sub

        ''' <summary>
        ''' Lets the user pick a file with the WPF open dialog and loads this object from it; the
        ''' text returned by XMLOpenFile is discarded.
        ''' </summary>
        Public Sub XMLOpenFileDialog()

            Try
                Dim MiDialogo As New Microsoft.Win32.OpenFileDialog

                ' Default file extension
                MiDialogo.DefaultExt = ".xml"

                ' Filter files by extension
                MiDialogo.Filter = "Xml documents (.xml)|*.xml"

                Dim NombreFichero As String
                If MiDialogo.ShowDialog = True Then
                    'Coger el nombre de fichero que me pasa el diálogo
                    NombreFichero = MiDialogo.FileName
                    ' Failures from XMLOpenFile are already wrapped, so the exception that leaves
                    ' this method carries two nested formatted messages.
                    Me.XMLOpenFile(NombreFichero)
                End If
            Catch ex As Exception
                Using Writer As New System.IO.StringWriter
                    Writer.Write("ERROR EN:")
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    Writer.WriteLine(".")
                    Writer.WriteLine("MENSAJE DEL SISTEMA: ")
                    Writer.WriteLine(ex.Message)
                    Writer.WriteLine("/Eof")
                    Throw New System.Exception(Writer.ToString, ex)
                End Using
            End Try
        End Sub

        ''' <summary>
        ''' Produces the form intended for files: XML declaration plus the generation comment.
        ''' </summary>
        Public Function XMLToDocumento() As String

            Try
                Return Me.XMLToCadena(True) 'With Comments
            Catch ex As Exception
                Using Writer As New System.IO.StringWriter
                    Writer.Write("ERROR EN:")
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    Writer.WriteLine(".")
                    Writer.WriteLine("MENSAJE DEL SISTEMA: ")
                    Writer.WriteLine(ex.Message)
                    Writer.WriteLine("/Eof")
                    Throw New System.Exception(Writer.ToString, ex)
                End Using
            End Try
        End Function

        ''' <summary>
        ''' Produces the compact form without XML declaration or comment, suited for storing inside
        ''' another document or a database field.
        ''' </summary>
        Public Function XMLToCadena() As String
            Return Me.XMLToCadena(False)  'NO Mostrar comentarios
        End Function

        ''' <summary>
        ''' Serializes all fields into a MemoryStream with an XmlWriter and returns the stream's
        ''' text. Nothing strings become empty elements, and both addresses are written as nested
        ''' elements, never as bare text.
        ''' </summary>
        Public Function XMLToCadena(paramMostrarComentarios As Boolean) As String

            ' Assigning to the function name sets the return value used if nothing else is
            ' assigned.
            XMLToCadena = String.Empty

            Try
                'Cuando serializo es conveniente imponer las reglas de mayor a menor generalidad
                Dim Stream As New System.IO.MemoryStream(1024)
                ' The declaration is omitted by default and switched back on only when comments
                ' are requested. The encoding given here is the one named in the declaration.
                Dim Ajustes As New System.Xml.XmlWriterSettings With {
                                                                          .Indent = True,
                                                                          .IndentChars = "    ",
                                                                          .ConformanceLevel = System.Xml.ConformanceLevel.Document,
                                                                          .Encoding = Me.XMLCodificacion,
                                                                          .OmitXmlDeclaration = True
                                                                      }

                'Por defecto, si genero un documento en cadena, no lo quiero con comentarios que pueda ponerle una tercera
                'aplicación, por ejemplo, para almacenarlo en una bbdd, etc...
                If paramMostrarComentarios Then
                    Ajustes.OmitXmlDeclaration = False
                End If

                Using Escritor As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(Stream, Ajustes)

                    'Hay que marcar la codificación, previamente en la variable Ajustes
                    'Para establecer el texto

                    'Poner la raiz
                    Escritor.WriteStartElement(Me.XMLGetNombreNodoRaiz)

                    If paramMostrarComentarios Then
                        Escritor.WriteComment(Me.XMLGetTextoComentarioFichero)
                    End If

                    'Sección de las propiedades
                    Escritor.WriteElementString(XML_Nodo_NOMBRE, Me.Nombre)
                    ' Element name "Company" differs from the property name Companyia;
                    ' XMLFromCadena matches on this same constant.
                    Escritor.WriteElementString(XML_Nodo_Company, Me.Companyia)
                    'Este no está en formato de cadena
                    Escritor.WriteStartElement(XML_Nodo_WebPersonal)
                    ' ZDireccionSalida and ZDireccionLlegada are written before the mode and the
                    ' generated URI; the reader does not depend on this order because it matches
                    ' child elements by name.
                    Escritor.WriteElementString(XML_Nodo_Direccion_Salida, Me.WebPersonal.ZDireccionSalida)
                    Escritor.WriteElementString(XML_Nodo_Direccion_Llegada, Me.WebPersonal.ZDireccionLlegada)
                    ' The mode is stored as the ETipoDireccion member name, which XMLFromCadena
                    ' turns back into the value with Enum.Parse.
                    Dim Modo As String = Me.WebPersonal.ZTipoDireccionQueSeGenera.ToString
                    Escritor.WriteElementString(XML_Nodo_TipoDeDireccionQueSeGenera, Modo)
                    Escritor.WriteElementString(XML_Nodo_Uri_Generada, Me.WebPersonal.ZUriGenerada)
                    Escritor.WriteEndElement()

                    'Este no está en formato de cadena
                    Escritor.WriteStartElement(XML_Nodo_CorreoE)
                    Escritor.WriteElementString(XML_Nodo_Direccion_Salida, Me.CorreoE.ZDireccionSalida)
                    Escritor.WriteElementString(XML_Nodo_Direccion_Llegada, Me.CorreoE.ZDireccionLlegada)
                    Modo = Me.CorreoE.ZTipoDireccionQueSeGenera.ToString
                    Escritor.WriteElementString(XML_Nodo_TipoDeDireccionQueSeGenera, Modo)
                    Escritor.WriteElementString(XML_Nodo_Uri_Generada, Me.CorreoE.ZUriGenerada)
                    Escritor.WriteEndElement()

                    Escritor.WriteElementString(XML_Nodo_Comentarios, Me.Comentarios)
                    ' The role is written as its enum name, for example "Colaborador";
                    ' XMLFromCadena accepts only the four names it lists.
                    Escritor.WriteStartElement(XML_Nodo_TipoAutor)
                    Escritor.WriteString(Me.TipoDeAutor.ToString)

                    ' The first call closes TipoAutor and the second closes the root element.
                    Escritor.WriteEndElement()
                    Escritor.WriteEndElement()

                    ' Flush pushes everything buffered in the XmlWriter into the MemoryStream
                    ' before it is read back.
                    Escritor.Flush()

                    'Linea vital para que el proceso de serialización funcione!!! 
                    Dim ls As New System.IO.StreamReader(Stream)
                    ' After writing, the stream position is at the end, so without this Seek
                    ' ReadToEnd would return an empty string. The reader is created before the
                    ' Seek but reads nothing until ReadToEnd.
                    Stream.Seek(0, System.IO.SeekOrigin.Begin)
                    XMLToCadena = ls.ReadToEnd

                End Using

            Catch ex As Exception
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Replaces this object's state with the contents of an XML string, matching root children
        ''' by element name. Unknown elements are ignored, and a repeated element overwrites the
        ''' earlier one because its setter simply runs again.
        ''' </summary>
        Public Sub XMLFromCadena(ByVal paramUnaCadenaXML As String)

            ' The parameter name in the exception is "UnaCadenaXML", not the actual parameter
            ' name.
            If paramUnaCadenaXML Is Nothing Then
                Throw New ArgumentNullException("UnaCadenaXML", "La [cadena] con el documento XML no puede ser nothing")
            End If

            ' An empty string is accepted and leaves the object reset without parsing.
            If paramUnaCadenaXML.Length = 0 Then
                Me.Reset()
                Return
            End If

            ' Resetting before parsing means any field missing from the XML ends up empty.
            Me.Reset()

            ' LoadXml does not keep whitespace-only text nodes by default, so the loop below sees
            ' only the element children of the root. DocumentElement cannot be Nothing after a
            ' successful load, because a document without a root makes LoadXml throw.
            Dim xmlDokument As New System.Xml.XmlDocument
            Try
                ' Malformed text makes LoadXml throw XmlException, and the Catch below rethrows
                ' it unchanged, with the object already reset. An InvalidCastException is
                ' swallowed, possibly after some fields were already assigned.
                xmlDokument.LoadXml(paramUnaCadenaXML)

                'Buscar todos los elementos hijo del raiz que me permitan una ejecución más rápida del programa
                'Usar un único enumerador
                Dim BuscadorRaiz As IEnumerator = xmlDokument.DocumentElement.ChildNodes.GetEnumerator

                'Entonces ya puedo buscar en un bucle cada propiedad en el fichero de entrada y asignársela
                Dim Nodo As System.Xml.XmlNode

                'En este XML, hay nodos Text que no es necesario
                While BuscadorRaiz.MoveNext

                    ' Each check below is a separate If, so every node is compared against all
                    ' names; at most one of them can match.
                    Nodo = DirectCast(BuscadorRaiz.Current, System.Xml.XmlNode)

                    If String.Equals(Nodo.Name, XML_Nodo_NOMBRE) Then
                        Me.Nombre = Nodo.InnerText
                    End If

                    If String.Equals(Nodo.Name, XML_Nodo_Company) Then
                        Me.Companyia = Nodo.InnerText
                    End If

                    If String.Equals(Nodo.Name, XML_Nodo_Comentarios) Then
                        Me.Comentarios = Nodo.InnerText
                    End If

                    ' The role text is compared case-sensitively with the enum member names, so
                    ' "autor" in lowercase falls into Case Else.
                    If String.Equals(Nodo.Name, XML_Nodo_TipoAutor) Then
                        Dim ValorProvisional As String = Nodo.InnerText
                        Select Case ValorProvisional
                            Case Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.Autor.ToString
                                Me.TipoDeAutor = Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.Autor

                            Case Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.Colaborador.ToString
                                Me.TipoDeAutor = Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.Colaborador

                            Case Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.None.ToString
                                Me.TipoDeAutor = Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.None

                            Case Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.Publicador.ToString
                                Me.TipoDeAutor = Global.Wpf_Dll_Libreria_2024.LayerModelo.EnumTipoAutor.Publicador

                            Case Else
                                Using Writer As New System.IO.StringWriter
                                    Writer.Write("ERROR EN:")
                                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                                    Writer.WriteLine(".")
                                    Writer.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                                    Writer.WriteLine("DESCRIPCION  : ")
                                    Writer.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                                    Writer.WriteLine("Valor recibido : {0} ", ValorProvisional.ToString)
                                    Writer.WriteLine("Este error se ha producido porque se han modificado los miembros")
                                    Writer.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                                    Writer.WriteLine("/Eof")
                                    ' InvalidEnumArgumentException is neither XmlException nor
                                    ' InvalidCastException, so it reaches the general Catch and
                                    ' leaves the method wrapped in System.Exception.
                                    Throw New System.ComponentModel.InvalidEnumArgumentException(Writer.ToString)
                                End Using
                        End Select
                    End If

                    'Este campo tiene subcampos
                    If String.Equals(Nodo.Name, XML_Nodo_WebPersonal) Then

                        ' Accepts two shapes: a compact <WebPersonal>uri</WebPersonal> whose
                        ' single child is text, or the nested form that XMLToCadena writes.
                        Dim SubNodos As System.Xml.XmlNodeList
                        SubNodos = Nodo.ChildNodes

                        'Comprobar si sólo tiene un nodo texto
                        For Each SubNodo As System.Xml.XmlNode In SubNodos
                            'Consulto el primer nodo tipo texto (que será el primero, pues no admite otro texto)
                            If SubNodos.Count = 1 AndAlso SubNodo.NodeType = Xml.XmlNodeType.Text Then
                                ' Only in the compact shape is the element's whole text taken as
                                ' the generated URI; the mode and both directions keep the values
                                ' set by Reset.
                                Me.WebPersonal.ZUriGenerada = Nodo.InnerText
                                Exit For
                            Else
                                ' Child elements are matched by name in any order; unrecognised
                                ' children are skipped.
                                If String.Equals(SubNodo.Name, XML_Nodo_Direccion_Salida) Then
                                    Me.WebPersonal.ZDireccionSalida = SubNodo.InnerText
                                End If
                                If String.Equals(SubNodo.Name, XML_Nodo_Direccion_Llegada) Then
                                    Me.WebPersonal.ZDireccionLlegada = SubNodo.InnerText
                                End If
                                If String.Equals(SubNodo.Name, XML_Nodo_TipoDeDireccionQueSeGenera) Then
                                    Dim ValorProvisional As String = SubNodo.InnerText
                                    ' Enum.Parse is case-sensitive here and also accepts numeric
                                    ' strings; an empty or unknown name throws ArgumentException,
                                    ' which the general Catch wraps, leaving any fields already
                                    ' read in place.
                                    Dim Modo As Global.Wpf_Dll_Libreria_2024.LayerModelo.ETipoDireccion = CType([Enum].Parse(GetType(Global.Wpf_Dll_Libreria_2024.LayerModelo.ETipoDireccion), ValorProvisional), Global.Wpf_Dll_Libreria_2024.LayerModelo.ETipoDireccion)
                                    Me.WebPersonal.ZTipoDireccionQueSeGenera = Modo
                                End If
                                If String.Equals(SubNodo.Name, XML_Nodo_Uri_Generada) Then
                                    Me.WebPersonal.ZUriGenerada = SubNodo.InnerText
                                End If
                            End If
                        Next

                    End If

                    'Este campo tiene subcampos
                    If String.Equals(Nodo.Name, XML_Nodo_CorreoE) Then

                        ' Same parsing as WebPersonal, applied to the e-mail address object.
                        Dim SubNodos As System.Xml.XmlNodeList
                        SubNodos = Nodo.ChildNodes

                        'Comprobar si sólo tiene un nodo texto
                        For Each SubNodo As System.Xml.XmlNode In SubNodos
                            'Consulto el primer nodo tipo texto (que será el primero, pues no admite otro texto)
                            If SubNodos.Count = 1 AndAlso SubNodo.NodeType = Xml.XmlNodeType.Text Then
                                ' In the compact shape the element's whole text becomes the
                                ' generated URI of CorreoE.
                                Me.CorreoE.ZUriGenerada = Nodo.InnerText
                                Exit For
                            Else
                                If String.Equals(SubNodo.Name, XML_Nodo_Direccion_Salida) Then
                                    Me.CorreoE.ZDireccionSalida = SubNodo.InnerText
                                End If
                                If String.Equals(SubNodo.Name, XML_Nodo_Direccion_Llegada) Then
                                    Me.CorreoE.ZDireccionLlegada = SubNodo.InnerText
                                End If
                                If String.Equals(SubNodo.Name, XML_Nodo_TipoDeDireccionQueSeGenera) Then
                                    Dim ValorProvisional As String = SubNodo.InnerText
                                    ' Same Enum.Parse rules as for WebPersonal: case-sensitive
                                    ' names or numeric strings, otherwise an exception.
                                    Dim Modo As Global.Wpf_Dll_Libreria_2024.LayerModelo.ETipoDireccion = CType([Enum].Parse(GetType(Global.Wpf_Dll_Libreria_2024.LayerModelo.ETipoDireccion), ValorProvisional), Global.Wpf_Dll_Libreria_2024.LayerModelo.ETipoDireccion)
                                    Me.CorreoE.ZTipoDireccionQueSeGenera = Modo
                                End If
                                If String.Equals(SubNodo.Name, XML_Nodo_Uri_Generada) Then
                                    Me.CorreoE.ZUriGenerada = SubNodo.InnerText
                                End If
                            End If
                        Next

                    End If

                End While

            Catch ex As System.Xml.XmlException
                'Cuando el texto no es XML bien formado o no tiene nodo raíz
                'Se relanza, para que el llamador sepa que no se ha leído nada
                Throw

            Catch ex As InvalidCastException
                'Cuando es un nodo sin elementos
                'En este caso, no hay que hacer nada
                Return

            Catch ex As Exception
                ' Everything not handled above, including the role and mode parsing errors, leaves
                ' the method as a System.Exception whose message names the method and keeps the
                ' original as InnerException.
                Using Writer As New System.IO.StringWriter
                    Writer.Write("ERROR EN:")
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Writer.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    Writer.WriteLine(".")
                    Writer.WriteLine("MENSAJE DEL SISTEMA: ")
                    Writer.WriteLine(ex.Message)
                    Writer.WriteLine("/Eof")
                    Throw New System.Exception(Writer.ToString, ex)
                End Using
            End Try
        End Sub

#End Region

    End Class
End Namespace
