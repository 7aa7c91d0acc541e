Imports System.IO
Imports System.Globalization
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Net.Mime

Namespace Net.ValidationRule
    ''' <summary>
    ''' Clase para trabajar con los elementos Mime y validar si un fichero es un video.<br/>
    ''' Se trabaja con un objeto <see cref="FileInfo"/> donde <b>SI</b> hay seguridad de 
    ''' que el fichero existe físicamente en el disco duro.<br/>
    ''' Es PUM2 con otro ValidationRule para asegurar antes que un Path de fichero es correcto.<br/>
    ''' Revisar la colección Extensions.xlm que está incrustada en el proyecto o actualizarla 
    ''' con la Url del Owner.<br/>
    ''' <br/>
    ''' El Framework antes de ejecutar el código<br/>
    ''' <list type="number">
    ''' <item>Comprueba que NO se puede pasar por parámetro un object como valor Nothing</item>
    ''' <item>Comprueba que NO se puede pasar por parámetro un object NO RECONOCIDO</item>
    ''' </list>
    ''' </summary>
    ''' <definición>Esta clase crea excepciones</definición>
    ''' <remarks>
    ''' </remarks>
    ''' <historial>Modificaciones Realizadas: 
    ''' </historial> 
    Public Class MimeTypeEsVideoValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Campo que indica si el objeto ya ha sido destruido.
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Propiedad (campo) de la clase donde se guarda el resultado de la validación.<br/>
        ''' Naturaleza del campo: <see cref="System.Windows.Controls.ValidationResult"/><br/>
        ''' Valor por defecto: <see langword="True"/><br/>
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public ReadOnly Property ResultadoValidacion As ValidationResult = ValidationResult.ValidResult

        ''' <summary>
        ''' Propiedad de solo escritura que fija el resultado de la validación.<br/>
        ''' Si el valor recibido es <see langword="Nothing"/>, se guarda un resultado no válido
        ''' indicando que el proceso no ha sido ejecutado.<br/>
        ''' Naturaleza del campo: <see cref="System.Windows.Controls.ValidationResult"/>
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public WriteOnly Property SetResultadoValidacion As ValidationResult
            Set
                ' The backing field is written only through this setter. It never holds Nothing: a
                ' Nothing value is turned into an invalid result that names this class and says
                ' Validate was not executed.
                If Value Is Nothing Then
                    _ResultadoValidacion = New ValidationResult(False, String.Format(
                        "Proceso [Validate] de la clase [{0}] no ha sido ejecutado",
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
                    ))
                Else
                    ' A new ValidationResult carrying the same IsValid and ErrorContent is stored,
                    ' rather than the received instance.
                    _ResultadoValidacion = New ValidationResult(Value.IsValid, Value.ErrorContent)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Función que informa sobre el estado de las comprobaciones que se han realizado.<br/>
        ''' Si el valor es <see langword="True"/>, el objeto (validationResult) recibido es correcto<br/>
        ''' Si el valor es <see langword="False"/> es que hay problemas con el objeto (validationResult) recibido.<br/>
        ''' Naturaleza del retorno: <see cref="Boolean"/>
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' Before the first Validate call this returns True, because ResultadoValidacion
                ' starts as ValidationResult.ValidResult. After that it reflects only the most
                ' recent call, so one instance shared by several fields reports whichever field
                ' was validated last.
                If ResultadoValidacion Is Nothing Then Return False
                Return ResultadoValidacion.IsValid
            End Get
        End Property

        ''' <summary>
        ''' Constructor de la clase.
        ''' </summary>
        ''' <remarks></remarks>
        ''' <historial></historial>
        Public Sub New()
            MyBase.New()


        End Sub
