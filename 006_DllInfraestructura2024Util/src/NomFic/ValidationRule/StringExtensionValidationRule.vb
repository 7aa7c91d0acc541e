Imports System.Globalization
Imports System.IO
Imports System.Runtime
Imports System.Text.RegularExpressions
Imports System.Windows.Controls

Namespace NomFic.ValidationRule
    ''' <summary>
    ''' Validación de un elemento que se tiene que corresponder con una EXTENSIÓN de Fichero
    ''' La extensión de un fichero tiene una estructura muy simple 
    ''' Una zona inicial, 
    '''          puede o no estar,
    '''          pero si existe PUEDE contener distintos tipos de caracteres PERMITIDOS
    ''' y una zona final.
    ''' Solo puede existir un punto, y debe estar al principio.
    ''' 
    ''' Ejemplo:
    ''' .mp3        -> El conocido formato comprimido con caracteres y números, 
    '''                pero nada más que eso... letras y números (obligado en el punto inicial)
    ''' .mp3.       -> RECHAZADO, existe un punto después de la extensión (ilegal)
    ''' .Mp3        -> Permitida la mayúscula y la minúscula en las letras de cualquier momento y punto.
    ''' .mp.3       -> RECHAZADO, existe un punto en medio de la extensión.
    ''' </summary>
    ''' <remarks>
    ''' Génesis de la regla:
    ''' Se puede obtener este código de otros procesos de déjà vu, pero no es el caso.
    ''' </remarks>
    Public Class StringExtensionValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable


#Region "Función de Validación"
        ''' <summary>
        ''' Expects the extension as Path.GetExtension returns it, e.g. ".mp3". Checks run in this
        ''' order and return at the first failure: null, conversion to String, empty, blank after
        ''' trimming, characters the OS forbids in file names, the pattern, then dot count, dot
        ''' position and apostrophe.
        ''' </summary>
        Public Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult


            ' Stays the shared valid result only until a check assigns its own result.
            Dim e As ValidationResult = ValidationResult.ValidResult

            ' Entrada...
            ' Guard clauses...
            '
            '
            If paramCultureInfo Is Nothing Then paramCultureInfo = CultureInfo.CurrentCulture

            ' No admite NULL 
            If paramValue Is Nothing Then
                Dim Msg As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    sw.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine(" En teoría... el objeto [paramValue] debe contener un objeto [String] con la extension de un fichero")
                    sw.WriteLine(" y en realidad contiene un valor [Nothing] ")
                    sw.WriteLine("/Eof")
                    sw.Flush()
                    Msg = sw.ToString()
                End Using
                e = New ValidationResult(False, Msg)
                Return e
            End If

            ' ESTRUCTURA Y RESTO DE CONDICIONES 
            ' -----------------------------------------------
            ' Debe contener un texto con Extensión
            ' Obligatorio:
            '   Parte inicial vacía o con un texto permitido.
            '       Letras (mayúsculas o minúsculas)
            '       Números
            '   Prohibidos ' -> la Comilla simple
            '   Un solo punto, y al principio

            Dim textoAValidar As String
            Try

                ' Uses Visual Basic CType rules: numbers convert to text and other types throw.
                ' Example: 3 becomes "3", which then passes every later check.
                textoAValidar = CType(paramValue, String)

            Catch ex As Exception
                Dim msg As String
                Using mensaje As New StringWriter(paramCultureInfo)
                    mensaje.WriteLine()
                    mensaje.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    mensaje.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    mensaje.WriteLine(" Problemas de conversión")
                    mensaje.WriteLine(" En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [string]")
                    mensaje.WriteLine(" Problema: {0}", ex.Message)
                    mensaje.WriteLine(" /Eof")
                    mensaje.Flush()
                    msg = mensaje.ToString()
                End Using
                e = New ValidationResult(False, msg)
                Return e
            End Try

            ' No se admiten cadenas vacías
            If textoAValidar.Length = 0 Then
                Dim msg As String
                Using mensaje As New StringWriter(paramCultureInfo)
                    mensaje.WriteLine()
                    mensaje.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    mensaje.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    mensaje.WriteLine(" La cadena que contiene la extension de fichero , esta vacía.")
                    mensaje.WriteLine(" No se admiten cadenas vacías")
                    mensaje.WriteLine(" /Eof")
                    mensaje.Flush()
                    msg = mensaje.ToString
                End Using
                e = New ValidationResult(False, msg)
                Return e
            End If


            ' SIEMPRE ME QUITO el problema de la entrada un texto sólo con espacios.
            ' Es decir, la entrada de un texto con espacios
            ' Nombre de fichero     = "   direc"
            ' SI   Nombre de fichero = "direc"
            ' 
            ' Explicando mejor...
            ' si cuando trabajamos con el grid binding valores reales
            ' dejar en el campo un espacio (o varios) significaba que podia
            ' proveer un nombre de fichero incorrecto.
            ' Por ejemplo "Nombre de fichero ' " " ' 
            ' con un solo espacio...
            textoAValidar = textoAValidar.Trim

            ' si después de quitarle los espacios no tiene nada o nada nada...
            ' seguimos igualmente en la parrafada de que especifique un nombre de fichero.
            If textoAValidar.Length = 0 Then
                ' Only reached when the text was all white space. Otherwise every later check sees
                ' the trimmed text, so " .mp3 " is validated as ".mp3".
                Dim msg As String
                Using mensaje As New StringWriter(paramCultureInfo)
                    mensaje.WriteLine()
                    mensaje.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    mensaje.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    mensaje.WriteLine(" La cadena que contiene la extension de fichero, son espacios en blanco.")
                    mensaje.WriteLine(" No se admiten  espacios en blanco")
                    mensaje.WriteLine(" /Eof")
                    mensaje.Flush()
                    msg = mensaje.ToString
                End Using
                e = New ValidationResult(False, msg)
                Return e
            End If


            ' PRUEBA I - Validar para una extension los caracteres no permitidos / no admitidos por la API de microsoft (System.IO.Path)
            e = ValidarExtensionConCaracteresNoValidosMicrosoft(textoAValidar)
            ' The OS character check runs before the pattern, so a forbidden character is reported
            ' with the list of OS-forbidden characters rather than the pattern message.
            If e.IsValid = False Then
                ' No hay más que interrumpir.
                Return e
            End If

            ' estructura con EXPRESIONES REGULARES
            e = ValidarExtensionConExpresionesRregulares(textoAValidar)
            If e.IsValid = False Then
                Return e
            End If


            ' The result of the last check is returned as is, valid or not.
            e = ValidarExtensionDeJalvavel(textoAValidar)

            ' Última línea...
            Return e


        End Function
