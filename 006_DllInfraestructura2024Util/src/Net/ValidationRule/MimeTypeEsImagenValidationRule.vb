Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Net.Mime
Namespace Net.ValidationRule
''' <summary>
''' WPF validation rule that judges a FileInfo as an image only by the media types registered for
''' its extension. Only the extension string is looked up, so the file is never opened. Every
''' Validate call overwrites ResultadoValidacion, so an instance shared between bindings reports
''' only the latest call.
''' </summary>
Public Class MimeTypeEsImagenValidationRule
    Inherits System.Windows.Controls.ValidationRule
    Implements IDisposable


    ''' <summary>
    ''' Resultado de la validación
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ResultadoValidacion As ValidationResult

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value>
    ''' En el caso de no tener un valor Null, es decir que se le ha llamado
    ''' un validador, copiamos los valores a 
    ''' <see cref="ResultadoValidacion"></see>
    ''' </value>
    Public WriteOnly Property SetResultadoValidacion As ValidationResult
        Set(value As ValidationResult)
            ' Nothing is never stored. It is replaced by an invalid result saying Validate has not
            ' run. A non-null value is copied into a new ValidationResult, so the caller's
            ' instance is not the one kept.
            If value Is Nothing Then
                Me._ResultadoValidacion = New ValidationResult(False, $"Proceso [Validate] de la clase [{MethodBase.GetCurrentMethod().DeclaringType.Name}] no ha sido ejecutado")
            Else
                Me._ResultadoValidacion = New ValidationResult(value.IsValid, value.ErrorContent)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Verdadero o Falso en función del resultado de validación
    ''' </summary>
    ReadOnly Property IsValid As Boolean
        Get
            '	Voy a hacer algo muy peligroso. Como este valor hay que establecerlo 
            '	D E S P U E S  de llamar a la función Validate, pero programo de forma
            '	defensiva, es decir, puedes olvidarte de llamar a la función de 
            '	validación, y haxel un truco valiéndome de la inialización en el go los campos
            '	de clase
            If Me.ResultadoValidacion Is Nothing Then
                Return False
            Else
                ' Until the first Validate call this reads the ValidationResult.ValidResult set in
                ' the constructor, so it returns True.
                Return Me.ResultadoValidacion.IsValid
            End If
        End Get
    End Property

    ''' <summary>
    ''' Constructor 
    ''' </summary>
    Sub New()
        '	Inicalización de campos de clase
        Me._ResultadoValidacion = ValidationResult.ValidResult
    End Sub


    ''' <summary>
    ''' Builds the ErrorContent text. Parts that are null or whitespace are skipped. The error name
    ''' is written before the file name, even though it is the later parameter. True is padded to
    ''' five characters to line up with False. Example: True, "C:\a.png", Nothing, "" gives " **
    ''' Imagen True  | C:\a.png | ".
    ''' </summary>
    Private Function ComponerMensajeParaErrorContent(ByVal paramIsValid As Boolean,
                                                     ByVal paramNombreImagen As String,
                                                     ByVal paramNombreDelError As String,
                                                     ByVal paramDescripcionDelProblema As String) As String
        Using swLocal As StringWriter = New StringWriter()
            swLocal.Write(" ** Imagen {0,-5} |", paramIsValid.ToString)

            '	Comentario de valor
            If Not String.IsNullOrWhiteSpace(paramNombreDelError) Then
                swLocal.Write(" {0} |", paramNombreDelError)
            End If
            If Not String.IsNullOrWhiteSpace(paramNombreImagen) Then
                swLocal.Write(" {0} |", paramNombreImagen)
            End If
            If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
                swLocal.Write(" {0} ", paramDescripcionDelProblema)
            End If
            swLocal.Write(" ")
            swLocal.Flush()
            Return (swLocal.ToString)
        End Using
    End Function

    ''' <summary>
    ''' Implementa la validación
    ''' </summary>
    ''' <param name="paramValue"></param>
    ''' <param name="paramCultureInfo"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Programación defensiva, es decir previsoras de futuras secuelas
    ''' <list type="number">
    ''' <item         >
    ''' Si el argumento <paramref name="paramValue"/> es Nothing, se crea un
    ''' <see cref="ValidationResult">ValidationResult</see>, se trata usando la función
    ''' <see cref="ComponerMensajeParaErrorContent(Boolean)"></see> y se 
    ''' retorna un objeto ValidationResult
    ''' </item>
    ''' <item         >
    ''' Si el argumento <paramref name="paramCultureInfo"/> es Nothing, se setea el valor
    ''' con <see cref="CultureInfo.CurrentCulture"></see>
    ''' </item>
    ''' <item         >
    ''' El objeto que se esta procesando, el se envuelve en un try ... catch
    ''' y de haber alguna excepción se trata el objeto y se prepara un objeto
    ''' para la retorno
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult
        Dim fileinfoLocal As FileInfo

        '	si el valor que se recibe como argumento es Nothing
        If (paramValue Is Nothing) Then
            Dim valicationResellt As ValidationResult
            Dim esValido As Boolean
            Dim content As String

            esValido = False
            ' There is no file to name, so the method name "Validate" goes in the file-name slot.
            content = Me.ComponerMensajeParaErrorContent(esValido, MethodBase.GetCurrentMethod.Name, "ArgumentNullException", "El objeto [value] que debería contener un objeto [FileInfo], tiene un valor [Nothing]")
            valicationResellt = New ValidationResult(esValido, content)
            Me.SetResultadoValidacion = valicationResellt
            Return (Me.ResultadoValidacion)
        End If

        '	Comprobamos el valor del argumento que se recibe
        If (paramCultureInfo Is Nothing) Then
            paramCultureInfo = System.Globalization.CultureInfo.CurrentCulture
        End If

        Try
            ' DirectCast accepts only a FileInfo or a derived type. A path string is not
            ' converted; it ends in the catch as an InvalidCastException.
            fileinfoLocal = DirectCast(paramValue, FileInfo)
        Catch ex As Exception
            Dim resultadoLocal As ValidationResult
            Dim esValido As Boolean
            Dim content As String

            esValido = False
            content = Me.ComponerMensajeParaErrorContent(esValido, Nothing, ex.GetType.ToString, "ERROR - Problemas de conversion " & ex.Message)
            resultadoLocal = New ValidationResult(esValido, content)
            Me.SetResultadoValidacion = resultadoLocal
            Return (Me.ResultadoValidacion)
        End Try

        ' The FileInfo overload sets ResultadoValidacion itself, and its result is returned
        ' unchanged.
        Return (Me.Validate(fileinfoLocal))
    End Function


    ''' <summary>
    ''' Valida que un objeto File corresponde o no a una imagen
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo"></param>
    ''' <returns>
    ''' Devuelve un objeto <see cref="ValidationResult">ValidationResult</see>
    ''' </returns>
    Overloads Function Validate(ByVal paramNombreFicheroFileInfo As FileInfo) As ValidationResult
        Try
            '	Si falta el argumento
            If (paramNombreFicheroFileInfo Is Nothing) Then
                ' Thrown so that the ArgumentNullException catch builds the result. The general
                ' catch reads FullName and would throw again on a null argument.
                Throw New ArgumentNullException
            End If

            Dim isImage As Boolean

            '	Analizo el objeto File
            isImage = False
            Using internetMimeTypeLocal As InternetMimeType = New InternetMimeType
                ' FileInfo.Extension includes the leading dot, for example ".JPG", and is empty
                ' when the name has no extension.
                internetMimeTypeLocal.BuscarTiposMime(paramNombreFicheroFileInfo.Extension)
                ' An extension may map to several media types. The first one whose main type is
                ' "image", compared without regard to case, decides, and the loop stops there. An
                ' empty list leaves isImage False.
                For Each item As MimeTypeVO In internetMimeTypeLocal.ListaMimeTypesEncontrados
                    If (String.Equals(item.TipoMimePrincipal, "image", StringComparison.OrdinalIgnoreCase)) Then
                        isImage = True

                        Dim resultadoLocal As ValidationResult
                        Dim contenido As String

                        contenido = Me.ComponerMensajeParaErrorContent(isImage, paramNombreFicheroFileInfo.FullName, Nothing, String.Empty)
                        resultadoLocal = New ValidationResult(isImage, contenido)
                        Me.SetResultadoValidacion = resultadoLocal
                        Exit For
                    End If
                Next
                '	no es imagen
                If (isImage = False) Then
                    Dim resultadoLocal As ValidationResult
                    Dim contenido As String

                    isImage = False

                    contenido = Me.ComponerMensajeParaErrorContent(isImage, paramNombreFicheroFileInfo.FullName, Nothing, $"No es una imagen ")
                    resultadoLocal = New ValidationResult(isImage, contenido)
                    Me.SetResultadoValidacion = resultadoLocal
                End If
            End Using

        Catch ex As MimeTypeException
            ' A missing extension, an unregistered extension, None and ExcepcionNoControlada give
            ' an invalid result. The two CadenaMimeBuscada cases throw instead.
            Select Case (ex.TipoProblema)
                Case MimeTypeException.TipoProblemaE.None
                    '	No puede ser
                    Dim resultadoLocal As ValidationResult
                    Dim esValido As Boolean
                    Dim content As String

                    esValido = False
                    content = Me.ComponerMensajeParaErrorContent(esValido, paramNombreFicheroFileInfo.FullName, "ArgumentException", $"se dispara ha una excepción no critica y no se porque. Supongo que NO es una imagen ")
                    resultadoLocal = New ValidationResult(esValido, content)
                    Me.SetResultadoValidacion = resultadoLocal

                Case MimeTypeException.TipoProblemaE.ExtensionConValorNull
                    Dim resultadoLocal As ValidationResult
                    Dim esValido As Boolean
                    Dim content As String

                    esValido = False
                    content = Me.ComponerMensajeParaErrorContent(esValido, paramNombreFicheroFileInfo.FullName, "ArgumentException", $"El fichero no tiene extensión. Supongo que NO es una imagen ")
                    resultadoLocal = New ValidationResult(esValido, content)
                    Me.SetResultadoValidacion = resultadoLocal

                Case MimeTypeException.TipoProblemaE.ExtensionBuscadaNoExisteEnLaListaMime
                    Dim resultadoLocal As ValidationResult
                    Dim esValido As Boolean
                    Dim content As String

                    esValido = False
                    content = Me.ComponerMensajeParaErrorContent(esValido,
                                                                 paramNombreFicheroFileInfo.FullName,
                                                                 "FormatException",
                                                                 $"La extensión [{paramNombreFicheroFileInfo.Extension}] no esta registrada como un tipo (valido) MymeTipe. Supongo que NO es una imagen ")
                    resultadoLocal = New ValidationResult(esValido, content)
                    Me.SetResultadoValidacion = resultadoLocal

                Case MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNull
                    Dim errorMensaje As String
                    Using swError As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                        swError.WriteLine("----")
                        ' Local time in the current culture's full date and time pattern.
                        swError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))

                        swError.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                        swError.WriteLine("Problemas en la clase que comprueba si un fichero (FileInfo) corresponde a una imagen o no.")

                        swError.WriteLine("----")
                        swError.WriteLine("Valores de trabajo de la clase")
                        If (paramNombreFicheroFileInfo Is Nothing) Then
                            swError.WriteLine("Nombre de fichero recibido tiene un valor NULL")
                        Else
                            swError.WriteLine("Nombre original [{0}]", paramNombreFicheroFileInfo.FullName)
                        End If

                        swError.WriteLine("----")
                        swError.WriteLine("Datos del error")
                        swError.WriteLine("Problema GORDO de programación")
                        swError.WriteLine("Estoy analizando extensiones de fichero")
                        swError.WriteLine("Estoy Buscando los tipos mime correspondiente a una extension de fichero")
                        swError.WriteLine("Y este error viene del análisis de una cadena que contiene un tipo mime y busca las extensiones que le corresponden")
                        swError.WriteLine("y el error me esta indicando que la cadena Tiene un valor NULL, Empty o WhiteSpace")
                        swError.WriteLine("No tiene ningún sentido")
                        swError.WriteLine("----")
                        swError.WriteLine("Mensaje de error del sistema:")
                        If (ex Is Nothing) Then
                            swError.WriteLine("Problema, el valor de la excepción recibida es Null")
                        Else
                            If (ex.GetType Is Nothing) Then
                                swError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                            Else
                                swError.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                            End If

                            swError.WriteLine("TipoProblema: [{0}]", ex.TipoProblema.ToString)
                            swError.WriteLine("Message: [{0}]", ex.Message)
                        End If

                        swError.WriteLine("/ Eof")
                        swError.Flush()
                        errorMensaje = swError.ToString()
                    End Using
                    ' This Exception is raised inside a Catch block, so the later Catch clauses of
                    ' the same Try do not handle it. It leaves Validate and reaches the caller, a
                    ' WPF binding included.
                    Throw New Exception(errorMensaje)

                Case MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNoExisteEnLaListaMime
                    Dim errorMensaje As String
                    Using swError As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                        swError.WriteLine("----")
                        swError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))

                        swError.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                        swError.WriteLine("Problemas en la clase que comprueba si un fichero (FileInfo) corresponde a una imagen o no.")

                        swError.WriteLine("----")
                        swError.WriteLine("Valores de trabajo de la clase")
                        If (paramNombreFicheroFileInfo Is Nothing) Then
                            swError.WriteLine("Nombre de fichero recibido tiene un valor NULL")
                        Else
                            swError.WriteLine("Nombre original [{0}]", paramNombreFicheroFileInfo.FullName)
                        End If

                        swError.WriteLine("----")
                        swError.WriteLine("Datos del error")
                        swError.WriteLine("Problema GORDO de programación")
                        swError.WriteLine("Estoy analizando extensiones de fichero")
                        swError.WriteLine("Estoy Buscando los tipos mime correspondiente a una extension de fichero")
                        swError.WriteLine("Y este error viene del análisis de una cadena que contiene un tipo mime y busca las extensiones que le corresponden")
                        swError.WriteLine("y el error me esta indicando que la cadena no existe en la colección de elementos Mime")
                        swError.WriteLine("No tiene ningún sentido")
                        swError.WriteLine("----")
                        swError.WriteLine("Mensaje de error del sistema:")
                        If (ex Is Nothing) Then
                            swError.WriteLine("Problema, el valor de la excepción recibida es Null")
                        Else
                            If (ex.GetType Is Nothing) Then
                                swError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                            Else
                                swError.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                            End If

                            swError.WriteLine("TipoProblema: [{0}]", ex.TipoProblema.ToString)
                            swError.WriteLine("Message: [{0}]", ex.Message)
                        End If
                        swError.WriteLine("/ Eof")
                        swError.Flush()
                        errorMensaje = swError.ToString()
                    End Using
                    ' Same as the case above: this escapes Validate instead of becoming a
                    ' ValidationResult.
                    Throw New Exception(errorMensaje)

                Case MimeTypeException.TipoProblemaE.ExcepcionNoControlada
                    Dim resultadoLocal As ValidationResult
                    Dim esValido As Boolean
                    Dim content As String

                    esValido = False
                    content = Me.ComponerMensajeParaErrorContent(esValido, paramNombreFicheroFileInfo.FullName, "Exception", "Ha ocurrido un error no determinado analizando el fichero. " & ex.Message)
                    resultadoLocal = New ValidationResult(esValido, content)
                    Me.SetResultadoValidacion = resultadoLocal
            End Select

        Catch ex As ArgumentNullException
            Dim resultadoLocal As ValidationResult
            Dim esValido As Boolean
            Dim content As String

            esValido = False
            ' The argument is Nothing here, so a fixed text stands in for FullName.
            content = Me.ComponerMensajeParaErrorContent(esValido, "Falta el nombre fichero File Info", "ArgumentNullException", "El objeto fileinfoEntrada tiene un valor [Nothing]")
            resultadoLocal = New ValidationResult(esValido, content)
            Me.SetResultadoValidacion = resultadoLocal
            '
        Catch ex As System.Exception
            Dim resultadoLocal As ValidationResult
            Dim esValido As Boolean
            Dim content As String

            esValido = False
            ' Reached for any other exception raised while the extension is looked up. Its message
            ' is appended to the result text.
            content = Me.ComponerMensajeParaErrorContent(esValido, paramNombreFicheroFileInfo.FullName, "Exception", "Ha ocurrido un error no determinado analizando el fichero. " & ex.Message)
            resultadoLocal = New ValidationResult(esValido, content)
            Me.SetResultadoValidacion = resultadoLocal
        End Try


        Return (Me.ResultadoValidacion)
    End Function

#Region "Dispose"
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <returns>
    ''' False si este componente está pendiente de limpieza de recursos
    ''' True si este componente ya está propiamente limpiado las clases 
    ''' gestionadas
    ''' </returns>
    ''' <remarks>
    ''' Iniciada en False
    ''' </remarks>
    ReadOnly Property IsDisposed As Boolean
        Get
            Return (campoDisposedValue)
        End Get
    End Property
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Realiza una limpieza de las clases internas si no se estaba realizado
    ''' previamente
    ''' </summary>
    ''' <param name="paramQuienMeLLama">indica si libero o no los campos gestionados
    ''' de clase</param>
    ''' <remarks>
    ''' Ajusta la propiedad <see cref="campoDisposedValue"></see> 
    ''' </remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The body runs once. Later calls find campoDisposedValue True and do nothing. No fields
        ' are released, so disposing only changes IsDisposed.
        If (Not Me.campoDisposedValue) Then
            'Marcamos que está desarrolla inhabilitado 
            Me.campoDisposedValue = True

            If (paramQuienMeLLama = True) Then
                'Liberar recursos manejados
            End If

            ' liberar recursos no manejados y reemplazar el finalizador
            ' establecer campos grandes en NULL
        End If
    End Sub

    ''' <summary>
    ''' Libera los recursos de la aplicación
    ''' </summary>
    ''' <remarks>
    ''' Para acabar de liberar la memoria están sustituir el finalizador (destructor)
    ''' si se ha definido en alguna clase, en cuyo caso se hay que eliminar el 
    ''' finalizador ('Object Destructor'), siendo sustituido por la sentencia
    ''' <c> GC.SuppressFinalize(Me) </c>
    ''' </remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        'No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
        Dispose(True)
        ' This class has no finalizer. The call keeps a finalizer added by a derived class from
        ' running after an explicit Dispose.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
