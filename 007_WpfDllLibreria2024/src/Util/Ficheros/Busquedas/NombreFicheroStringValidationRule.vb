' Checks a full file name against the disk and the OpcionesDeBusquedaVO flags, and keeps the
' outcome as a ResultadoValidacionPersonalizada. Callers set the options and the name, through a
' constructor or the properties, then call a Validate overload. Each call rebuilds the result, and
' only when every check passes does it store a FileInfo for the file. The checks run in this
' order: a non-blank name, an existing parent directory, options present, then readability,
' existence, size, and the read-only, system and hidden attributes. The options decide which of
' these problems only add a note. Dispose also disposes the options object.
Imports System.ComponentModel
Imports System.IO

Namespace Util.Ficheros.Busquedas
    Public Class NombreFicheroStringValidationRule
        Implements IDisposable

#Region "Campos"
        ''' <summary>
        ''' Replaced by every Validate call. The parameterless constructor fills it first, so the
        ''' property has a value before the first validation.
        ''' </summary>
        Private _ResultadoValidacion As ResultadoValidacionPersonalizada
        ''' <summary>
        ''' Validate reads the Permitir* flags from this object. Dispose disposes it, so the rule
        ''' takes ownership of whatever object is assigned here.
        ''' </summary>
        Private _OpcionesDeBusqueda As OpcionesDeBusquedaVO
        ''' <summary>
        ''' La validación se aplica sobre la cadena de entrada
        ''' de NombreCompletoFicheroQueSeAnalizaString, y si el objeto
        ''' es válido, se crea una instancia de fichero y se carga su valor en el objeto.
        ''' </summary>
        ''' <remarks></remarks>
        Private _NombreFicheroQueSeAnalizaFI As FileInfo
        ''' <summary>
        ''' Cadena de entrada que se espera que contenga el nombre
        ''' completo de un fichero.
        ''' Ej. c:\MisFicheros\MiFichero.txt
        ''' Se valida que contenga un nombre completo antes de instanciar
        ''' un objeto de tipo FileInfo.
        ''' </summary>
        ''' <remarks></remarks>
        Private _NombreCompletoFicheroQueSeAnalizaString As String
#End Region

#Region "Propiedades"
        Public ReadOnly Property ResultadoValidacion As ResultadoValidacionPersonalizada
            Get
                Return _ResultadoValidacion
            End Get
        End Property

        ''' <summary>
        ''' Forwards to the stored result, so it reflects the last Validate call, or the default
        ''' result before any call.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Me.ResultadoValidacion.IsValid
            End Get
        End Property

        ''' <summary>
        ''' Objeto que contiene las opciones que se utilizarán al realizar
        ''' la búsqueda del fichero.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO
            Get
                Return _OpcionesDeBusqueda
            End Get
            Set(ByVal value As OpcionesDeBusquedaVO)
                _OpcionesDeBusqueda = value
            End Set
        End Property

        ''' <summary>
        ''' Objeto que representa el fichero dado como entrada en la
        ''' validación. Esta propiedad sólo se establece, si la cadena
        ''' de entrada contiene un objeto que es válido para el disco.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreFicheroQueSeAnalizaFI As FileInfo
            Get
                ' Nothing until a Validate run passes every check, and reset to Nothing at the
                ' start of each run.
                Return _NombreFicheroQueSeAnalizaFI
            End Get
        End Property

        ''' <summary>
        ''' Cadena de entrada que se espera que contenga el nombre completo de un fichero. Ej. c:\MisFicheros\MiFichero.txt
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' Se valida que contenga un nombre completo antes de instanciar
        ''' un objeto de tipo FileInfo.
        ''' </remarks>
        Public Property NombreCompletoFicheroQueSeAnalizaString As String
            Get
                Return _NombreCompletoFicheroQueSeAnalizaString
            End Get
            Set(ByVal value As String)
                _NombreCompletoFicheroQueSeAnalizaString = value
            End Set
        End Property
#End Region