#Region "ComponerMensajeParaErrorContent"
        ''' <summary>
        ''' Función que crea en formato estándar un mensaje de error.<br/>
        ''' Se usa para mostrar la información en la interfaz gráfica.<br/>
        ''' Esta compuesto por tres partes:
        ''' <list type="number">
        ''' <item>La palabra <see langword="?Valido:"/> que se completará con las frases <see langword="Si/No"/></item>
        ''' <item>El valor del campo <see langword="IsValid"/> que contine un <see cref="Boolean"/></item>
        ''' <item>Una frase que informa sobre el error que ha ocurrido.<br/>Ej: <see langword="El nombre del video tiene caracteres no validos"/></item>
        ''' </list>
        ''' </summary>
        ''' <param name="paramIsValid">Normalmente la propiedad que guarda el estado de la validación</param>
        ''' <param name="paramNombreVideo">Frase que informa sobre el nombre del Video que se está analizando </param>
        ''' <param name="paramNombreDelError">Frase que informa del Nombre del error que ha ocurrido</param>
        ''' <param name="paramDescripcionDelProblema">Frase que informa del problema que ha ocurrido</param>
        ''' <returns></returns>
        ''' <remarks>
        ''' Esta información la lee quien se suscribe al evento <c>RaiseEvent ValidatorChanged</c><br/>
        ''' Todos los objetos que implementan esta clase lo generan.<br/>
        ''' <list type="number">
        ''' <item>TexBoxs</item>
        ''' <item>Combos</item>
        ''' <item>Etc</item>
        ''' </list>
        ''' </remarks>
        ''' <historial>Modificaciones Realizadas:
        ''' </historial>
        Private Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
                                                         paramNombreVideo As String,
                                                         paramNombreDelError As String,
                                                         paramDescripcionDelProblema As String) As String
            ' The parts are written in the order validity, error name, video name, description,
            ' which differs from the parameter order. A null or whitespace part is left out
            ' together with its separator. Example: False, "Validate", "ArgumentNullException",
            ' "desc" gives " ** Video False | ArgumentNullException | Validate | desc  ".
            Dim respuesta As String

            ' {0,-5} left-aligns the Boolean text in five characters, so "True" gets one trailing
            ' space and lines up with "False". The writer formats with the current culture.
            Using myStringWriter As New StringWriter
                '..	Paso 1: Informo sobre si es Valido o no
                myStringWriter.Write(" ** Video {0,-5} |", Convert.ToString(paramIsValid))
                '.. Paso 2: Informo sobre el nombre del error
                If Not String.IsNullOrWhiteSpace(paramNombreDelError) Then myStringWriter.Write(" {0} |", paramNombreDelError)
                '..	Paso 3: Informo sobre ¿Valor de la propiedad?
                If Not String.IsNullOrWhiteSpace(paramNombreVideo) Then myStringWriter.Write(" {0} |", paramNombreVideo)
                '..	Paso 4: Frase de información
                If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then myStringWriter.Write(" {0} ", paramDescripcionDelProblema)
                '.. Paso 5:
                myStringWriter.Write(" ")
                '.. Paso 6:
                myStringWriter.Flush()
                respuesta = myStringWriter.ToString
            End Using
            Return respuesta
        End Function
