Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls

Namespace NomFic.ValidationRule
    ''' <summary>
    ''' Checks a full file name by splitting it into directory, name without extension and
    ''' extension. It runs StringRutaValidationRule, StringNombreSinExtensionValidationRule and
    ''' StringExtensionValidationRule on those parts and joins every failure text into one report.
    ''' Input problems (null, empty, blank) end the check at once with a single message.
    ''' </summary>
    Public NotInheritable Class StringCadenaNombreCompletoFicheroValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

#Region "Constructor(es)"
        ''' <summary>
        ''' Estructura de fichero , incluyendo: 
        ''' [ruta] + [nombre del fichero] + [extension]
        ''' Validando que el contenido es una CADENA CORRECTA, entre otras cosas, de una ruta de un fichero,
        ''' el objeto: Cadena de la Ruta de un fichero con el nombre + extensión.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region "IDispose - en cualquier caso..."
        ' ATENCION - AUNQUE NO SE UTILIZE ¡¡¡ SIEMPRE IDisposable !!! -----------
        ' DEBE IMPLEMENTARSE ....SIEMPRE porque estamos implementando IDisposable
        ' ---------------------ÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñ
        ' ´Plantilla para implementar la interface IDisposable

#Region "Miembros y propiedades - Dispose pattern"
        ''' <summary>
        ''' Set once by Dispose. The class holds no resources, so disposing only changes what
        ''' IsDisposed reports.
        ''' </summary>
        Private _disposedValue As Boolean ' Detect redundant calls.
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposedValue
            End Get
        End Property
#End Region

#Region "Public Sub Dispose y Dispose(ByVal disposing As Boolean)"
        ''' <summary>
        ''' Dispose( ByVal disposing As Boolean )
        ''' El concepto de Dispose y la forma de usarlo es complementario
        ''' con el método Finalize (no debe de llamarse nunca manualmente Finalize en el
        ''' código del usuario.
        ''' Dispose tiene la misión de liberar los recursos NO administrados (si es que
        ''' hay alguno), de esta clase (aunque en muchas ocasiones esta misión la
        ''' desempeña el recolector de basura de .net runtime, pero se le puede ayudar
        ''' en -liberar recursos críticos- implementando en IDisposable y en el propio
        ''' Dispose), el método GC.SuppressFinalize( Me ).
        ''' Que lo que hace es decir "NO LLAMES AL FINALIZE", de esta clase y de quién
        ''' herede o necesite. Recursos bibliográficos para
        ''' profundizar más (http://www.codeproject.com/KB/dotnet/idisposable.aspx)
        ''' </summary>
        ''' <remarks>
        ''' MSDN -> "... GC.SuppressFinalize debe llamarse sólo en clases que tienen
        ''' un finalizador y que implementan la interfaz IDisposable. Si el método
        '''  pone a false el valor de un parámetro, el finalizador se llama, y el finalizador
        ''' debe tener implementada una llamada a Dispose( ). Si el método pone a true
        ''' el valor de un parámetro, el obj a menos que se llame a la función
        ''' RecolectorObjetos pasando el obj como parámetro. El código del cliente que usa
        ''' el objeto liberará los recursos de forma explícita.
        ''' La implementación de Dispose puede llamarse con bastante seguridad varias veces..."
        ''' No debe acceder a otros objetos referenciados.
        ''' No debe liberar recursos "no críticos".
        ''' La implementación de FINALIZE puede llamarse con bastante seguridad varias veces...
        ''' No debe acceder a otros objetos referenciados.
        ''' Sólo debe liberar recursos "no críticos".
        ''' </remarks>
        Protected Sub Dispose(paramQuienMeLLama As Boolean)
            ' The flag is set before anything else, so repeated calls do nothing. Both branches
            ' are empty because there is nothing to release.
            If Not Me._disposedValue Then
                Me._disposedValue = True
                If paramQuienMeLLama = True Then
                    ' Codigo de finalización.

                    ' Libere otros esatdos (objetos administrados).

                    ' Libere recursos que no pertenezcan a la administración
                    ' Establecer campos grandes en Null
                    ' Liberar recursos no administrados

                    ' De no implementarse, hay reglas de Code
                    ' Analysis que obligan a entrar en esta
                    ' sección.
                End If
            End If
        End Sub
#Region "Public Sub Dispose() que llama a Dispose(true)"
        ''' <summary>
        ''' La clase que herede de esta y necesita finalización
        ''' debe implementar el método Dispose y poner aquí
        ''' el código de finalización. Para ello, debe sobre-escribir
        ''' el método Dispose( paramQuienMeLLama As Boolean ) 
        '''
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Código de limpieza.
            Dispose(True)
            ' Use SuppressFinalize en el caso de que el resto de finalizaciones ya se hayan completado.
            ' Básicamente, no se llame a FINALIZE 
            GC.SuppressFinalize(Me)
            ' ------------------------------------------------------------------
        End Sub
#End Region
#End Region

#End Region

#Region "Metodo(s) y/o funcion(es)"

        ''' <summary>
        ''' Accepts a NombreDeFichero2020 or a FileInfo, using their FullName, or any other object
        ''' as its text form. Returns valid with String.Empty content, or invalid with a multi-line
        ''' Spanish report.
        ''' </summary>
        Public Overrides Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As System.Windows.Controls.ValidationResult

            ' Entrada...
            ' Guard clauses...
            ' paramValue DEBE SER UN OBJETO TIPO CADENA con un nombre de fichero
            ' ------------------------------------------------------------------------------------

            ' Valor por defecto en el RESULTADO
            Dim result As New System.Windows.Controls.ValidationResult(True, Nothing)

            ' Only the early input messages use this culture. The part checks and the final report
            ' always use CultureInfo.CurrentCulture.
            If paramCultureInfo Is Nothing Then paramCultureInfo = CultureInfo.CurrentCulture

            ' Valor por defecto. Una cadena vacia sobre el nombre
            Dim ficheroCompleto As String = String.Empty

            ' No admite NULL 
            If paramValue Is Nothing Then

                Dim msg As String
                Using swError As New StringWriter(paramCultureInfo)
                    swError.WriteLine()
                    ' The rule's class name heads each message, so a joined report shows which
                    ' rule wrote each block.
                    swError.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    swError.WriteLine("Reglas de un nombre completo de fichero (ruta + nombre + extensión) ")
                    swError.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [String] con la ruta de un fichero")
                    swError.WriteLine("y en realidad contiene un valor [Nothing] ")
                    swError.WriteLine("/Eof")
                    swError.Flush()
                    msg = swError.ToString()
                End Using

                ' A null value yields this one message and nothing else is checked.
                result = New System.Windows.Controls.ValidationResult(False, msg)
                Return result


            End If

            ' Realmente tenemos que trabajar sobre (los posibles objetos admitidos)
            ' -> NombreDeFichero [paramValue.GetType()es NombreDeFichero2020]
            ' -> System.IO.FileInfo (paramValue.GetType() es System.IO.FileInfo)
            Try
                ' Posibles objetos admitidos para la comprobación

                Dim trabajarConValor As Boolean = False


                ' Comprobamos si el valor proporcionado 
                ' (paramValue), en realidad es un objeto EN SI
                ' si tenemos UN Nombre de Fichero 2020, utilizemos su identidad propia para las reglas.
                If trabajarConValor = False Then
                    ' This is an exact type comparison, so a subclass of NombreDeFichero2020 does
                    ' not match here and is handled as plain text further down.
                    If paramValue.GetType() Is GetType(NombreDeFichero2020) Then
                        ficheroCompleto = DirectCast(paramValue, NombreDeFichero2020).FullName
                        trabajarConValor = True
                    End If
                End If

                '
                If trabajarConValor = False Then
                    If paramValue.GetType() Is GetType(FileInfo) Then
                        ficheroCompleto = DirectCast(paramValue, FileInfo).FullName
                        trabajarConValor = True
                    End If
                End If

                ' No he podido convertir paramNombreFichero.Value en un objeto FileInfo
                '
                ' Copiamos porque ES UN STRING y no hay otras opciones...
                If trabajarConValor = False Then
                    If String.IsNullOrWhiteSpace(ficheroCompleto) Then
                        ' Any other value, a String included, is taken as its text form.
                        ficheroCompleto = Convert.ToString(paramValue)
                        trabajarConValor = True
                    End If
                End If


                ' Ya no puedo continuar validando nada
                ' porque desconozco el objeto a convertir
                If trabajarConValor = False Then

                    Dim msg As String
                    ' Escribimos un nuevo mensaje
                    Using swError As New StringWriter(paramCultureInfo)
                        swError.WriteLine()
                        swError.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                        swError.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                        swError.WriteLine(" Ha habido problemas con el proceso de conversion del objeto en una cadena")
                        swError.WriteLine(" Objeto recibido del tipo [{0}] ", paramValue.GetType())
                        swError.WriteLine(" /Eof")
                        swError.Flush()
                        msg = swError.ToString
                    End Using
                    result = New System.Windows.Controls.ValidationResult(False, msg)
                    Return result

                End If

            Catch ex As Exception

                Dim msg As String
                ' Escribimos un nuevo mensaje
                Using swError As New StringWriter(paramCultureInfo)
                    swError.WriteLine()
                    swError.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    swError.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                    swError.WriteLine(" El nombre de fichero no tiene un formato correcto")
                    swError.WriteLine(ex.Message)
                    swError.WriteLine(" Nombre del fichero recibido.: [{0}] ", ficheroCompleto)
                    ' paramValue cannot be Nothing here because the null case already returned
                    ' above, so GetType is available.
                    swError.WriteLine(" Objeto recibido del tipo....: [{0}] ", paramValue.GetType())
                    swError.WriteLine(" /Eof")
                    swError.Flush()
                    msg = swError.ToString
                End Using
                result = New System.Windows.Controls.ValidationResult(False, msg)
                Return result


            End Try


            ' Si está VACIO , debe de estar alertado de que es obligatorio
            If ficheroCompleto.Length = 0 Then
                ' Reached when the text obtained above is "" before trimming. A text of only
                ' spaces gets its own message below.
                Dim msg As String
                ' Escribimos un nuevo mensaje
                Using swError As New StringWriter(paramCultureInfo)
                    swError.WriteLine()
                    swError.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    swError.WriteLine(" Reglas de un nombre completo de fichero (ruta + nombre + extensión) ")
                    swError.WriteLine(" La cadena que contiene el nombre completo del fichero, esta vacía.")
                    swError.WriteLine(" No se admiten cadenas vacías")
                    swError.WriteLine(" /Eof")
                    swError.Flush()
                    msg = swError.ToString
                End Using
                result = New System.Windows.Controls.ValidationResult(False, msg)
                Return result
            End If

            ' SIEMPRE ME QUITO el problema de la entrada un texto sólo con espacios.
            ' Es decir, la entrada de un texto con espacios
            ficheroCompleto = ficheroCompleto.Trim

            ' si después de quitarle los espacios no tiene nada o nada nada...
            ' seguimos igualmente en la parrafada de que especifique un nombre de fichero.
            If ficheroCompleto.Length = 0 Then
                Dim msg As String
                ' Escribimos un nuevo mensaje
                Using swError As New StringWriter(paramCultureInfo)
                    swError.WriteLine()
                    swError.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    swError.WriteLine(" Reglas de un nombre completo de fichero (ruta + nombre + extensión) ")
                    swError.WriteLine(" La cadena que contiene el nombre completo del fichero, son espacios en blanco.")
                    swError.WriteLine(" No se admiten  espacios en blanco")
                    swError.WriteLine(" /Eof")
                    swError.Flush()
                    msg = swError.ToString
                End Using

                result = New System.Windows.Controls.ValidationResult(False, msg)
                Return result

            End If

            '='(reglas del negocio)= ---------------------------------------------------------
            ' En este momento, validamos la "estructura" de un NOMBRE COMPLETO DE FICHERO
            ' En esencia: {Ruta}\{nombre}.{extension}
            ' {...} NO forman parte del NOMBRE DE FICHERO; es una segmentación EXPRESIVA de la importancia
            ' del texto, regla por regla...
            ' Disponemos de varias formas de validar esta estructura...
            '  "Ruta"      -> StringRutaValidationRule.vb
            '               " Comprueba: Ruta en cada Sub-directorio"
            '  "Nombre"    -> StringNombreSinExtensionValidationRule.vb 
            '  "Extensión" -> StringExtensionValidationRule.vb
            '               " Validamos distintos parámetros de la extensión de un fichero."


            ' Objeto temporal que lo contiene todo entre Nothing y el último error (si hubiese más de uno...)
            Dim errorFinal As String = String.Empty

            Try
                ' Example: "C:\datos\informe.txt" gives "C:\datos", "informe" and ".txt". The
                ' extension keeps its leading dot, which the extension rule accepts only as the
                ' first character. A name with no extension gives "", and the extension rule
                ' rejects empty text.
                Dim soloLaRutaFicheroCompleto As String = Path.GetDirectoryName(ficheroCompleto)
                Dim soloElNombreSinPuntoFicheroCompleto As String = Path.GetFileNameWithoutExtension(ficheroCompleto)
                Dim soloSuExtensionFicheroCompleto As String = Path.GetExtension(ficheroCompleto)

                ' Ahora tenemos tres partes separadas 
                ' -> RUTA + NOMBRE + EXTENSIÓN
                '
                ' Comprobamos cada una de las partes de forma independiente
                '
                ' Test A - RUTA (del nombre completo de fichero)
                ' --------------------------------------------------
                Using v As New StringRutaValidationRule()
                    ' result is overwritten by every part check, so after the three tests it only
                    ' reflects the extension. The overall outcome is decided from errorFinal
                    ' instead. Each sub-rule is disposed right after use.
                    result = v.Validate(soloLaRutaFicheroCompleto, CultureInfo.CurrentCulture)
                End Using

                ' Recoger el error de la RUTA
                If result.IsValid = False Then
                    Using swError As New StringWriter(CultureInfo.CurrentCulture)
                        ' Failures are appended in the fixed order route, name, extension, so the
                        ' report reads in path order. Each block is written as the sub-rule
                        ' returned it, with no separator added here.
                        If Not String.IsNullOrWhiteSpace(errorFinal) Then
                            swError.Write(errorFinal)
                        End If
                        ' All three checks run even after an earlier failure, so one report can
                        ' list route, name and extension problems together.
                        swError.Write(result.ErrorContent.ToString)
                        swError.Flush()
                        errorFinal = swError.ToString
                    End Using
                End If


                ' Test B - NOMBRE SIN RUTA Y SIN EXTENSION (del nombre completo de fichero)
                ' --------------------------------------------------
                Using v As New StringNombreSinExtensionValidationRule()
                    result = v.Validate(soloElNombreSinPuntoFicheroCompleto, CultureInfo.CurrentCulture)
                End Using

                ' Recogemos el error del NOMBRE SIN extension
                If result.IsValid = False Then
                    Using swError As New StringWriter(CultureInfo.CurrentCulture)
                        If Not String.IsNullOrWhiteSpace(errorFinal) Then
                            swError.Write(errorFinal)
                        End If
                        swError.Write(result.ErrorContent.ToString)
                        swError.Flush()
                        errorFinal = swError.ToString
                    End Using
                End If


                ' Test C - EXTENSION (del nombre completo de fichero)
                ' --------------------------------------------------
                Using v As New StringExtensionValidationRule()
                    result = v.Validate(soloSuExtensionFicheroCompleto, CultureInfo.CurrentCulture)
                End Using

                ' ERROR EXTENSION
                ' si hay un error en la regla de la EXTENSION
                If result.IsValid = False Then
                    Using swError As New StringWriter(CultureInfo.CurrentCulture)
                        If Not String.IsNullOrWhiteSpace(errorFinal) Then
                            swError.Write(errorFinal)
                        End If
                        swError.Write(result.ErrorContent.ToString)
                        swError.Flush()
                        errorFinal = swError.ToString
                    End Using
                End If


                ' EL NOMBRE COMPLETO DE FICHERO, se interpreta también con
                ' otras reglas de las que aquí no nos ocupamos.
                '
                ' Se comprueba en otra regla independiente.
                '
                ' EXISTE O NO EXISTE el fichero? 


            Catch ex As Exception

                ' Construimos el mensaje del error del sistema
                Dim errorDeSistema As String
                ' A part rule that throws ends the part checks, and any part not yet checked is
                ' skipped. The extension rule rethrows pattern failures as an Exception that lands
                ' here.
                Using swError As New StringWriter(CultureInfo.CurrentCulture)

                    swError.WriteLine("----")
                    swError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    swError.WriteLine("ERROR {0} > {1} > {2}",
                                          System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                          System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                          System.Reflection.MethodBase.GetCurrentMethod().Name)
                    swError.WriteLine("Problemas al realizarse la comprobación de un nombre completo de fichero ( ruta + nombre + extension)")

                    swError.WriteLine("----")
                    swError.WriteLine("Datos del error")
                    If String.IsNullOrWhiteSpace(ficheroCompleto) Then
                        swError.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                    Else
                        swError.WriteLine("Nombre original [{0}]", ficheroCompleto)
                    End If
                    swError.WriteLine("----")
                    swError.WriteLine("Mensaje de error del sistema:")
                    If ex Is Nothing Then
                        swError.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType() Is Nothing Then
                            swError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            swError.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If
                        swError.WriteLine("Message: [{0}]", ex.Message)
                    End If
                    swError.WriteLine("/ Eof")
                    swError.Flush()
                    errorDeSistema = swError.ToString
                End Using

                If Not String.IsNullOrWhiteSpace(errorDeSistema) Then
                    Using swError As New StringWriter(CultureInfo.CurrentCulture)
                        If Not String.IsNullOrWhiteSpace(errorFinal) Then
                            swError.Write(errorFinal)
                        End If
                        swError.Write(errorDeSistema)
                        swError.Flush()
                        errorFinal = swError.ToString
                    End Using
                End If

            End Try


            ' Si no hay error final, el resultado es correcto.
            If String.IsNullOrWhiteSpace(errorFinal) Then
                ' A blank errorFinal means all three parts passed. Any other text means failure.
                result = New System.Windows.Controls.ValidationResult(True, String.Empty)
            Else
                Using swError As New StringWriter(CultureInfo.CurrentCulture)
                    swError.WriteLine()
                    ' Layout of the failure report: a blank line, 50 "=" characters, a header
                    ' line, the accumulated blocks, then "/ Eof (validación nombre)".
                    swError.WriteLine(New String("="c, 50))

                    swError.WriteLine(" Error en la validación del nombre completo fichero")
                    swError.Write(errorFinal)
                    swError.WriteLine("/ Eof (validación nombre)")

                    swError.Flush()
                    errorFinal = swError.ToString
                End Using
                result = New System.Windows.Controls.ValidationResult(False, errorFinal)
            End If

            Return result

        End Function


#End Region


    End Class

End Namespace