#End Region

#Region "Métodos privados estáticos - En teoría  no se conjuga esta estructura con OO / DI / Demás historias"

        ''' <summary>
        ''' Ejecución y validación de una extensión de un fichero 
        ''' con expresiones regulares.
        ''' Este método no debe ser definido como OO.
        ''' </summary>
        ''' <param name="paramExtensionFicheroAValidar"></param>
        ''' <returns></returns>
        ''' <exception cref="Exception"></exception>
        ''' <remarks></remarks>
        Private Shared Function ValidarExtensionConExpresionesRregulares(ByVal paramExtensionFicheroAValidar As String) As ValidationResult


            ' Read left to right: any run of "." (and backspace, since \b inside brackets means
            ' backspace in .NET, as \a means bell), then any run of ñ, Ñ, ¿, ¡, then any run of
            ' ASCII letters and digits (and bell) up to the end. Examples: ".mp3" and "Mp3" match.
            ' ".mp.3" fails because a dot may not follow letters. "..mp3" matches here and is
            ' rejected later by the dot count. ".mp3ñ" fails because ñ must come before the
            ' letters.
            Dim expresionRegular As String = "^([\b.]*)([ñÑ\¿\¡])*([\a-zA-Z0-9])*$"

            Dim ok As New ValidationResult(True, Nothing)
            Dim esCorrecto As Boolean = True
            Dim r As Regex = Nothing

            Try

                ' The pattern is parsed on every call. Any exception is rethrown wrapped with a
                ' descriptive text, keeping the original as InnerException. Validate does not
                ' catch it, so it reaches the caller.
                r = New Regex(expresionRegular, RegexOptions.IgnoreCase)
                If r.IsMatch(paramExtensionFicheroAValidar) = False Then
                    esCorrecto = False
                End If

            Catch ex As Exception
                Dim msg As String


                ' Capturemos el error de todas formas(si produjera error) capturado por el sistema operativo.
                Using ms As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    ms.WriteLine("----")
                    ms.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                    ms.WriteLine("ERROR {0} > {1} > {2}",
                             System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().Name)

                    ms.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    ms.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    ms.WriteLine(" Se ha producido un error inesperado")
                    ms.WriteLine("----")
                    ms.WriteLine("Datos del error")
                    ms.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                    ms.WriteLine("----")
                    ms.WriteLine("Mensaje de error del sistema:")
                    ms.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    ms.WriteLine("Message: [{0}]", ex.Message)
                    ms.WriteLine("/ Eof")
                    ms.Flush()
                    msg = ms.ToString()
                End Using
                ' The full-name rule catches this exception in the Try around its part checks.
                Throw New Exception(msg, ex)
            Finally
                If r IsNot Nothing Then r = Nothing
            End Try

            ' Si no es correcto, preparamos el mensaje de error
            If esCorrecto = False Then
                Dim msg As String
                Using mensaje As New StringWriter(CultureInfo.CurrentCulture)
                    ' Escribimos un nuevo mensaje
                    mensaje.WriteLine()
                    mensaje.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    mensaje.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    mensaje.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                    mensaje.WriteLine(" La extensión de un nombre de fichero NO ES VÁLIDA")
                    mensaje.WriteLine(" Únicamente se permiten:")
                    ' que quede expuestos los caracteres que vamos a permitir
                    ' y los que no permitimos como DIRECTRICE DE VAlIDACION
                    mensaje.WriteLine(" {\w} Cualquier carácter alfanumérico, ")
                    mensaje.WriteLine(" y el punto (.) -solo uno y al principio del texto")
                    mensaje.WriteLine(" { } el espacio")
                    mensaje.WriteLine(" {_} el carácter subrayado")
                    mensaje.WriteLine(" {-} el signo menos")
                    mensaje.WriteLine(" {+} el signo mas")
                    mensaje.WriteLine(" {=} el signo igual")
                    mensaje.WriteLine(" {,} La coma")
                    mensaje.WriteLine(" {;} El punto y coma")
                    mensaje.WriteLine(" {&} el carácter (&)")
                    mensaje.WriteLine(" {(}, paréntesis apertura")
                    mensaje.WriteLine(" {)}, paréntesis cierre")
                    mensaje.WriteLine(" {¿}, Apertura de interrogación")
                    mensaje.WriteLine(" {!}, Cierre de admiración")
                    mensaje.WriteLine(" {¡}, Apertura de admiración")
                    mensaje.WriteLine(" {#}, Almohadilla")
                    mensaje.WriteLine(" {%}, Porcentaje")
                    mensaje.WriteLine("/Eof")
                    mensaje.Flush()
                    msg = mensaje.ToString
                End Using
                ok = New ValidationResult(False, msg)
            End If

            Return ok

        End Function

        ''' <summary>
        ''' Validar la extensión de un fichero con los caracteres
        ''' NO permitidos por Microsoft.
        ''' </summary>
        ''' <param name="paramExtensionFicheroAValidar"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function ValidarExtensionConCaracteresNoValidosMicrosoft(ByVal paramExtensionFicheroAValidar As String) As ValidationResult


            ' Creamos el objeto de retorno con un valor OK
            Dim result As New ValidationResult(True, Nothing)
            ' Asumimos que es correcto
            Dim esCorrecto As Boolean = True
            ' Comprobamos caracter a caracter - si existe alguno que no deba debe hacer que se presente el mensaje de error
            For Each charInvalido In System.IO.Path.GetInvalidFileNameChars
                ' Comprobamos si la extension contiene el caracter inválido generalizado del sistema operativo
                For Each c As Char In paramExtensionFicheroAValidar
                    If c = charInvalido Then
                        esCorrecto = False
                        ' Exit For only leaves the inner loop over the text. The check below ends
                        ' the outer loop.
                        Exit For
                    End If
                Next
                ' Si esCorrecto tiene un valor FALSE, no hay que evaluar nada más.
                If esCorrecto = False Then
                    Exit For
                End If
            Next

            ' Si esCorrecto tiene un valor FALSE, tenemos la primera condición de error.
            If esCorrecto = False Then
                ' The set from GetInvalidFileNameChars depends on the operating system the program
                ' runs on, so both the rejected extensions and the listed characters differ
                ' between platforms.
                Using swMsgGlobal As New StringWriter()
                    ' Incluimos un mensaje (al menos obvio) y avisador
                    ' que describa que caracteres son prohibidos
                    ' Ofrecemos el siguiente listado para facilitar
                    ' enormemente la tarea del usuario.
                    Dim caracteresNoPermitidos As String = String.Empty
                    ' -----------------------------------------------------------------------
                    ' Generamos un listado global de caracteres prohibidos por el sistema operativo
                    ' Son extraídos de la .net framework
                    ' http://msdn.microsoft.com/es-es/library/system.io.path.getinvalidpathchars.aspx
                    For Each c As Char In System.IO.Path.GetInvalidFileNameChars
                        ' Aceptamos caracteres que no sean un cero
                        If c <> CChar(vbNullChar) Then
                            ' NUL is left out of the listed characters so the message text holds
                            ' no null character. Other control characters are still added as they
                            ' are.
                            caracteresNoPermitidos += c.ToString()
                        End If
                    Next

                    ' Mensaje
                    ' ==================================================================================
                    swMsgGlobal.WriteLine()
                    swMsgGlobal.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    swMsgGlobal.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    swMsgGlobal.WriteLine("La [Extension]  del fichero contiene alguno(s)")
                    ' Write, not WriteLine, so " /Eof" ends the same line as the character list.
                    swMsgGlobal.Write("de los caracteres siguientes NO PERMITIDOS: {0}", caracteresNoPermitidos)
                    swMsgGlobal.WriteLine(" /Eof")
                    swMsgGlobal.Flush()
                    ' Objeto tipo ValidationResult. 
                    ' Asignamos y retornamos el error de caracteres no permitidos.
                    result = New ValidationResult(False, swMsgGlobal.ToString())
                End Using
            End If

            Return result

        End Function

        ''' <summary>
        ''' Structural checks after the pattern: at most one dot, a single dot only as the first
        ''' character, and no apostrophe. No dot at all passes, e.g. "mp3". Example: ".tar.gz"
        ''' counts 2 dots and is rejected. "mp3." has one dot that is not at the start and is
        ''' rejected.
        ''' </summary>
        Private Shared Function ValidarExtensionDeJalvavel(ByVal paramExtensionFicheroAValidar As String) As ValidationResult


            Dim result As New ValidationResult(True, Nothing)

            ' Separar la extension
            ' No tiene MÁS DE UN PUNTO
            ' --------------------------------------------------------
            ' Detecta cuantos puntos existen...
            ' Si existe más de uno no entra dentro de lo que nos proponemos.
            Dim contadorPuntos As Integer
            ' contadorPuntos starts at 0 through Visual Basic default initialization.
            For Each c As Char In paramExtensionFicheroAValidar
                If c = "."c Then contadorPuntos += 1
            Next

            ' More than one dot fails with the same text as a misplaced dot.
            If contadorPuntos > 1 Then
                Using swMsgError As New StringWriter(CultureInfo.CurrentCulture)
                    ' Escribimos un nuevo mensaje
                    swMsgError.WriteLine()
                    swMsgError.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    swMsgError.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    swMsgError.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                    swMsgError.WriteLine(" La extensión de un nombre de fichero NO ES VÁLIDA")
                    swMsgError.WriteLine(" Únicamente se permite un punto (.) -solo uno y al principio del texto.")
                    swMsgError.WriteLine(" /Eof")
                    swMsgError.Flush()
                    Dim msg As String = swMsgError.ToString
                    result = New System.Windows.Controls.ValidationResult(False, msg)
                End Using
                Return result
            End If

            ' La extension tiene o DEBE contener un PUNTO al principio 
            ' -------------------------------------------------------------
            If contadorPuntos = 1 Then
                ' Tiene uno exactamente... debería tenerlo al principio.
                If paramExtensionFicheroAValidar.StartsWith("."c) Then
                    ' Es correcto - No hacemos nada.
                Else
                    ' Se produce un error
                    Using swMsgError As New StringWriter(CultureInfo.CurrentCulture)
                        ' Escribimos un nuevo mensaje
                        swMsgError.WriteLine()
                        swMsgError.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                        swMsgError.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                        swMsgError.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                        swMsgError.WriteLine(" La extensión de un nombre de fichero NO ES VÁLIDA")
                        swMsgError.WriteLine(" Únicamente se permite un punto (.) -solo uno y al principio del texto.")
                        swMsgError.WriteLine(" /Eof")
                        swMsgError.Flush()
                        Dim msg As String = swMsgError.ToString
                        result = New System.Windows.Controls.ValidationResult(False, msg)
                    End Using
                    Return result
                End If
            End If


            ' Comilla simple prohibida
            For Each c As Char In paramExtensionFicheroAValidar
                ' Returns at the first apostrophe found, and the rest of the text is not scanned.
                If c = "'"c Then
                    Using swMsgError As New StringWriter(CultureInfo.CurrentCulture)
                        ' Escribimos un nuevo mensaje
                        swMsgError.WriteLine()
                        swMsgError.WriteLine(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                        swMsgError.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                        swMsgError.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                        swMsgError.WriteLine(" La extensión de un nombre de fichero NO ES VÁLIDA")
                        swMsgError.WriteLine(" Contiene el carácter prohibido comilla simple (').")
                        swMsgError.WriteLine(" /Eof")
                        swMsgError.Flush()
                        Dim msg As String = swMsgError.ToString
                        result = New System.Windows.Controls.ValidationResult(False, msg)
                    End Using
                    ' cerramos y retornamos
                    Return result
                End If
            Next

            Return result

        End Function


#End Region

#Region "IDispose - en cualquier caso..."
        ' ATENCION - AUNQUE NO SE UTILIZE ¡¡¡ SIEMPRE IDisposable !!! -----------
        ' DEBE IMPLEMENTARSE ....SIEMPRE porque estamos implementando IDisposable
        ' ---------------------ÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñÑÑñ
        ' ´Plantilla para implementar la interface IDisposable
#Region "Miembros y propiedades - Dispose pattern"

        ''' <summary>
        ''' Set once by Dispose. Nothing is released, so it only feeds IsDisposed.
        ''' </summary>
        Private _disposedValue As Boolean 'To detect redundant calls.

        ''' <summary>
        ''' IsDisposed (de sólo lectura) Pension para saber si el objeto ha sido "disposed". 
        ''' </summary>
        ''' <remarks>
        ''' El método sub Dispose() puede ser llamado varias veces por otros objetos. 
        ''' Cuando se utiliza fuera de controladores ( handles ), se debe de evitar lanzar 
        ''' una excepción en ObjectDisposedException . Utilice la propiedad 
        ''' IsDisposed en su lugar para determinar si el objeto ha sido ya Disposed.
        ''' </remarks>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return _disposedValue
            End Get
        End Property
#End Region

#Region "Métodos - Dispose pattern"
        ''' <summary>
        ''' Protegido... este método de Dispose( disposing As Boolean) sólo debe de ser llamado desde códigos 
        ''' de limpieza implementados en los propios métodos Dispose.
        ''' Si el parámetro es TRUE, entonces el método Dispose es llamado explícitamente por el 
        ''' código del usuario. Los recursos controlados (tales como otros objetos) pueden 
        ''' ser asignados al recolector de basura.
        ''' Si el parámetro es FALSE, entonces este método está siendo llamado por el tiempo de ejecución.
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' The flag is set first, so repeated Dispose calls do nothing.
            If Not Me._disposedValue Then
                Me._disposedValue = True
                If paramQuienMeLLama Then
                    '  Aquí dentro... liberar recursos administrados.
                    '  CODIGO DE FINALIZACION AQUI -DENTROde si 'paramQuienMeLLama = Verdad'.
                End If
            End If
        End Sub 'Dispose 

        ''' <summary>
        ''' Plantilla facilitada por Microsoft.
        ''' Este código es facilitado correctamente por VB 
        ''' para implementar el patrón Disposable (Pattern) de forma correcta.
        ''' No cambiar este código. Poner el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No escriba código después de este punto.
            Dispose(True)
            ' Use SuppressFinalize en el caso de que el resto de finalizaciones ya 
            ' se hayan completado. No destruir de nuevo.
            GC.SuppressFinalize(Me)
        End Sub 'Dispose

#End Region
#End Region


    End Class
End Namespace
