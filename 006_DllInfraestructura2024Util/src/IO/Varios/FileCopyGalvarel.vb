Imports System.Globalization
Imports System.IO
Imports System.Security

Imports System.Windows.Controls

Imports Dll_Infraestructura2024.Util.NomFic

Namespace IO.Varios

    ''' <summary>
    ''' La clase FileCopy es la forma de copiar un fichero existente
    ''' Para más información leer la ayuda de clase
    ''' </summary>
    ''' <remarks> </remarks>
    Public Class FileCopy2024Galvarel
        Inherits FileCopyRenameBase2024

        ''' <summary>
        ''' Only CreateNew uses this. The base constructor runs Reset, so the object starts with an
        ''' empty file pair and a "not executed" result.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Command CreateNew
        ''' Crea el objeto CreateNew
        ''' No lanza Excepciones
        ''' </summary>
        ''' <returns>Objeto FileCopyGalvarel (SIN Excepciones)</returns>
        Public Shared Function CreateNew() As FileCopy2024Galvarel
            ' The object comes back without files. Both file properties must be assigned before
            ' ExecuteTrabajo can pass CanExecute.
            Return New FileCopy2024Galvarel()
        End Function

        ''' <summary>
        ''' Este constructor no hace una validación inicial de datos
        ''' </summary>
        ''' <param name="paramValorEntradaNombreFicheroViejoFI">Fichero origen a copiar</param>
        ''' <param name="paramValorEntradaNombreFicheroNuevoFI">Fichero nuevo</param>
        ''' <remarks></remarks>
        Public Sub New(paramValorEntradaNombreFicheroViejoFI As FileInfo, paramValorEntradaNombreFicheroNuevoFI As FileInfo)
            MyBase.New(paramValorEntradaNombreFicheroViejoFI, paramValorEntradaNombreFicheroNuevoFI)
        End Sub

        ''' <summary>
        ''' Command execute Trabajo
        ''' Hace el TRABAJO
        ''' Valida con CanExecute antes de hacer la copia
        ''' </summary>
        Public Overrides Sub ExecuteTrabajo()
            ' CanExecute runs Validate, refreshes ResultadoValidacion and may raise
            ' CanExecuteChanged. When it returns False nothing is copied, and the validation
            ' outcome stays stored.
            If CanExecute Then
                ' The outcome is read from ResultadoValidacion, which ProcesoCopy sets before
                ' returning.
                ProcesoCopy()
            End If
        End Sub

        ''' <summary>
        ''' Realiza la copia de un fichero.
        ''' Si se produce un error no lanza excepción, lo deja en el resultado de validación.
        ''' Pre-Condiciones:
        '''  1-Que los nombres de ficheros, tanto el original como el copy tengan valor
        ''' Post-Condiciones:
        '''  1-Copy -&gt; Copia los datos de Original a Copy
        '''  2-Si Copy ya existe no se sobreescribe y el resultado es de error
        ''' </summary>
        ''' <remarks>Las condiciones de la operación se explican en la ayuda on-line</remarks>
        Private Function ProcesoCopy() As ValidationResult
            Dim MensajePorError As String
            Dim resultadoAnt As ValidationResult

            Try
                ' With overwrite set to False, an existing destination makes File.Copy throw
                ' IOException. The Catch turns that into an invalid result and the existing file
                ' stays as it was.
                File.Copy(ValorEntradaFicheroViejoFI.FullName, ValorEntradaFicheroNuevoFI.FullName, False)

                ' The class name goes as process identifier. The text carries the full source path
                ' but only the destination's name.
                Dim ComponerMensaje As String = ComponerMensajeParaErrorContent(True,
                                                                                System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name,
                                                                                ValorEntradaFicheroViejoFI.FullName, Nothing,
                                                                                String.Format("Copiado OK en el fichero [{0}]", ValorEntradaFicheroNuevoFI.Name))
                resultadoAnt = New ValidationResult(True, ComponerMensaje)

            Catch ex As Exception
                ' The four-argument overload tags the message with the base class name. It passes
                ' the exception type as the error name and its Message as the description.
                MensajePorError = ComponerMensajeParaErrorContent(False, ValorEntradaFicheroViejoFI.FullName, ex.GetType.ToString, ex.Message)
                resultadoAnt = New ValidationResult(False, MensajePorError)
            End Try

            ' Stores a copy through the base setter, so ResultadoValidacion holds the outcome of
            ' this copy until the next Validate or CanExecute.
            SetResultadoValidacion = resultadoAnt
            Return resultadoAnt
        End Function

    End Class

    ''' <summary>
    ''' Excepciones por problemas en la COPIA de ficheros
    ''' Ayudas adicionales del sistema disponibles en: 
    ''' https://msdn.microsoft.com/en-us/library/ms182186(v=vs.80).aspx
    ''' </summary>
    <Serializable>
    Public Class FileCopyException
        Inherits Exception

        ''' <summary>
        ''' Objeto que contiene toda la funcionalidad posible de un FileInfo
        ''' Está SINCRONIZADO con el objeto NombreDeFichero2020
        ''' Para activar y validar los datos lanzar un "Validate"
        ''' </summary>
        ''' <returns>Objeto NombreFichero Original</returns>
        ''' <remarks>Objeto tipo NombreDeFichero2020 para capturar el campo de entrada</remarks>
        Public Property NombreFicheroOriginal As NombreDeFichero2020
            Get
                ' Returns a clone so callers cannot change the stored name through the returned
                ' object.
                Return campoNombreFicheroOriginal.Clone
            End Get
            Set(value As NombreDeFichero2020)
                ' Nothing is replaced with an empty name, so after any assignment the field is
                ' never Nothing.
                If value Is Nothing Then
                    campoNombreFicheroOriginal = NombreDeFichero2020.CreateNew
                Else
                    ' An equal value keeps the stored instance and skips the clone.
                    If Not NombreDeFichero2020.Equals(campoNombreFicheroOriginal, value) Then
                        campoNombreFicheroOriginal = value.Clone
                    End If
                End If
            End Set
        End Property
        Private campoNombreFicheroOriginal As NombreDeFichero2020

        ''' <summary>
        ''' Objeto que contiene toda la funcionalidad posible de un FileInfo
        ''' Está SINCRONIZADO con el objeto NombreDeFichero2020
        ''' Para activar y validar los datos lanzar un "Validate"
        ''' </summary>
        ''' <returns>Objeto NombreFichero Destino</returns>
        ''' <remarks>Objeto tipo NombreDeFichero2020 para capturar el campo de entrada / salida</remarks>
        Public Property NombreFicheroDestino As NombreDeFichero2020
            Get
                Return campoNombreFicheroDestino.Clone
            End Get
            Set(value As NombreDeFichero2020)
                If value Is Nothing Then
                    campoNombreFicheroDestino = NombreDeFichero2020.CreateNew
                Else
                    If Not NombreDeFichero2020.Equals(campoNombreFicheroDestino, value) Then
                        campoNombreFicheroDestino = value.Clone
                    End If
                End If
            End Set
        End Property
        Private campoNombreFicheroDestino As NombreDeFichero2020

        ''' <summary>
        ''' Crea un TEXTO con toda la información de la Excepción
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal">Objeto del tipo Entrada con la ruta del fichero origen. Opcional</param>
        ''' <param name="paramNuevoNombreDeFichero">Objeto del tipo con la ruta del fichero nuevo. Opcional</param>
        ''' <param name="paramMessage">Texto con los mensajes de información del error. Opcional</param>
        ''' <param name="paramExcepcion">Excepción devuelta por un método. Opcional</param>
        ''' <returns>Texto multilínea para pasar a la función base / raiz - [Exception(String, Exception)]</returns>
        Private Shared Function ComponerMensajeERROR(paramNombreFicheroOriginal As NombreDeFichero2020,
                                                     paramNuevoNombreDeFichero As NombreDeFichero2020,
                                                     paramMessage As String,
                                                     paramExcepcion As Exception) As String
            Dim MensajeParaUsuario As String

            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                ' GetCurrentMethod inside this shared method resolves to FileCopyException.
                sw.WriteLine("Error [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                ' Uses the long date/time pattern "F" of the current culture, so the text changes
                ' with culture and time zone.
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR al realizarse una COPIA de ficheros.")
                sw.WriteLine("FileCopyGalvarel2021.Copy(Original, Nuevo)")

                sw.WriteLine("----")
                sw.WriteLine("Valores de trabajo de la clase")
                ' Nothing and an empty name print the same placeholder, and FullName is read only
                ' for a name that has a value.
                If paramNombreFicheroOriginal Is Nothing OrElse
                    paramNombreFicheroOriginal.IsEmpty Then
                    sw.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                Else
                    sw.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
                End If
                If paramNuevoNombreDeFichero Is Nothing OrElse
                    paramNuevoNombreDeFichero.IsEmpty Then
                    sw.WriteLine("Nombre nuevo [{0}]", "Nombre Copia tiene un valor NULL")
                Else
                    sw.WriteLine("Nombre nuevo [{0}]", paramNuevoNombreDeFichero.FullName)
                End If

                sw.WriteLine("----")
                If Not String.IsNullOrWhiteSpace(paramMessage) Then
                    sw.WriteLine("Mensaje de error:")
                    sw.WriteLine(paramMessage)
                Else
                    sw.WriteLine("Sin mensaje de error del usuario")
                End If

                sw.WriteLine("----")
                If paramExcepcion IsNot Nothing Then
                    sw.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    sw.WriteLine("Message del sistema:")
                    sw.WriteLine("{0}", paramExcepcion.Message)
                Else
                    sw.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If

                sw.WriteLine("/ Eof")

                sw.Flush()
                MensajeParaUsuario = sw.ToString
            End Using

            Return MensajeParaUsuario

        End Function

        ''' <summary>
        ''' Constructor. Crea una excepion base del sistema
        ''' </summary>
        Protected Sub New()
            MyBase.New($"Se ha producido un error al cambiar de nombre un fichero")
            NombreFicheroOriginal = NombreDeFichero2020.CreateNew
            NombreFicheroDestino = NombreDeFichero2020.CreateNew
        End Sub

        ''' <summary>
        ''' Constructor. Crea una excepion base del sistema con datos de entrada / salida
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal">Objeto del tipo Entrada con la ruta del fichero origen. Opcional</param>
        ''' <param name="paramNuevoNombreDeFichero">Objeto del tipo con la ruta del fichero nuevo. Opcional</param>
        ''' <param name="paramMessage">Texto con los mensajes de información del error. Opcional</param>
        ''' <param name="paramExcepcion">Excepción devuelta por un método. Opcional</param>
        Public Sub New(paramNombreFicheroOriginal As NombreDeFichero2020,
                       paramNuevoNombreDeFichero As NombreDeFichero2020,
                       paramMessage As String,
                       paramExcepcion As Exception)
            ' The message has to be built before the base constructor runs, so it comes from a
            ' shared helper. The properties are set afterwards, and a Nothing argument becomes an
            ' empty name through the setters.
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal, paramNuevoNombreDeFichero, paramMessage, paramExcepcion), paramExcepcion)
            NombreFicheroOriginal = paramNombreFicheroOriginal
            NombreFicheroDestino = paramNuevoNombreDeFichero
        End Sub

        ''' <summary>
        ''' Constructor. Crea una excepion que recibe una respuesta de alguna librería interna
        ''' </summary>
        ''' <param name="paramInnerException">La excepción del sistema que recibe este objeto. NO OPCIONAL. NO ADMITE Null en la llamada. OBLIGATORIO.</param>
        Public Sub New(paramInnerException As Exception)
            ' A Nothing argument fails here with NullReferenceException, because Message is read
            ' before the base constructor runs. The name properties start as empty names.
            MyBase.New(ComponerMensajeERROR(Nothing, Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
            campoNombreFicheroOriginal = NombreDeFichero2020.CreateNew
            campoNombreFicheroDestino = NombreDeFichero2020.CreateNew
        End Sub

    End Class

End Namespace