#Region "Constructores"
        ''' <summary>
        ''' Every other constructor chains here, so each instance starts with a result object rather
        ''' than Nothing.
        ''' </summary>
        Public Sub New()
            _ResultadoValidacion = New ResultadoValidacionPersonalizada
        End Sub

        Public Sub New(ByVal paramOpcionesBusqueda As OpcionesDeBusquedaVO, ByVal paramNombreCompletoFicheroQueSeAnalizaString As String)
            Me.New()
            Me.OpcionesDeBusqueda = paramOpcionesBusqueda
            Me.NombreCompletoFicheroQueSeAnalizaString = paramNombreCompletoFicheroQueSeAnalizaString
        End Sub

        ''' <summary>
        ''' Leaves the name empty, so a Validate call with no argument fails the blank-name check
        ''' until a name is supplied.
        ''' </summary>
        Public Sub New(ByVal paramOpcionesBusqueda As OpcionesDeBusquedaVO)
            Me.New(paramOpcionesBusqueda, String.Empty)
        End Sub
#End Region

#Region "Metodos"
        ''' <summary>
        ''' Builds one message line. Example: isValid True, problem None, name c:\a.txt and no
        ''' description give " ** Fichero IsValid True  | c:\a.txt | ", because {0,-5} pads True to
        ''' five characters. When a problem type is given, its enum name replaces the file name, so
        ''' the name argument is not shown.
        ''' </summary>
        Private Shared Function ComponerMensajeParaErrorContent(ByVal paramIsValid As Boolean, ByVal paramNombreCompletoDelFicheroString As String, _
                                                                ByVal paramTipoProblema As TipoProblemaValidacionE, _
                                                                ByVal paramDescripcionDelProblema As String) As String
            Using memStreamWriter As New StringWriter
                memStreamWriter.Write(" ** Fichero IsValid {0,-5} |", Convert.ToString(paramIsValid))
                If paramTipoProblema <> TipoProblemaValidacionE.None Then
                    memStreamWriter.Write(" {0} |", paramTipoProblema.ToString())
                Else
                    If Not String.IsNullOrWhiteSpace(paramNombreCompletoDelFicheroString) Then
                        memStreamWriter.Write(" {0} |", paramNombreCompletoDelFicheroString)
                    End If
                End If
                If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
                    memStreamWriter.Write(" {0} ", paramDescripcionDelProblema)
                End If
                memStreamWriter.Write(" ")
                memStreamWriter.Flush()
                Return memStreamWriter.ToString
            End Using
        End Function

        ''' <summary>
        ''' Only FullName is used; the parameterless Validate examines the file again from disk.
        ''' </summary>
        Public Function Validate(ByVal paramNombreFicheroFileInfo As FileInfo) As ResultadoValidacionPersonalizada
            Return Me.Validate(paramNombreFicheroFileInfo.FullName)
        End Function

        ''' <summary>
        ''' Stores the name in the property, so later parameterless Validate calls check the same
        ''' name again.
        ''' </summary>
        Public Function Validate(ByVal paramNombreFicheroString As String) As ResultadoValidacionPersonalizada
            Me.NombreCompletoFicheroQueSeAnalizaString = paramNombreFicheroString
            Return Me.Validate()
        End Function

        Public Function Validate() As ResultadoValidacionPersonalizada
            _ResultadoValidacion = ResultadoValidacionPersonalizada.CreateNew()
            Dim isValid As Boolean = True
            Dim tipoError As TipoProblemaValidacionE = TipoProblemaValidacionE.None
            Dim msgMsjError As String = String.Empty
            Dim lstMsjError As New List(Of String)
            ' Cleared before any check, so a failing run never leaves behind the FileInfo from an
            ' earlier successful run.
            _NombreFicheroQueSeAnalizaFI = Nothing
            ' IsNullOrWhiteSpace also covers Nothing, so an unset name is reported the same way as
            ' an empty one.
            If String.IsNullOrWhiteSpace(NombreCompletoFicheroQueSeAnalizaString) Then
                isValid = False
                tipoError = TipoProblemaValidacionE.ArgumentException
                ' The method name fills the file-name slot but is not printed, because tipoError
                ' is not None. The message reads " ** Fichero IsValid False | ArgumentException |
                ' La cadena ... ". This path returns before the options are checked.
                msgMsjError = ComponerMensajeParaErrorContent(isValid, System.Reflection.MethodBase.GetCurrentMethod.Name, tipoError, "La cadena de entrada que debería contener un objeto [String], tiene un valor [Empty] o [WhiteSpace]")
                _ResultadoValidacion = New ResultadoValidacionPersonalizada(isValid, tipoError, msgMsjError)
                Return _ResultadoValidacion
            End If
            '----------------------------------------------
            'Validar que la ruta del fichero existe.
            Dim strRutaFichero As String = System.IO.Path.GetDirectoryName(NombreCompletoFicheroQueSeAnalizaString)
            ' Directories of three characters or fewer are not checked. For example, "c:\a.txt"
            ' gives "c:\" (length 3) and is skipped, while "c:\Datos\a.txt" gives "c:\Datos"
            ' (length 8), which must exist. A bare "a.txt" gives an empty directory and a root
            ' such as "c:\" gives Nothing; both are also skipped.
            If strRutaFichero IsNot Nothing AndAlso strRutaFichero.Length > 3 Then
                ' Building a DirectoryInfo can throw for a malformed path. Any such exception
                ' becomes an Exception result that names the directory and gives the exception
                ' message.
                Try
                    Dim di As New IO.DirectoryInfo(strRutaFichero)
                    If di.Exists = False Then
                        isValid = False
                        tipoError = TipoProblemaValidacionE.DirectoryNotFoundException
                        msgMsjError = ComponerMensajeParaErrorContent(isValid, System.Reflection.MethodBase.GetCurrentMethod.Name, tipoError, String.Format("ERROR - La ruta de acceso especificada no es válida [{0}]", strRutaFichero))
                        _ResultadoValidacion = New ResultadoValidacionPersonalizada(isValid, tipoError, msgMsjError)
                        Return _ResultadoValidacion
                    End If
                Catch ex As Exception
                    isValid = False
                    tipoError = TipoProblemaValidacionE.Exception
                    msgMsjError = ComponerMensajeParaErrorContent(False, System.Reflection.MethodBase.GetCurrentMethod.Name, tipoError, String.Format("ERROR - La ruta de acceso especificada no es válida [{0}] - [{1}]", strRutaFichero, ex.Message))
                    _ResultadoValidacion = New ResultadoValidacionPersonalizada(isValid, tipoError, msgMsjError)
                    Return _ResultadoValidacion
                End Try
            End If
            '----------------------------------------------
            If Me.OpcionesDeBusqueda Is Nothing Then
                isValid = False
                tipoError = TipoProblemaValidacionE.ArgumentNullException
                msgMsjError = ComponerMensajeParaErrorContent(isValid, System.Reflection.MethodBase.GetCurrentMethod.Name, tipoError, "El objeto que contiene las opciones de búsqueda, tiene un valor [NULL]")
                _ResultadoValidacion = New ResultadoValidacionPersonalizada(isValid, tipoError, msgMsjError)
                Return _ResultadoValidacion
            End If
            ' Declared outside the Try so the Finally block can close it if an exception leaves it
            ' open.
            Dim fichero As FileStream = Nothing
            Try
                Dim unFichero As New FileInfo(NombreCompletoFicheroQueSeAnalizaString)
                If unFichero.Exists Then
                    ' Opening for read and closing at once proves the file can be read. A locked
                    ' file or denied access throws here and goes to the IOException or
                    ' UnauthorizedAccessException handler instead of the attribute checks.
                    fichero = File.Open(unFichero.FullName, FileMode.Open, FileAccess.Read)
                    fichero.Close()
                    fichero = Nothing
                End If
                ' Exit Try jumps to Finally in both branches, so a missing file never reaches the
                ' later checks and never gets its FileInfo stored. When
                ' PermitirFicherosQueNoExistenEnDisco is set, the result stays valid but keeps
                ' tipoError FileNotFoundException, because the closing success block is skipped.
                If unFichero.Exists = False Then
                    tipoError = TipoProblemaValidacionE.FileNotFoundException
                    If Me.OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco = False Then
                        isValid = False
                        msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR - El fichero no existe en el disco [{0}] ", unFichero.FullName))
                        lstMsjError.Add(msgMsjError)
                    Else
                        msgMsjError = ComponerMensajeParaErrorContent(True, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("Observación - Se permiten usar ficheros que no existen en el disco [{0}] ", unFichero.FullName))
                        lstMsjError.Add(msgMsjError)
                    End If
                    Exit Try
                End If
                ' An allowed empty file only adds a note and carries on, so one run can collect
                ' several notes, for example FileEmpty then FileReadOnly, before the closing
                ' success line.
                If unFichero.Length = 0 Then
                    tipoError = TipoProblemaValidacionE.FileEmpty
                    If Me.OpcionesDeBusqueda.PermitirFicherosVacios = False Then
                        isValid = False
                        msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR -  El fichero esta vacío (Empty) [{0}] ", unFichero.FullName))
                        lstMsjError.Add(msgMsjError)
                        Exit Try
                    Else
                        msgMsjError = ComponerMensajeParaErrorContent(True, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("Observación -  El fichero esta vacío (Empty) pero se permite su uso [{0}] ", unFichero.FullName))
                        lstMsjError.Add(msgMsjError)
                    End If
                End If
                'Configuraciones de sólo lectura - System.IO.FileAttributes.ReadOnly.
                If (unFichero.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    ' Read-only is tested only after the size check passed or was allowed. An
                    ' empty read-only file with empty files forbidden therefore reports only
                    ' FileEmpty.
                    tipoError = TipoProblemaValidacionE.FileReadOnly
                    If Me.OpcionesDeBusqueda.PermitirFicherosReadOnly = False Then
                        isValid = False
                        msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR - El fichero es ReadOnly [{0}] ", unFichero.FullName))
                        lstMsjError.Add(msgMsjError)
                        Exit Try
                    Else
                        msgMsjError = ComponerMensajeParaErrorContent(True, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("Observación - El fichero es ReadOnly pero se permite su uso [{0}] ", unFichero.FullName))
                        lstMsjError.Add(msgMsjError)
                    End If
                End If
                'Configuraciones de sistema - System.IO.FileAttributes.System.
                If (unFichero.Attributes And FileAttributes.System) = FileAttributes.System Then
                    isValid = False
                    tipoError = TipoProblemaValidacionE.FileSystem
                    msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR - El fichero es de sistema (System) [{0}] ", unFichero.FullName))
                    lstMsjError.Add(msgMsjError)
                    Exit Try
                End If
                'Ficheros ocultos - System.IO.FileAttributes.Hidden.
                If (unFichero.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                    tipoError = TipoProblemaValidacionE.FileHidden
                    If Me.OpcionesDeBusqueda.PermitirFicherosOcultos = False Then
                        isValid = False
                        msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR - El fichero es oculto (Hidden) [{0}] ", unFichero.FullName))
                        lstMsjError.Add(msgMsjError)
                        Exit Try
                    Else
                        msgMsjError = ComponerMensajeParaErrorContent(True, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("Observación - El fichero es oculto (Hidden) pero se permite su uso [{0}] ", unFichero.FullName))
                        lstMsjError.Add(msgMsjError)
                    End If
                End If
                ' Every failing branch above leaves with Exit Try, so this point is reached only
                ' when no check failed. tipoError is reset to None here even if allowed problems
                ' such as FileEmpty were noted.
                If isValid = True Then
                    ' Si todas las validaciones llevadas acabo han sido satisfactorias, 
                    ' se actualiza la referencia al fichero.
                    Me._NombreFicheroQueSeAnalizaFI = unFichero
                    isValid = True
                    tipoError = TipoProblemaValidacionE.None
                    ' With Nothing as the description, the line holds only the validity flag and
                    ' the file name.
                    msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, Nothing)
                    lstMsjError.Add(msgMsjError)
                End If
            Catch ex_argumentnullexception As ArgumentNullException
                isValid = False
                tipoError = TipoProblemaValidacionE.ArgumentNullException
                msgMsjError = ComponerMensajeParaErrorContent(isValid, System.Reflection.MethodBase.GetCurrentMethod.Name, tipoError, String.Format("ERROR - La cadena de entrada tiene un valor [Nothing] -  {0} ", ex_argumentnullexception.Message))
                lstMsjError.Add(msgMsjError)
            Catch ex_argumentexception As ArgumentException
                isValid = False
                tipoError = TipoProblemaValidacionE.ArgumentException
                msgMsjError = ComponerMensajeParaErrorContent(isValid, System.Reflection.MethodBase.GetCurrentMethod.Name, tipoError, String.Format("ERROR -  La cadena de entrada tiene un valor [Empty] o [WhiteSpace] -  {0} ", ex_argumentexception.Message))
                lstMsjError.Add(msgMsjError)
            Catch ex_unauthorizedaccessexception As UnauthorizedAccessException
                isValid = False
                tipoError = TipoProblemaValidacionE.UnauthorizedAccessException
                msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR -  Acceso a FileName denegado -  {0} ", ex_unauthorizedaccessexception.Message))
                lstMsjError.Add(msgMsjError)
            Catch ex_securityexception As System.Security.SecurityException
                isValid = False
                tipoError = TipoProblemaValidacionE.SecurityException
                msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR -  El llamador no dispone del permiso requerido  -  {0} ", ex_securityexception.Message))
                lstMsjError.Add(msgMsjError)
            Catch ex_pathtoolongexception As PathTooLongException
                isValid = False
                tipoError = TipoProblemaValidacionE.PathTooLongException
                msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR -  Ruta demasiado larga  -  {0} ", ex_pathtoolongexception.Message))
                lstMsjError.Add(msgMsjError)
            Catch ex_IOexception As System.IO.IOException
                isValid = False
                tipoError = TipoProblemaValidacionE.IOException
                msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR -  Error no determinado de entrada / salida   -  {0} ", ex_IOexception.Message))
                lstMsjError.Add(msgMsjError)
            Catch ex_notsupportedexception As NotSupportedException
                isValid = False
                tipoError = TipoProblemaValidacionE.NotSupportedException
                msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR - FileName con cráteres extraños  -  {0} ", ex_notsupportedexception.Message))
                lstMsjError.Add(msgMsjError)
            Catch ex As Exception
                isValid = False
                tipoError = TipoProblemaValidacionE.Exception
                msgMsjError = ComponerMensajeParaErrorContent(isValid, Me.NombreCompletoFicheroQueSeAnalizaString, tipoError, String.Format("ERROR - Error no previsto  -  {0} ", ex.Message))
                lstMsjError.Add(msgMsjError)
            Finally
                ' Runs after every path through the Try, including Exit Try and each handler, and
                ' is the only place the result is built for those paths. Messages are joined with
                ' a line break between them, so two notes give two lines with no trailing break.
                msgMsjError = String.Empty
                Dim i As Integer = 0
                Using memStreamWriter As New StringWriter
                    For Each unMensajeError As String In lstMsjError
                        If i > 0 Then
                            memStreamWriter.WriteLine()
                        End If
                        memStreamWriter.Write(unMensajeError)
                        i += 1
                    Next
                    memStreamWriter.Flush()
                    msgMsjError = memStreamWriter.ToString
                End Using
                ' If the joined text still ends with Environment.NewLine, this removes the last
                ' two characters, the length of a CR LF newline.
                If msgMsjError.EndsWith(Environment.NewLine) Then
                    msgMsjError = msgMsjError.Remove(msgMsjError.Length - 2)
                End If
                _ResultadoValidacion = New ResultadoValidacionPersonalizada(isValid, tipoError, msgMsjError)
                ' Closes a stream left open when an exception was thrown between File.Open and
                ' Close.
                If fichero IsNot Nothing Then
                    fichero.Close()
                End If
            End Try
            'Fin validaciones.
            '----------------------------------------------
            Return _ResultadoValidacion
        End Function
#End Region


#Region "IDisposable Support"
        ''' <summary>
        ''' Set as the first step of Dispose, so repeated Dispose calls do nothing.
        ''' </summary>
        Private campoDisposedValue As Boolean
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                Me.campoDisposedValue = True
                ' Managed references are released only when the argument is True, as it is from
                ' the public Dispose. The options object is disposed, not just dropped, so a
                ' caller that shares it must not use it afterwards.
                If paramQuienMeLLama Then
                    If Me.ResultadoValidacion IsNot Nothing Then
                        _ResultadoValidacion = Nothing
                    End If
                    If Me.OpcionesDeBusqueda IsNot Nothing Then
                        Me.OpcionesDeBusqueda.Dispose()
                        Me.OpcionesDeBusqueda = Nothing
                    End If
                    If Me.NombreFicheroQueSeAnalizaFI IsNot Nothing Then
                        _NombreFicheroQueSeAnalizaFI = Nothing
                    End If
                End If
                ' The name is cleared for either argument value.
                Me.NombreCompletoFicheroQueSeAnalizaString = Nothing
            End If
        End Sub

        ' Visual Basic agregó este código para implementar correctamente el modelo desechable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose (disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
