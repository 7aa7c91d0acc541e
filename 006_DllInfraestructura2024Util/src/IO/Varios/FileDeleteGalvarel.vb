Imports System.Globalization
Imports System.IO
Imports System.Security
Imports System.Threading
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Interfaces

Imports Dll_Infraestructura2024.Util.NomFic

Namespace IO.Varios

    ''' <summary>
    ''' La clase FileDelete es la forma de borrar un fichero existente
    ''' Para más información leer la ayuda de clase
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FileDeleteGalvarel
        Inherits ImplementacionValidationResult
        Implements ICommandSencilla

        ''' <summary>
        ''' Objeto que contiene toda la funcionalidad posible de un FileInfo
        ''' Para activar y validar los datos lanzar un "Validate"
        ''' </summary>
        ''' <returns>Nombre del fichero y toda la información del mismo</returns>
        ''' <remarks>Objeto tipo NombreDeFichero2020 para capturar el campo de entrada</remarks>
        Public Property NombreFicheroOriginal As NombreDeFichero2020
            Get
                ' Returns a clone so callers cannot change the stored name through the returned
                ' object.
                Return campoNombreFicheroOriginal.Clone
            End Get
            Set(value As NombreDeFichero2020)
                If value Is Nothing Then
                    campoNombreFicheroOriginal = NombreDeFichero2020.CreateNew
                Else
                    If Not NombreDeFichero2020.Equals(campoNombreFicheroOriginal, value) Then
                        campoNombreFicheroOriginal = value.Clone
                    End If
                End If
            End Set
        End Property
        Private campoNombreFicheroOriginal As NombreDeFichero2020

        ''' <summary>
        ''' Constructor. Crea un objeto válido con el la propiedades
        ''' </summary>
        Protected Sub New()
            ' Every public constructor runs this first and assigns the real name afterwards, so
            ' the field is never Nothing once construction ends.
            NombreFicheroOriginal = NombreDeFichero2020.CreateNew
        End Sub

        ''' <summary>
        ''' Constructor. Crea un objeto válido con el la propiedades
        ''' </summary>
        Public Shared Function CreateNew() As FileDeleteGalvarel
            Return New FileDeleteGalvarel()
        End Function

        ''' <summary>
        ''' Constructor. Crea un objeto válido con el la propiedades
        ''' </summary>
        Public Shared Function Create(paramNombreFicheroOriginal As NombreDeFichero2020) As FileDeleteGalvarel
            Return New FileDeleteGalvarel(paramNombreFicheroOriginal)
        End Function

        ''' <summary>
        ''' Constructor. Crea un objeto con el nombre a borrar introducido.
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal">Ruta y nombre del fichero a borrar</param>
        Public Sub New(paramNombreFicheroOriginal As NombreDeFichero2020)
            Me.New
            ' Clone is called on the argument before the setter sees it, so Nothing fails here
            ' with NullReferenceException. The setter would otherwise accept Nothing. The setter
            ' then clones again.
            NombreFicheroOriginal = paramNombreFicheroOriginal.Clone
        End Sub

        ''' <summary>
        ''' Constructor. Crea un objeto con el nombre a borrar introducido.
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginalString">Ruta y nombre del fichero a borrar</param>
        Public Sub New(paramNombreFicheroOriginalString As String)
            Me.New
            NombreFicheroOriginal = New NombreDeFichero2020(paramNombreFicheroOriginalString)
        End Sub

        ''' <summary>
        ''' Constructor. Crea un objeto con el nombre a borrar introducido.
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginalFileInfo">Ruta y nombre del fichero a borrar</param>
        Public Sub New(paramNombreFicheroOriginalFileInfo As FileInfo)
            Me.New
            NombreFicheroOriginal = New NombreDeFichero2020(paramNombreFicheroOriginalFileInfo)
        End Sub

        ''' <summary>
        ''' Evento que indica que el cambio en CanExecute
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
        ''' <summary>
        ''' The field starts True. The first CanExecute that returns False raises CanExecuteChanged,
        ''' and the first that returns True raises nothing.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Indica si hay datos para poder borrar o no
        ''' </summary>
        ''' <returns>Boolean. TRUE: si se puede borrar. FALSE -> No hay datos para borrar</returns>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim resultadoCanExecute As Boolean

            ' This only checks that a name is present. Whether the file exists on disk is decided
            ' later, inside ProcesoDelete.
            If NombreFicheroOriginal Is Nothing OrElse
               NombreFicheroOriginal.IsEmpty Then
                resultadoCanExecute = False
            Else
                resultadoCanExecute = True
            End If

            If Not Object.Equals(campoCanExecuteAnterior, resultadoCanExecute) Then
                campoCanExecuteAnterior = resultadoCanExecute
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return resultadoCanExecute
        End Function

        ''' <summary>
        ''' Command execute Trabajo
        ''' Hace el TRABAJO
        ''' No valida
        ''' Lanza Excepciones
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            ' Unlike the copy command, this does not call CanExecute. An empty name reaches
            ' ProcesoDelete and ends in FileDeleteException.
            ProcesoDelete()
        End Sub

        ''' <summary>
        ''' Borra el fichero, del nombre que contiene la propiedad
        ''' </summary>
        Private Sub ProcesoDelete()
            ' The getter returns a clone, so the whole retry loop works on a copy of the stored
            ' name.
            ProcesoDelete(NombreFicheroOriginal)
        End Sub


        ''' <summary>
        ''' Borra el fichero del nombre recibido como parámetro.
        ''' Si el fichero está bloqueado lo vuelve a intentar durante 10 segundos.
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal">El nombre del fichero a borrar</param>
        Private Sub ProcesoDelete(paramNombreFicheroOriginal As NombreDeFichero2020)
            ' These checks throw before the loop, so no ValidationResult is stored for a Nothing
            ' or empty name.
            If paramNombreFicheroOriginal Is Nothing Then
                Throw New FileDeleteException(Nothing, $"ArgumentException - Nombre de fichero con valor NULL", Nothing)
            End If
            If paramNombreFicheroOriginal.IsEmpty Then
                Throw New FileDeleteException(Nothing, $"ArgumentException - Nombre de fichero con valor Empty", Nothing)
            End If

            'Borro el fichero
            Dim OK As Boolean
            ' The deadline uses the local wall clock. For example, a start at 12:00:00 means
            ' retries stop at about 12:00:10. Clock or daylight-saving changes move that limit.
            Dim max_Time As Date = Date.Now
            max_Time = max_Time.AddSeconds(10)

            ' The loop repeats only when OK ends False. Success sets it True, and every exception
            ' other than IOException leaves through Throw.
            Do
                Try
                    OK = True
                    ' A file that is not on disk counts as a successful delete and is stored as
                    ' valid with an explanatory text, so repeating the command does no harm.
                    If Not paramNombreFicheroOriginal.NombreFicheroFileInfo.Exists Then
                        Dim ComponerMensaje As String =
                            ImplementacionValidationResult.ComponerMensajeParaErrorContent(True, "Delete",
                                paramNombreFicheroOriginal.NombreFicheroFileInfo.FullName,
                                "FileNotFounfException",
                                "No se ha borrado porque NO EXISTE en el disco. Doy por buena la operación de borrado")
                        SetResultadoValidacion = New ValidationResult(True, ComponerMensaje)
                    Else
                        paramNombreFicheroOriginal.NombreFicheroFileInfo.Delete()
                        Dim ComponerMensaje As String =
                            ImplementacionValidationResult.ComponerMensajeParaErrorContent(True, "Delete",
                                paramNombreFicheroOriginal.NombreFicheroFileInfo.FullName,
                                String.Empty,
                                "Fichero Borrado sin problemas")
                        SetResultadoValidacion = New ValidationResult(True, ComponerMensaje)
                    End If

                Catch ex As ArgumentNullException
                    ' Keep this Catch order. ArgumentNullException derives from ArgumentException,
                    ' and FileNotFoundException and PathTooLongException derive from IOException.
                    ' If one of them moves below its base, the base handler catches it instead,
                    ' and the last two would land in the retry path.
                    Dim ExcepcionPropia As New FileDeleteException(paramNombreFicheroOriginal,
                                                     "[ArgumentNullException] No se ha borrado el fichero", ex)
                    SetResultadoValidacion = New ValidationResult(True, ExcepcionPropia.Message)
                    'Exception Propia
                    Throw ExcepcionPropia

                Catch ex As ArgumentException
                    Dim ExcepcionPropia As New FileDeleteException(paramNombreFicheroOriginal,
                                                     "[ArgumentException] No se ha borrado el fichero.", ex)
                    SetResultadoValidacion = New ValidationResult(True, ExcepcionPropia.Message)
                    'Exception Propia
                    Throw ExcepcionPropia

                Catch ex As FileNotFoundException
                    Dim ExcepcionPropia As New FileDeleteException(paramNombreFicheroOriginal,
                                                     "[FileNotFoundException] No se ha borrado el fichero", ex)
                    SetResultadoValidacion = New ValidationResult(True, ExcepcionPropia.Message)
                    'Exception Propia
                    Throw ExcepcionPropia

                Catch ex As PathTooLongException
                    Dim ExcepcionPropia As New FileDeleteException(paramNombreFicheroOriginal,
                                                     "[PathTooLongException] No se ha borrado el fichero", ex)
                    SetResultadoValidacion = New ValidationResult(True, ExcepcionPropia.Message)
                    'Exception Propia
                    Throw ExcepcionPropia

                Catch ex As IOException
                    ' IOException is the only case that repeats the delete, for example when the
                    ' file is open elsewhere. Each attempt overwrites the stored result, so after
                    ' the last try it holds the most recent IOException message.
                    Dim ComponerMensaje As String =
                        ImplementacionValidationResult.ComponerMensajeParaErrorContent(False, "Delete",
                            paramNombreFicheroOriginal.NombreFicheroFileInfo.FullName, "IOException",
                            $"Este error se debe a bloqueos por ficheros ocupados. Volver a intentarlo - {ex.Message}")
                    SetResultadoValidacion = New ValidationResult(False, ComponerMensaje)
                    ' There is no pause between attempts, so a locked file is retried as fast as
                    ' the loop runs until the deadline.
                    OK = False

                    'Controlamos el TimeOut
                    If Not (Date.Compare(max_Time, Date.Now) > 0) Then
                        ' Past the deadline the IOException becomes the inner exception of a
                        ' FileDeleteException. NombreFicheroOriginal holds the same name that the
                        ' only caller passes in.
                        Throw New FileDeleteException(NombreFicheroOriginal, Nothing, ex)
                    End If
                    OK = False

                Catch ex As NotSupportedException
                    Dim ExcepcionPropia As New FileDeleteException(paramNombreFicheroOriginal,
                                       "[NotSupportedException] No se ha borrado el fichero", ex)
                    SetResultadoValidacion = New ValidationResult(True, ExcepcionPropia.Message)
                    'Exception Propia
                    Throw ExcepcionPropia

                Catch ex As SecurityException
                    Dim ExcepcionPropia As New FileDeleteException(paramNombreFicheroOriginal,
                                       "[SecurityException] No se ha borrado el fichero", ex)
                    SetResultadoValidacion = New ValidationResult(True, ExcepcionPropia.Message)
                    'Exception Propia
                    Throw ExcepcionPropia

                Catch ex As UnauthorizedAccessException
                    Dim ExcepcionPropia As New FileDeleteException(paramNombreFicheroOriginal,
                                       "[UnauthorizedAccessException] No se ha borrado el fichero", ex)
                    SetResultadoValidacion = New ValidationResult(True, ExcepcionPropia.Message)
                    'Exception Propia
                    Throw ExcepcionPropia

                Catch ex As Exception
                    Dim ExcepcionPropia As New FileDeleteException(paramNombreFicheroOriginal,
                                       "[system.Exception] No se ha borrado el fichero", ex)
                    SetResultadoValidacion = New ValidationResult(True, ExcepcionPropia.Message)
                    'Exception Propia
                    Throw ExcepcionPropia

                End Try

                'Controlamos el TimeOut
                'Reviso si hay que seguir probando
                If Not OK AndAlso Not (Date.Compare(max_Time, Date.Now) > 0) Then
                    ' The IOException handler checks the deadline earlier. If the deadline passes
                    ' between that check and this one, the delete has still failed, so it ends in
                    ' FileDeleteException, and the stored result keeps the last IOException message.
                    Throw New FileDeleteException(paramNombreFicheroOriginal, "[IOException] No se ha borrado el fichero", Nothing)
                End If
            Loop Until OK

        End Sub

        ''' <summary>
        ''' Disposable wrapper.
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Indica quién me llama. TRUE - Llamada a mano o por parte del programador. FALSE: Not defined.</param>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            ' Control de reentrada.
            If Not IsDisposed Then
                If paramQuienMeLLama Then
                    ' Libera los recursos disponibles para la recolección de elementos no utilizados (administrados) 

                    ' Elmino el objeto
                    If NombreFicheroOriginal IsNot Nothing Then
                        ' This assignment goes through the setter, which stores a new empty name
                        ' instead of Nothing. NombreFicheroOriginal therefore stays readable after
                        ' Dispose.
                        NombreFicheroOriginal = Nothing
                    End If

                End If

                ' Elimino lo que tenga que eliminar el Padre
                MyBase.Dispose(True)

            End If
        End Sub
    End Class

    ''' <summary>
    ''' Excepciones por problemas en el BORRADO de ficheros
    ''' Ayudas adicionales del sistema disponibles en: 
    ''' https://msdn.microsoft.com/en-us/library/ms182186(v=vs.80).aspx
    ''' </summary>
    <Serializable>
    Public Class FileDeleteException
        Inherits Exception

        ''' <summary>
        ''' Crea un TEXTO con toda la información de la Excepción
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal">Objeto del tipo con la ruta del fichero a borrar</param>
        ''' <param name="paramMessageDeError">Texto con los mensajes de información del error</param>
        ''' <param name="paramExcepcion">Excepción devuelta por un método</param>
        ''' <returns>Texto multilínea para pasar a la función base / raiz - [Exception(String, Exception)]</returns>
        Private Shared Function ComponerMensajeERROR(paramNombreFicheroOriginal As NombreDeFichero2020,
                                                     paramMessageDeError As String,
                                                     paramExcepcion As Exception) As String
            Dim MensajeParaUsuario As String

            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                ' GetCurrentMethod inside this shared method resolves to FileDeleteException.
                sw.WriteLine("Error [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                ' Uses the long date/time pattern "F" of the current culture, so the text changes
                ' with culture and time zone.
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR al BORRAR un fichero del disco.")

                sw.WriteLine("----")
                sw.WriteLine("Valores de trabajo de la clase")
                ' Unlike the copy exception, this text tells a Nothing name apart from an empty
                ' one.
                If paramNombreFicheroOriginal Is Nothing Then
                    sw.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                Else
                    If paramNombreFicheroOriginal.IsEmpty Then
                        sw.WriteLine("Nombre original [{0}]", "Esta declarado pero su variable interna FileInfo tiene un valor NULL")
                    Else
                        sw.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
                    End If
                End If

                sw.WriteLine("----")
                If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    sw.WriteLine("Mensaje de error:")
                    sw.WriteLine(paramMessageDeError)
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
            MyBase.New($"Se ha producido un error al borrar un fichero del disco")
        End Sub

        ''' <summary>
        ''' Constructor. Crea una excepion base del sistema con datos de entrada / salida
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal">Objeto del tipo con la ruta del fichero a borrar</param>
        ''' <param name="paramMessageDeError">Texto con los mensajes de información del error</param>
        ''' <param name="paramExcepcion">Excepción devuelta por un método</param>
        Public Sub New(paramNombreFicheroOriginal As NombreDeFichero2020,
                       paramMessageDeError As String,
                       paramExcepcion As Exception)
            ' The message is built before the base constructor runs. This class stores no name
            ' property, so only Message and InnerException keep the data.
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal, paramMessageDeError, paramExcepcion), paramExcepcion)
        End Sub

        ''' <summary>
        ''' Constructor. Crea una excepion que recibe una respuesta de alguna librería interna
        ''' </summary>
        ''' <param name="paramInnerException">La excepción del sistema que recibe este objeto. OBLIGATORIO</param>
        Public Sub New(paramInnerException As Exception)
            ' A Nothing argument fails here with NullReferenceException, because Message is read
            ' before the base constructor runs.
            MyBase.New(ComponerMensajeERROR(Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
        End Sub

    End Class

End Namespace