#End Region

        ''' <summary>
        ''' Función que determina determinar si un fichero corresponde o no a un video.<br/>
        ''' Valida que el objeto que me pasan por parámetro sea un <see cref="FileInfo">FileInfo</see>
        ''' </summary>
        ''' <param name="paramValue">Objeto que se espera recibir. Se comprueba si el objeto 
        ''' que se pasa es válido o no para el tipo esperado (FileInfo).</param>
        ''' <param name="paramCultureInfo">Indica el idioma que se espera recibir.<br/>
        ''' Si el valor es Nothing, se llena con el idioma actual.</param>
        ''' <returns>Un objeto <see cref="ValidationResult"/> con el resultado de la validación</returns>
        ''' <remarks></remarks>
        ''' <historial>Modificaciones Realizadas:
        ''' </historial>
        Public Overloads Overrides Function Validate(paramValue As Object, paramCultureInfo As Globalization.CultureInfo) As ValidationResult
            Dim valorFileInfo As FileInfo
            ' Nothing is rejected before the cast. The method name, "Validate", fills the
            ' video-name slot of the message.
            If paramValue Is Nothing Then
                '.. Salgo ahora por que no hay nada que procesar
                Dim estado As Boolean = False
                Dim mensajeResultado As String = ComponerMensajeParaErrorContent(
                        paramIsValid:=estado,
                        paramNombreVideo:=Reflection.MethodBase.GetCurrentMethod().Name,
                        paramNombreDelError:="ArgumentNullException",
                        paramDescripcionDelProblema:="El objeto [value] que debería contener un objeto [FileInfo], tiene un valor [Nothing]"
                    )
                SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
                Return ResultadoValidacion
            End If
            If paramCultureInfo Is Nothing Then
                paramCultureInfo = Globalization.CultureInfo.CurrentCulture
            End If
            Try
                ' CType from Object to FileInfo succeeds only when the value already is a
                ' FileInfo. A String path, for example, throws InvalidCastException and produces
                ' an invalid result that carries the exception type and message.
                valorFileInfo = CType(paramValue, FileInfo)
            Catch ex As Exception
                Dim estado As Boolean = False
                Dim mensajeResultado As String = ComponerMensajeParaErrorContent(
                    paramIsValid:=estado,
                    paramNombreVideo:=Nothing,
                    paramNombreDelError:=ex.GetType.ToString,
                    paramDescripcionDelProblema:="ERROR - Problemas de conversion " & ex.Message
                )
                SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
                Return ResultadoValidacion
            End Try

            ' The FileInfo overload also stores its result in ResultadoValidacion, so IsValid
            ' matches what is returned here.
            Return Validate(valorFileInfo)
        End Function

        ''' <summary>
        ''' Función que analiza si un nombre de fichero (FileInfo) parece ser la ruta a 
        ''' un video o no.<br/>
        ''' Busca la extensión del fichero en la lista de Mime Types y si el tipo principal
        ''' es <see langword="Video"/> se informa en consecuencia.<br/>
        ''' <br/>
        ''' El método realiza las siguientes operaciones:
        ''' <list type="number">
        ''' <item>Comprueba si el nombre de fichero recibido <b>NO</b> tiene el valor <see langword="Nohing"/></item>
        ''' <item>Crea una instancia de la clase <see cref="InternetMimeType">InternetMimeType</see></item>
        ''' <item>Busca la extensión del fichero en la lista de Mime Types</item>
        ''' <item>Si encuentra la extensión busca el tipo mime y comprueba si el tipo principal es Video</item>
        ''' </list>
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Objeto de tipo <see cref="System.IO.FileInfo"/> del que se quiere comprobar su naturaleza</param>
        ''' <returns>Retorna un valor del tipo <see cref="ValidationResult"/></returns>
        ''' <remarks></remarks>
        ''' <historial>Modificaciones Realizadas:
        ''' </historial>
        Public Overloads Function Validate(paramNombreFicheroFileInfo As FileInfo) As ValidationResult
            Try
                ' A Nothing argument is thrown here and caught by the ArgumentNullException clause
                ' below. So every later step, including the general Exception clause, runs with a
                ' non-null FileInfo whose FullName can be read.
                If paramNombreFicheroFileInfo Is Nothing Then Throw New ArgumentNullException

                Dim estado As Boolean = False
                Dim mensajeResultado As String
                ' FileInfo.Extension includes the leading dot, for example ".mp4" for "clip.mp4",
                ' and is an empty string when the name has no extension. The Using block disposes
                ' the InternetMimeType even when an exception passes to the Catch clauses.
                Using myMine As New InternetMimeType
                    myMine.BuscarTiposMime(paramNombreFicheroFileInfo.Extension)
                    ' An extension may map to several media types. The first one whose main type
                    ' is "video", compared ignoring case, makes the file valid and ends the loop.
                    For Each item As MimeTypeVO In myMine.ListaMimeTypesEncontrados
                        If String.Equals(item.TipoMimePrincipal, "video", StringComparison.OrdinalIgnoreCase) Then
                            estado = True
                            mensajeResultado = ComponerMensajeParaErrorContent(
                                paramIsValid:=estado,
                                paramNombreVideo:=paramNombreFicheroFileInfo.FullName,
                                paramNombreDelError:=Nothing,
                                paramDescripcionDelProblema:=String.Empty
                            )
                            SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
                            Exit For
                        End If
                    Next
                    ' This is reached when no video type was found, including when the search
                    ' returned an empty list.
                    If Not estado Then
                        estado = False
                        mensajeResultado = ComponerMensajeParaErrorContent(
                            paramIsValid:=estado,
                            paramNombreVideo:=paramNombreFicheroFileInfo.FullName,
                            paramNombreDelError:=Nothing,
                            paramDescripcionDelProblema:="No es un video "
                        )
                        SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
                    End If
                End Using
            Catch ex As MimeTypeException
                ''.. No se como sigue el proceso, pero seguramente se ha quedado sin memoria
                If ex.TipoProblema = MimeTypeException.TipoProblemaE.None Then
                    Dim estado As Boolean
                    Dim mensajeResultado As String

                    estado = False
                    mensajeResultado = ComponerMensajeParaErrorContent(
                        paramIsValid:=estado,
                        paramNombreVideo:=paramNombreFicheroFileInfo.FullName,
                        paramNombreDelError:="ArgumentException",
                        paramDescripcionDelProblema:="se dispara ha una excepción no critica y no se porque. " &
                            "Supongo que NO es un video "
                    )
                    SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
                ElseIf ex.TipoProblema = MimeTypeException.TipoProblemaE.ExtensionConValorNull Then
                    Dim estado As Boolean
                    Dim mensajeResultado As String

                    estado = False
                    mensajeResultado = ComponerMensajeParaErrorContent(
                            paramIsValid:=estado,
                            paramNombreVideo:=paramNombreFicheroFileInfo.FullName,
                            paramNombreDelError:="ArgumentException",
                            paramDescripcionDelProblema:="El fichero no tiene extensión. " &
                                "Supongo que NO es un video "
                    )
                    SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
                ElseIf ex.TipoProblema = MimeTypeException.TipoProblemaE.ExtensionBuscadaNoExisteEnLaListaMime Then
                    Dim estado As Boolean
                    Dim mensajeResultado As String

                    estado = False
                    mensajeResultado = ComponerMensajeParaErrorContent(
                        paramIsValid:=estado,
                        paramNombreVideo:=paramNombreFicheroFileInfo.FullName,
                        paramNombreDelError:="FormatException",
                        paramDescripcionDelProblema:=String.Format("La extensión [{0}] no esta registrada como un tipo (valido) MymeTipe. Supongo que NO es un video ", paramNombreFicheroFileInfo.Extension)
                    )
                    SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
                ElseIf ex.TipoProblema = MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNull Then
                    Dim mensajeResultado As String

                    ' This branch and the next build a multi-line diagnostic report and throw it,
                    ' instead of storing an invalid result like the other TipoProblema branches.
                    Using mystringWriter As New StringWriter(CultureInfo.CurrentCulture)
                        mystringWriter.WriteLine("----")
                        ' "F" is the full date and long time pattern of the current culture.
                        mystringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                        ' GetCurrentMethod resolves to this Validate overload, so the line reads
                        ' module > MimeTypeEsVideoValidationRule > Validate.
                        mystringWriter.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name,
                                                                          Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                                                          Reflection.MethodBase.GetCurrentMethod.Name)
                        mystringWriter.WriteLine("Problemas en la clase que comprueba si un fichero (FileInfo) corresponde a un video o no.")
                        mystringWriter.WriteLine("----")
                        mystringWriter.WriteLine("Valores de trabajo de la clase")
                        If paramNombreFicheroFileInfo Is Nothing Then
                            mystringWriter.WriteLine("Nombre de fichero recibido tiene un valor NULL")
                        Else
                            mystringWriter.WriteLine("Nombre original [{0}]", paramNombreFicheroFileInfo.FullName)
                        End If
                        mystringWriter.WriteLine("----")
                        mystringWriter.WriteLine("Datos del error")
                        mystringWriter.WriteLine("Problema GORDO de programación")
                        mystringWriter.WriteLine("Estoy analizando extensiones de fichero")
                        mystringWriter.WriteLine("Estoy Buscando los tipos mime correspondiente a una extension de fichero")
                        mystringWriter.WriteLine("Y este error viene del análisis de una cadena que contiene un tipo mime y busca las extensiones que le corresponden")
                        mystringWriter.WriteLine("y el error me esta indicando que la cadena Tiene un valor NULL, Empty o WhiteSpace")
                        mystringWriter.WriteLine("No tiene ningún sentido")
                        mystringWriter.WriteLine("----")
                        mystringWriter.WriteLine("Mensaje de error del sistema:")
                        If ex Is Nothing Then
                            mystringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                        Else
                            If ex.GetType Is Nothing Then
                                mystringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                            Else
                                mystringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                            End If
                            mystringWriter.WriteLine("TipoProblema: [{0}]", ex.TipoProblema.ToString)
                            mystringWriter.WriteLine("Message: [{0}]", ex.Message)
                        End If
                        mystringWriter.WriteLine("/ Eof")
                        mystringWriter.Flush()
                        mensajeResultado = mystringWriter.ToString
                    End Using
                    ' This is thrown from inside a Catch clause, so the ArgumentNullException and
                    ' Exception clauses of the same Try do not handle it. It leaves Validate and
                    ' reaches the caller, and ResultadoValidacion is not updated for this call.
                    Throw New Exception(mensajeResultado)
                ElseIf ex.TipoProblema = MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNoExisteEnLaListaMime Then
                    Dim mensajeResultado As String

                    Using mystringWriter As New StringWriter(CultureInfo.CurrentCulture)
                        mystringWriter.WriteLine("----")
                        mystringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                        mystringWriter.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name,
                                                                          Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                                                          Reflection.MethodBase.GetCurrentMethod.Name)
                        mystringWriter.WriteLine("Problemas en la clase que comprueba si un fichero (FileInfo) corresponde a un video o no.")
                        mystringWriter.WriteLine("----")
                        mystringWriter.WriteLine("Valores de trabajo de la clase")
                        If paramNombreFicheroFileInfo Is Nothing Then
                            mystringWriter.WriteLine("Nombre de fichero recibido tiene un valor NULL")
                        Else
                            mystringWriter.WriteLine("Nombre original [{0}]", paramNombreFicheroFileInfo.FullName)
                        End If
                        mystringWriter.WriteLine("----")
                        mystringWriter.WriteLine("Datos del error")
                        mystringWriter.WriteLine("Problema GORDO de programación")
                        mystringWriter.WriteLine("Estoy analizando extensiones de fichero")
                        mystringWriter.WriteLine("Estoy Buscando los tipos mime correspondiente a una extension de fichero")
                        mystringWriter.WriteLine("Y este error viene del análisis de una cadena que contiene un tipo mime y busca las extensiones que le corresponden")
                        mystringWriter.WriteLine("y el error me esta indicando que la cadena no existe en la colección de elementos Mime")
                        mystringWriter.WriteLine("No tiene ningún sentido")
                        mystringWriter.WriteLine("----")
                        mystringWriter.WriteLine("Mensaje de error del sistema:")
                        If ex Is Nothing Then
                            mystringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                        Else
                            If ex.GetType Is Nothing Then
                                mystringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                            Else
                                mystringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                            End If
                            mystringWriter.WriteLine("TipoProblema: [{0}]", ex.TipoProblema.ToString)
                            mystringWriter.WriteLine("Message: [{0}]", ex.Message)
                        End If
                        mystringWriter.WriteLine("/ Eof")
                        mystringWriter.Flush()
                        mensajeResultado = mystringWriter.ToString
                    End Using
                    ' As in the previous branch, this report goes to the caller as a plain
                    ' Exception instead of becoming an invalid result, and no result is stored.
                    Throw New Exception(mensajeResultado)
                ElseIf ex.TipoProblema = MimeTypeException.TipoProblemaE.ExcepcionNoControlada Then
                    Dim estado As Boolean
                    Dim mensajeResultado As String

                    estado = False
                    mensajeResultado = ComponerMensajeParaErrorContent(
                        paramIsValid:=estado,
                        paramNombreVideo:=paramNombreFicheroFileInfo.FullName,
                        paramNombreDelError:="Exception",
                        paramDescripcionDelProblema:="Ha ocurrido un error no determinado analizando el fichero. " & ex.Message
                    )
                    SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
                End If
            Catch ex As ArgumentNullException
                Dim estado As Boolean
                Dim mensajeResultado As String

                estado = False
                mensajeResultado = ComponerMensajeParaErrorContent(
                    paramIsValid:=estado,
                    paramNombreVideo:="Falta el nombre fichero File Info",
                    paramNombreDelError:="ArgumentNullException",
                    paramDescripcionDelProblema:="El objeto fileinfoEntrada tiene un valor [Nothing]"
                )
                SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
            Catch ex As Exception
                Dim estado As Boolean
                Dim mensajeResultado As String

                estado = False
                mensajeResultado = ComponerMensajeParaErrorContent(
                        paramIsValid:=estado,
                        paramNombreVideo:=paramNombreFicheroFileInfo.FullName,
                        paramNombreDelError:="Exception",
                        paramDescripcionDelProblema:="Ha ocurrido un error no determinado analizando el fichero. " & ex.Message
                )
                SetResultadoValidacion = New ValidationResult(estado, mensajeResultado)
            End Try
            ' Every branch above stores a result before this point, except a MimeTypeException
            ' whose TipoProblema matches none of the listed values. In that case the result of the
            ' previous call, or the initial ValidResult, is returned.
            Return ResultadoValidacion
        End Function

#Region "Metodo Dispose"
        ''' <summary>
        ''' Indica si el objeto ya ha sido destruido.
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <historial>Modificaciones Realizadas:
        ''' </historial> 
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' This only sets the flag, since there is nothing to release, and both caller branches are
        ''' empty. Validate does not check IsDisposed, so a disposed instance keeps validating.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                ''.. En principio nada que hacer todavia
                'Advertencia:
                'campoDisposedValue == True, significa que el objeto YA HA SIDO DESTRUIDO o esta en proceso de hacerlo
                campoDisposedValue = True

                If paramQuienMeLLama Then
                    'Llamada desde el método Dispose de la propia clase
                Else
                    'El método Dispose ha sido invocado por el Garbage Collector
                End If
            End If
        End Sub

        ''' <summary>
        ''' Método para destruir la clase de forma controlada y sin fugas de memoria<br/>
        ''' (Solo clases que implementan <see cref="System.IDisposable"/>)<br/>
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <historial>Modificaciones Realizadas:
        ''' </historial> 
        Public Sub Dispose() Implements IDisposable.Dispose
            ''.. Debe de ser TRUE ya que le estoy indicando que ha sido llmado desde MyDispose y no por el Garbage Collector
            Dispose(True)
            ' Impedir que se llame al finalizador.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
