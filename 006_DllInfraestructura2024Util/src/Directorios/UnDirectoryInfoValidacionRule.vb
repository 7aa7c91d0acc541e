#Region "Imports"

Imports System.IO
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Globalization
#End Region 'Imports


Namespace Directorios
''' <summary>
''' Clase que sirve para validar un directorio usando los controles de Windows
''' bajo el namespace WindowsBase.dll
''' </summary>
''' <remarks></remarks>
Public Class UnDirectoryInfoValidacionRule
    Inherits System.Windows.Controls.ValidationRule
    Implements IDisposable

#Region "Propiedades"

    ''' <summary>
    ''' Holds the most recent result produced by this instance. Validate writes it at its start and
    ''' again at each exit, the lambda in ValidateUnDirectoryInfo writes it when it finishes,
    ''' IsValid reads it, and Dispose clears it, so every caller of one instance shares this single
    ''' value.
    ''' </summary>
    Property ResultadoValidacion As System.Windows.Controls.ValidationResult

    ''' <summary>
    ''' Gives a plain Boolean view of the last stored result, so code that does not handle
    ''' ValidationResult objects can still ask whether the last check passed.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            ' No result is stored before the first validation or after Dispose has cleared it, and
            ' in that state the rule reports the directory as not valid instead of failing on a
            ' null reference.
            If Me.ResultadoValidacion Is Nothing Then

                Return False

            Else

                ' Otherwise the answer comes straight from the stored ValidationResult, so it
                ' reflects whichever method wrote the property last.
                Return Me.ResultadoValidacion.IsValid

            End If
        End Get
    End Property
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Constructor oculto para que tenga que invocarse a través de 
    ''' un método con nombre
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        ' Because this constructor is Protected, code outside the class must go through CreateNew,
        ' while derived classes can still chain to it; it only runs the parameterless
        ' ValidationRule constructor.
        MyBase.New

    End Sub
#End Region

#Region "Metodos Principales"
    ''' <summary>
    ''' Constructor con nombre
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function CreateNew() As UnDirectoryInfoValidacionRule
        ' Each call returns a separate instance, so each instance has its own ResultadoValidacion
        ' and disposed flag.
        Return New UnDirectoryInfoValidacionRule()
    End Function

    ''' <summary>
    ''' Entry point for WPF binding validation. It checks that the bound value is a DirectoryInfo,
    ''' passes it to ValidateUnDirectoryInfo with the label "Ruta Original", and then rebuilds the
    ''' result so that a pass always carries the same fixed message. Every exit path also stores the
    ''' returned result in ResultadoValidacion.
    ''' </summary>
    Public Overloads Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult

        ' The property is set to a passing result before any check runs, and each path below then
        ' overwrites it. A caller that reads IsValid while this call is still running sees True.
        ResultadoValidacion = New ValidationResult(True, "Los datos son correctos")

        If (paramCultureInfo Is Nothing) Then

            ' A null culture is replaced with the current culture, so the StringWriter instances
            ' below always get a format provider.
            paramCultureInfo = System.Globalization.CultureInfo.CurrentCulture

        End If

        ' A null value is rejected before the cast. DirectCast of Nothing to a reference type
        ' would succeed and pass Nothing on, so this branch is where the null case gets its own
        ' multi-line message.
        If (paramValue Is Nothing) Then

            ' The message is built line by line and begins and ends with a blank line, so it
            ' stands apart when shown in the UI. The writer formats with the culture chosen above.
            Using miValidacion As New System.IO.StringWriter(paramCultureInfo)

                miValidacion.WriteLine("")
                miValidacion.WriteLine("Problemas valor  [Nothing]")
                miValidacion.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [System.IO.DirectoryInfo]")
                miValidacion.WriteLine("y en realidad contiene un valor [Nothing] ")
                miValidacion.WriteLine("")
                miValidacion.Flush()

                ' ToString returns everything written so far, and that text becomes the
                ' ErrorContent of the failing result.
                ResultadoValidacion = New ValidationResult(False, miValidacion.ToString)

                ' The Return sits inside the Using block, so the writer is disposed as the method
                ' leaves, after ToString has already copied the text.
                Return ResultadoValidacion
            End Using

        End If


        ' This is declared outside the Try so that the call after the Try can use it. Any path
        ' where the cast fails has already returned inside the Catch.
        Dim miDirectoryInfo As DirectoryInfo

        Try

            ' DirectCast only succeeds when the runtime object is a DirectoryInfo or derives from
            ' it. Any other type, such as a String path, throws InvalidCastException, and the
            ' Catch below turns it into a failing result.
            miDirectoryInfo = DirectCast(paramValue, DirectoryInfo)

        Catch errorAlCopnvertirEnUnDirectoryInfo As Exception

            ' The conversion failure is reported in the same framed layout as the null case. The
            ' exception message is added so the user can see which type was actually received.
            Using miValidacion As New System.IO.StringWriter(paramCultureInfo)

                miValidacion.WriteLine("")
                miValidacion.WriteLine("Problemas de conversión")
                miValidacion.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [System.IO.DirectoryInfo]")
                ' The writer uses composite formatting, so {0} is replaced by the exception's
                ' Message text.
                miValidacion.WriteLine("Problema: {0}", errorAlCopnvertirEnUnDirectoryInfo.Message)
                miValidacion.WriteLine("")
                miValidacion.Flush()

                ResultadoValidacion = New ValidationResult(False, miValidacion.ToString)

                Return ResultadoValidacion
            End Using

        End Try

        ' The real checks happen here. The label "Ruta Original" is written into every problem
        ' message that ValidateUnDirectoryInfo records, so the user can tell which path was
        ' rejected.
        ResultadoValidacion = ValidateUnDirectoryInfo(miDirectoryInfo, "Ruta Original")

        ' ValidateUnDirectoryInfo returns "Validacion OK [path]" when it passes. This branch swaps
        ' that text for the fixed message, so a successful Validate never shows the path itself.
        If ResultadoValidacion.IsValid = True Then

            ResultadoValidacion = New ValidationResult(True, "Los datos son correctos")

        Else

            ' On failure a new result is built from the text of ErrorContent. Every result that
            ' ValidateUnDirectoryInfo produces carries a String there, so the message text is kept
            ' as it was.
            ResultadoValidacion = New ValidationResult(False, ResultadoValidacion.ErrorContent.ToString)

        End If

        ' The value returned to WPF is the same object that now sits in ResultadoValidacion.
        Return ResultadoValidacion

    End Function

    ''' <summary>
    ''' Método para validar un directorio (sin contar con [ValidationResult])
    ''' </summary>
    ''' <param name="paramDirectorio">Directorio que se va a validar</param>
    ''' <param name="paramTextoInfo">Etiqueta identificativa para la traza de errores</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidateUnDirectoryInfo(ByVal paramDirectorio As DirectoryInfo, Optional ByVal paramTextoInfo As String = "Directorio inicial") As System.Windows.Controls.ValidationResult

        '---------------------------------------------------------------------------------------------
        '---Ver si hemos recibido o no, el directorio solicitado.
        If paramDirectorio Is Nothing Then

            ' A null directory returns at once with code [01]. This return does not assign
            ' ResultadoValidacion, so IsValid keeps whatever value was stored earlier unless the
            ' caller stores the returned result, as Validate does.
            Return (New ValidationResult(False, "[01] [La Ruta]  Problema: [Directorio] tiene un valor NULL"))

        End If
        '---------------------------------------------------------------------------------------------
        '---Control del parámetro que indica el nombre del directorio inicial.
        If String.IsNullOrWhiteSpace(paramTextoInfo) = True Then

            ' A missing or blank label is replaced, so each "[{0}]" in the messages below always
            ' shows some text. The value used here differs in capital letters from the default of
            ' the Optional parameter.
            paramTextoInfo = "Directorio Inicial"

        End If
        '---------------------------------------------------------------------------------------------

        Dim tareaValidacion As Threading.Tasks.Task = New Threading.Tasks.Task(Sub()

                                      ' The root is declared outside the inner Try blocks because
                                      ' the character scan later reuses it to cut the root off the
                                      ' path. If GetPathRoot throws, it stays String.Empty and
                                      ' nothing is removed.
                                      Dim nombreUnidadDisco As String = String.Empty

                                      ' This receives the path without its root, so the
                                      ' forbidden-character scan only looks at the folder part.
                                      Dim rutaPath_NombreCompleto As String = String.Empty

                                      '---------------------------------------------------------------------------------------------
                                      Dim ValoresValidos As Boolean = True

                                      ' Every problem message is collected here. At the end, the
                                      ' number of entries in this list, not the ValoresValidos
                                      ' flag, decides whether the result passes. Checks are
                                      ' chained by ValoresValidos, so usually only the first
                                      ' failing check adds entries.
                                      Dim listaProblemasEncontrados As New List(Of String)

                                      '*********************************************************************************************
                                      '*********************************************************************************************

                                      '********************************************************************************************
                                      '********************************************************************************************
                                      'https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-document-file-spaces-using-the-obsolete-short-file-naming-convention
                                      '********************************************************************************************
                                      '********************************************************************************************

                                      If ValoresValidos = True Then

                                          ' An empty FullName stops every later check that depends
                                          ' on ValoresValidos and records code [02].
                                          If String.IsNullOrEmpty(paramDirectorio.FullName) = True Then

                                              ValoresValidos = False

                                              listaProblemasEncontrados.Add(String.Format("[02] [La Ruta] [{0}] Problema:  tiene un valor EMPTY", paramTextoInfo))

                                          End If

                                      End If

                                      If ValoresValidos = True Then

                                          ' Empty strings were already handled by the check above,
                                          ' so this one only catches text made of whitespace
                                          ' alone, such as three spaces, and records code [03].
                                          If String.IsNullOrWhiteSpace(paramDirectorio.FullName) Then

                                              ValoresValidos = False

                                              listaProblemasEncontrados.Add(String.Format("[03] [La Ruta] [{0}] Problema: Tiene un valor WhiteSpace", paramTextoInfo))

                                          End If

                                      End If

                                      '********************************************************************************************
                                      '********************************************************************************************
                                      '********************************************************************************************

                                      If ValoresValidos = True Then

                                          ' The limit is 260 characters or more, so a
                                          ' 259-character FullName passes and a 260-character one
                                          ' fails. Two [04] entries are added: a general
                                          ' explanation, then the label together with the full
                                          ' path.
                                          If paramDirectorio.FullName.Length >= 260 Then

                                              ValoresValidos = False

                                              ' This message has no placeholders, so String.Format
                                              ' returns its text unchanged.
                                              listaProblemasEncontrados.Add(String.Format("[04] [La Ruta] Problema: Nombre de directorio  es una cadena que tiene mas de 260 caracteres [NotSupportedException]"))

                                              listaProblemasEncontrados.Add(String.Format("[04] [La Ruta] Problema: [{0}] {1}", paramTextoInfo, paramDirectorio.FullName))

                                          End If

                                      End If
                                      '********************************************************************************************
                                      '********************************************************************************************

                                      Try

                                          '********************************************************************************************
                                          '** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-drive-letters
                                          '********************************************************************************************
                                          '********************************************************************************************

                                          nombreUnidadDisco = Path.GetPathRoot(paramDirectorio.FullName)

                                          '********************************************************************************************
                                          '********************************************************************************************

                                          If ValoresValidos = True Then

                                              ' Path.GetPathRoot returns Nothing for a null path.
                                              ' That case gets its own code, [05], before the
                                              ' empty check below, so the Length calls that follow
                                              ' never run on Nothing.
                                              If nombreUnidadDisco Is Nothing Then

                                                  ValoresValidos = False

                                                  listaProblemasEncontrados.Add(String.Format("[05] [La unidad de disco] [{0}] Problema: Es NULL. No se permiten por Regla de negocio", paramTextoInfo))

                                              End If
                                          End If

                                          If ValoresValidos = True Then

                                              ' An empty root means the path has no root part. It
                                              ' records code [06] and skips every check that
                                              ' follows.
                                              If nombreUnidadDisco.Length = 0 Then

                                                  ValoresValidos = False

                                                  listaProblemasEncontrados.Add(String.Format("[06] [La unidad de disco]  [{0}] Problema: Es EMPTY. No se permiten por Regla de negocio", paramTextoInfo))

                                              End If

                                          End If

                                          '********************************************************************************************
                                          '***** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-unix-full-file-path
                                          '***  (Unix systems only) The forward slash character ( /) is the root. 
                                          '********************************************************************************************
                                          '********************************************************************************************
                                          If ValoresValidos = True Then

                                              '---Si tiene un solo carácter.
                                              If nombreUnidadDisco.Length = 1 Then

                                                  ' A root made only of a forward slash is treated as
                                                  ' a Unix-style root and rejected with code [07]. Any
                                                  ' other one-character root does not fail here.
                                                  If nombreUnidadDisco = "/" Then

                                                      ValoresValidos = False

                                                      listaProblemasEncontrados.Add(String.Format("[07] [La unidad de disco] [{0}] Problema: Es [/] Una ruta Unix. No se permiten porque no se tratan.", paramTextoInfo))

                                                  End If

                                              End If

                                          End If

                                          '********************************************************************************************
                                          '***** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-relative-file-path-segments
                                          '***  Paths can include these special characters or relative file path segments to represent the current and parent directories: 
                                          '***   - The current directory ( .)
                                          '***   - The parent directory ( ..)
                                          '********************************************************************************************
                                          '********************************************************************************************
                                          If ValoresValidos = True Then

                                              ' For a two-character root, the three checks below
                                              ' run one after another, and the letter-and-colon
                                              ' test runs even after an earlier check has failed.
                                              ' For example, ".." records [08] and then also [10],
                                              ' because '.' is not a letter, and "\\" records [09]
                                              ' and [10]. A root such as "C:" passes all of them.
                                              If nombreUnidadDisco.Length = 2 Then

                                                  Dim salirSinOperar As Boolean = False

                                                  Try

                                                      '--- Si tiene un directorio relativo 
                                                      '---  (.) Directorio Actual; (..) Directorio Padre 
                                                      If salirSinOperar = False Then

                                                          ' This is an exact comparison, so only the two-dot
                                                          ' form is caught here. The three-character forms are
                                                          ' handled in the block for length 3.
                                                          If nombreUnidadDisco = ".." Then

                                                              ValoresValidos = False

                                                              listaProblemasEncontrados.Add(String.Format("[08] [La unidad de disco] [{0}] Problema: Es [..] es una ruta relativa. No se permiten porque no se tratan,", paramTextoInfo))

                                                          End If

                                                      End If

                                                      '********************************************************************************************
                                                      '***** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-document-file-spaces-using-the-obsolete-short-file-naming-convention
                                                      '***   You can identify document file spaces (DOS) using the obsolete short file naming convention. 
                                                      '***  En DOS There were eight characters for the primary name, a period (.), and three characters (the extension). 
                                                      '***  The conventions for these file spaces are either: 
                                                      '***  \\?\C:\ 4 carácteres
                                                      '***  \\.\COM1 4 carácteres
                                                      '********************************************************************************************
                                                      '********************************************************************************************

                                                      If salirSinOperar = False Then

                                                          ' A root of exactly two backslashes is treated as
                                                          ' the start of a UNC path. Longer UNC roots are
                                                          ' caught later by the StartsWith test in the block
                                                          ' for four or more characters.
                                                          If nombreUnidadDisco = "\\" Then

                                                              ValoresValidos = False

                                                              listaProblemasEncontrados.Add(String.Format("[09] [La unidad de disco] [{0}] Problema: Es [\\] una ruta de acceso windows UNC - que no se permiten porque no se tratan", paramTextoInfo))

                                                          End If

                                                      End If

                                                      '********************************************************************************************
                                                      '***** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-drive-letters
                                                      '***   On Windows systems, the path format starts with:  
                                                      '***   Un carácter A-Z o a-z Que hace referencia a la unidad. 
                                                      '***   Los dos puntos (:)
                                                      '***   El delimitador de directorios " \" (carácterr barra - invertida)
                                                      '********************************************************************************************
                                                      '********************************************************************************************

                                                      If salirSinOperar = False Then

                                                          '******************************************************** 1º
                                                          If Char.IsLetter(nombreUnidadDisco(0)) = False Then

                                                              ' Char.IsLetter accepts any Unicode letter, not only
                                                              ' A to Z, so a root whose first character is an
                                                              ' accented letter followed by a colon also passes.
                                                              ValoresValidos = False

                                                              listaProblemasEncontrados.Add(String.Format("[10] [La unidad de disco] [{0}] Problema: El primer carácter tiene que ser una letra", paramTextoInfo))

                                                          Else

                                                              '*******************************************************2º

                                                              If nombreUnidadDisco(1) <> ":"c Then

                                                                  ValoresValidos = False

                                                                  listaProblemasEncontrados.Add(String.Format("[11] [La unidad de disco] [{0}] Problema: El Segundo carácter tiene que ser los dos puntos (:)", paramTextoInfo))

                                                              Else

                                                                  ' This is reached only when the first character is a
                                                                  ' letter and the second is a colon. The whole block
                                                                  ' runs only while ValoresValidos is True, so
                                                                  ' assigning True again keeps the path open for the
                                                                  ' checks that follow.
                                                                  ValoresValidos = True

                                                              End If

                                                          End If

                                                      End If

                                                  Catch errorNoPrevisto As Exception

                                                      ' Any exception while indexing the root is turned
                                                      ' into code [18], which includes the label, the full
                                                      ' path and the exception message, and the chained
                                                      ' checks below are skipped.
                                                      ValoresValidos = False

                                                      listaProblemasEncontrados.Add(String.Format("[18] [La unidad de disco]  [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, errorNoPrevisto.Message))

                                                  End Try

                                              End If

                                          End If


                                          '********************************************************************************************
                                          '***** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-drive-letters
                                          '***   On Windows systems, the path format starts with:  
                                          '***   Un carácter A-Z o a-z Que hace referencia a la unidad. 
                                          '***   Los dos puntos (:)
                                          '***   El delimitador de directorios " \" (carácterr barra - invertida)
                                          '********************************************************************************************
                                          '********************************************************************************************
                                          If ValoresValidos = True Then

                                              ' For a three-character root the same
                                              ' letter-and-colon rule applies, and the third
                                              ' character must also be a directory separator. For
                                              ' example, "C:\" passes, "C:/" also passes because
                                              ' the alternate separator is accepted, and "C:x"
                                              ' records [12].
                                              If nombreUnidadDisco.Length = 3 Then

                                                  Dim salirSinOperar As Boolean = False

                                                  '******************************************************** 0º

                                                  Try

                                                      '--- Si tiene un directorio relativo 
                                                      '---  (.) Directorio Actual; (..) Directorio Padre 
                                                      If salirSinOperar = False Then

                                                          ' Both slash styles after the two dots are rejected
                                                          ' with code [13]. Because the letter test below
                                                          ' still runs, "../" also records [10].
                                                          If nombreUnidadDisco = "../" OrElse nombreUnidadDisco = "..\" Then

                                                              ValoresValidos = False

                                                              listaProblemasEncontrados.Add(String.Format("[13] [La unidad de disco] [{0}] Problema: [../] es una ruta relativa - que no se permiten porque no se tratan", paramTextoInfo))

                                                          End If

                                                      End If

                                                      '********************************************************************************************
                                                      '***** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-drive-letters
                                                      '***   On Windows systems, the path format starts with:  
                                                      '***   Un carácter A-Z o a-z Que hace referencia a la unidad. 
                                                      '***   Los dos puntos (:)
                                                      '***   El delimitador de directorios " \" (carácterr barra - invertida)
                                                      '********************************************************************************************
                                                      '********************************************************************************************

                                                      If salirSinOperar = False Then

                                                          '******************************************************** 1º
                                                          If Char.IsLetter(nombreUnidadDisco(0)) = False Then

                                                              ' The code [10] message is the same as in the
                                                              ' two-character block, so the text alone does not
                                                              ' show which root length failed.
                                                              ValoresValidos = False

                                                              listaProblemasEncontrados.Add(String.Format("[10] [La unidad de disco] [{0}] Problema: El primer carácter tiene que ser una letra", paramTextoInfo))

                                                          Else

                                                              '*******************************************************2º

                                                              If nombreUnidadDisco(1) <> ":"c Then

                                                                  ValoresValidos = False

                                                                  listaProblemasEncontrados.Add(String.Format("[11] [La unidad de disco] [{0}] Problema: El Segundo carácter tiene que ser los dos puntos (:)", paramTextoInfo))

                                                              Else

                                                                  '*******************************************************3º

                                                                  If nombreUnidadDisco.EndsWith(System.IO.Path.DirectorySeparatorChar) = True OrElse
                                                                     nombreUnidadDisco.EndsWith(System.IO.Path.AltDirectorySeparatorChar) Then

                                                                      ' The separator test uses EndsWith on a string that
                                                                      ' has exactly three characters here, so in effect it
                                                                      ' checks the third character against both
                                                                      ' Path.DirectorySeparatorChar and
                                                                      ' Path.AltDirectorySeparatorChar.
                                                                      ValoresValidos = True

                                                                  Else

                                                                      ValoresValidos = False

                                                                      ' The message mentions only the forward slash, but
                                                                      ' the test above accepts either separator character.
                                                                      listaProblemasEncontrados.Add(String.Format("[12] [La unidad de disco] [{0}] Problema: El tercer carácter tiene que ser un separador de directorios (/)", paramTextoInfo))

                                                                  End If

                                                              End If

                                                          End If

                                                      End If

                                                  Catch errorNoPrevisto As Exception

                                                      ' An unexpected exception in the three-character
                                                      ' checks is reported in the same [18] format as in
                                                      ' the two-character block and stops the chained
                                                      ' checks.
                                                      ValoresValidos = False

                                                      listaProblemasEncontrados.Add(String.Format("[18] [La unidad de disco]  [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, errorNoPrevisto.Message))

                                                  End Try

                                              End If

                                          End If

                                          '********************************************************************************************
                                          '***** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-document-file-spaces-using-the-obsolete-short-file-naming-convention
                                          '***   You can identify document file spaces (DOS) using the obsolete short file naming convention. 
                                          '***  In DOS There were eight characters for the primary name, a period (.), and three characters (the extension). 
                                          '***  The conventions for these file spaces are either: 
                                          '***  \\?\C:\ 4 carácteres
                                          '***  \\.\COM1 4 carácteres
                                          '********************************************************************************************
                                          '********************************************************************************************
                                          If ValoresValidos = True Then

                                              '---Si tiene cuatro o más caracteres
                                              If paramDirectorio.FullName.Length >= 4 Then

                                                  ' Substring(0, 4) cannot go out of range because the
                                                  ' length was checked just above. It reads the start
                                                  ' of the full path, not of the root, so device
                                                  ' prefixes are seen even when GetPathRoot returns a
                                                  ' longer root for them.
                                                  Dim cuatroCaracteresPrimero As String = paramDirectorio.FullName.Substring(0, 4)

                                                  ' A full path that begins with either four-character
                                                  ' device prefix is rejected with code [14]. In that
                                                  ' case the ElseIf below is not tested, so such a
                                                  ' path gets only one entry here.
                                                  If cuatroCaracteresPrimero = "\\?\" OrElse
                                                     cuatroCaracteresPrimero = "\\.\" Then

                                                      ValoresValidos = False

                                                      listaProblemasEncontrados.Add(String.Format("[14] [La unidad de disco] [{0}] Problema:  Es una Ruta [\\?\], [\\.\] de acceso de dispositivo DOS (que no se permiten porque no se tratan)", paramTextoInfo))

                                                  ElseIf nombreUnidadDisco.StartsWith("\\", StringComparison.Ordinal) Then

                                                      ' Any root that begins with two backslashes but is
                                                      ' not a device prefix, such as "\\server\share"
                                                      ' taken from "\\server\share\datos", is treated as
                                                      ' UNC and given the same [09] message used for the
                                                      ' bare two-backslash root.
                                                      ValoresValidos = False

                                                      listaProblemasEncontrados.Add(String.Format("[09] [La unidad de disco] [{0}] Problema: Es [\\] una ruta de acceso windows UNC - que no se permiten porque no se tratan", paramTextoInfo))

                                                  End If
                                              End If

                                          End If

                                          '********************************************************************************************
                                          '********************************************************************************************

                                          '********************************************************************************************
                                          '************* En ambos sistemas operativos, hay nombres de archivo que son 
                                          '************* no válidos para el nombre final. En Windows, estos nombres incluyen 
                                          '************* los nombres de dispositivo especiales AUX, CON, COM1, COM2, LPT1, 
                                          '************* LPT2, LPT3, LPT4 o NUL
                                          '********************************************************************************************
                                          '********************************************************************************************

                                          If ValoresValidos = True Then

                                              ' Only the last folder name is tested. The text
                                              ' before its first dot is taken and trailing spaces
                                              ' are removed, so "con.txt" gives "con" and "NUL "
                                              ' gives "NUL", and both match below because the
                                              ' comparison ignores case. Names not in the list,
                                              ' such as "COM3", pass.
                                              Dim nombreCarpetaFinal As String = paramDirectorio.Name.Split("."c)(0).TrimEnd()

                                              ' Each comparison is ordinal and ignores case, so
                                              ' "Aux", "aux" and "AUX" all match, while names that
                                              ' only start with a listed word, such as "AUXILIAR",
                                              ' do not match.
                                              If String.Equals(nombreCarpetaFinal, "AUX", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(nombreCarpetaFinal, "CON", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(nombreCarpetaFinal, "COM1", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(nombreCarpetaFinal, "COM2", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(nombreCarpetaFinal, "LPT1", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(nombreCarpetaFinal, "LPT2", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(nombreCarpetaFinal, "LPT3", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(nombreCarpetaFinal, "LPT4", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(nombreCarpetaFinal, "NUL", StringComparison.OrdinalIgnoreCase) Then

                                                  ValoresValidos = False

                                                  ' The message is written to the list but the loop
                                                  ' does not stop, so a name that matches any listed
                                                  ' word produces a single [15] entry.
                                                  listaProblemasEncontrados.Add(String.Format("[15] [La unidad de disco]. [{0}] Problema: Se ha usado un nombre de archivo como AUX, CON, COM1, COM2, LPT1, LPT2, LPT3, LPT4 o NUL.", paramTextoInfo))

                                              End If
                                          End If
                                          '********************************************************************************************
                                          '********************************************************************************************

                                      Catch errorNoPrevisto As Exception

                                          ' This catch covers the whole block of root and name
                                          ' checks. Any exception not already handled inside it
                                          ' becomes code [18] and stops the later checks chained
                                          ' on ValoresValidos.
                                          ValoresValidos = False

                                          listaProblemasEncontrados.Add(String.Format("[18] [La unidad de disco]  [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, errorNoPrevisto.Message))

                                      End Try

                                      '********************************************************************************************


                                      '***** https://learn.microsoft.com/en-us/windows/win32/fileio/naming-a-file?redirectedfrom=MSDN
                                      '***** Use any character in the current code page ( which is c:\windows\system32\c_xxxxx.nls where xxxxx depends of the country), 
                                      '***** for a name, including Unicode characters and characters in the extended character set (128–255), except for the following (Microsoft Windows file systems) characters that are not allowed in a path:
                                      '*****     < (less than)
                                      '*****     > (greater than)
                                      '*****     : (colon)
                                      '*****     " (double quote)
                                      '*****     / (forward slash)
                                      '*****     \ (backslash)
                                      '*****     | (vertical bar or pipe)
                                      '*****     ? (question mark)
                                      '*****     * (asterisk)
                                      '********************************************************************************************
                                      '********************************************************************************************

                                      'In Windows, period as the final character of a directory name has a special meaning. 
                                      'However, you can bypass this. If you prefix a path with the '\\?\' literal string, 
                                      'the operating system will bypass path normalization.


                                      '********************************************************************************************
                                      '********************************************************************************************
                                      If ValoresValidos = True Then

                                          ' The character scan and its catch only run when every
                                          ' earlier chained check has passed, so a path rejected
                                          ' for its root is never scanned for characters.
                                          Try

                                              '********************************************************************************************************************************
                                              '****** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats
                                              '****** La cadena de nombre de ruta de acceso se analiza para mostrar cualquiera de los siguientes elementos: 
                                              '****** - Una letra de unidad para un nombre de disco (por ejemplo, C).
                                              '****** - Un and\and\ separador de directorio que separa los nombres de directorio de un directorio.
                                              '****** - La parte nombre de un archivo o directorio.
                                              '******   NOTAS: No se distingue la diferencia de mayúsculas y minúsculas en System. IO
                                              '********************************************************************************************************************************

                                              '********************************************************************************************************************************
                                              '****** La ruta no empieza por "cómo C:\
                                              '********************************************************************************************************************************
                                              rutaPath_NombreCompleto = paramDirectorio.FullName

                                              '********************************************************************************************************************************
                                              '****** Obtenemos el nombre sólo de la carpeta - sin el directorio inicial
                                              '********************************************************************************************************************************
                                              If String.IsNullOrWhiteSpace(nombreUnidadDisco) = False Then

                                                  ' The root is removed by length from the start of
                                                  ' the full path. For example, "C:\datos\sub" with
                                                  ' root "C:\" becomes "datos\sub", so the colon of
                                                  ' the drive is not flagged as a forbidden character.
                                                  ' The backslash is not in the custom array, so
                                                  ' separators between folder names also pass.
                                                  rutaPath_NombreCompleto = rutaPath_NombreCompleto.Remove(0, nombreUnidadDisco.Length)

                                              End If

                                              '********************************************************************************************************************************
                                              '****** Comprobamos los caracteres prohibidos por Windows para un nombre de Carpeta
                                              '********************************************************************************************************************************
                                              'for each char that you are trying to validate using System.IO.Path.InvalidPathChars, you will have to do a check using Char.Equals, 
                                              'while you will have to use String.Equals for the Invalid filenames. Also, you can combine both the arrays and then use the Char.Equals to test for invalid characters.



                                              '****** https://learn.microsoft.com/es-es/dotnet/standard/io/file-path-formats#identify-drive-letters

                                              '******Any valid path includes a root element. On Windows systems, the root element can 
                                              '******represent a drive, a Universal Naming Convention (UNC) path, or document file space (DOS) space. 
                                              '******The root element is found at the start of the path.

                                              '***** drive path: Must use a drive letter, followed by a colon and a backslash ( C:\).

                                              '***** Start with three characters. The first character is a letter that identifies a drive, 
                                              '***** followed by a colon ( :) and then a backslash ( \) as the directory separator.

                                              Dim caracteresNoVálidos() As Char = {">"c, "<"c, ":"c, "'"c, """"c, "?"c, "*"c, "."c,
                                                                                           Chr(126), Chr(35), Chr(37), Chr(38),
                                                                                           ChrW(191), ChrW(161), Chr(33)}

                                              ' The system list comes from
                                              ' Path.GetInvalidPathChars, and the custom array
                                              ' above adds characters this rule refuses on its
                                              ' own, including '.', so any folder name that
                                              ' contains a dot fails here.
                                              Dim caracteresInvalidosSistema() As Char = System.IO.Path.GetInvalidPathChars

                                              ' Every character of the remaining path is compared
                                              ' with both lists, and each match adds its own
                                              ' entry. For example, "a.b.c" adds two [16] entries
                                              ' for the two dots, so the number of messages grows
                                              ' with the number of bad characters.
                                              For Each caracterRuta As Char In rutaPath_NombreCompleto

                                                  For Each caracterInvalidoSistema As Char In caracteresInvalidosSistema

                                                      ' Char.Equals is an exact ordinal comparison, so no
                                                      ' culture or case folding applies.
                                                      If Char.Equals(caracterRuta, caracterInvalidoSistema) Then

                                                          Using sSalida As New System.IO.StringWriter

                                                              ' {2:X4} prints the character code as four
                                                              ' hexadecimal digits. For example, '*' has code 42
                                                              ' and is shown as 002A, which makes invisible or
                                                              ' look-alike characters easy to identify in the
                                                              ' message.
                                                              sSalida.WriteLine("[16] [La Ruta] Problema: [{0}] Carácter [({1:c})-- ({2:X4}) ] es un caracter no valido del sistema", paramTextoInfo, caracterInvalidoSistema, AscW(caracterInvalidoSistema))

                                                              sSalida.Flush()

                                                              ValoresValidos = False

                                                              listaProblemasEncontrados.Add(sSalida.ToString)

                                                          End Using

                                                      End If
                                                  Next

                                                  ' The custom array is checked after the system list
                                                  ' for the same character. A character that appears
                                                  ' in both lists would therefore get two entries, one
                                                  ' of each kind.
                                                  For Each caracterInvalidoObjeto As Char In caracteresNoVálidos

                                                      If Char.Equals(caracterRuta, caracterInvalidoObjeto) Then

                                                          Using sSalida As New System.IO.StringWriter

                                                              ' This message uses the same [16] code as the
                                                              ' system-list message, and its text ends differently
                                                              ' so the two sources can be told apart.
                                                              sSalida.WriteLine("[16] [La Ruta] Problema: Carácter [({1:c})-- ({2:X4}) ] es un caracter no valido declarado por mi", paramTextoInfo, caracterInvalidoObjeto, AscW(caracterInvalidoObjeto))

                                                              sSalida.Flush()

                                                              ValoresValidos = False

                                                              listaProblemasEncontrados.Add(sSalida.ToString)

                                                          End Using

                                                      End If
                                                  Next

                                              Next


                                          Catch errorNoPrevisto As Exception

                                              ' Unlike the other [18] handlers, this one does not
                                              ' set ValoresValidos to False, so the extension
                                              ' check below still runs. The result still fails
                                              ' because the list is no longer empty.
                                              listaProblemasEncontrados.Add(String.Format("[18] [La Ruta] [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, errorNoPrevisto.Message))

                                          End Try

                                      End If

                                      '********************************************************************************************
                                      '********************************************************************************************
                                      If ValoresValidos = True Then

                                          Try

                                              ' GetExtension returns the text from the last dot in
                                              ' the final segment. For example,
                                              ' "C:\datos\informe.pdf" gives ".pdf" and fails with
                                              ' code [17], while "C:\datos" gives an empty string
                                              ' and passes.
                                              Dim nombreExtension As String = Path.GetExtension(paramDirectorio.FullName)

                                              ' An empty or blank extension is the expected case,
                                              ' so this branch does nothing on purpose.
                                              If String.IsNullOrWhiteSpace(nombreExtension) Then

                                                  '--- Es lo que esperamos
                                                  '-- Que no tenga una extensión
                                                  '--- Puede referirse a un fichero sin extensión.

                                              Else

                                                  ValoresValidos = False

                                                  ' The path is rejected with code [17] because it
                                                  ' looks like a file name with an extension rather
                                                  ' than a folder.
                                                  listaProblemasEncontrados.Add(String.Format("[17] [La Ruta]  [{0}] Problema: Es un nombre (completo) de fichero. No una ruta", paramTextoInfo))

                                              End If

                                          Catch argumentoNoValido As System.ArgumentException

                                              ValoresValidos = False

                                              ' The ArgumentException handler must stay before the
                                              ' general Exception handler. Catch clauses are tried
                                              ' in order, so reversing them would send every
                                              ' ArgumentException to the general message.
                                              listaProblemasEncontrados.Add(String.Format("[18] [La Ruta] [{0}] Problema: [{1}] El error se dispara por [GetExtension] si el directorio tiene caracteres no permitidos [{2}]", paramTextoInfo, paramDirectorio.FullName, argumentoNoValido.Message))


                                          Catch errorNoPrevisto As Exception

                                              ValoresValidos = False

                                              listaProblemasEncontrados.Add(String.Format("[18] [La Ruta] [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, errorNoPrevisto.Message))

                                          End Try

                                      End If

                                      '********************************************************************************************
                                      '********************************************************************************************

                                      If listaProblemasEncontrados.Count = 0 Then

                                          ' Exactly one of the two assignments below runs, because
                                          ' the count is either zero or positive. The passing
                                          ' message includes the full path, which Validate later
                                          ' replaces with its fixed text.
                                          Me.ResultadoValidacion = New ValidationResult(True, String.Format("Validacion OK [{0}]", paramDirectorio.FullName))

                                      End If

                                      ' Entries from any earlier stage, including the [18]
                                      ' handlers, make the result fail, whatever value
                                      ' ValoresValidos has by then.
                                      If listaProblemasEncontrados.Count > 0 Then

                                          ' The error report uses the current culture, because
                                          ' this method has no culture parameter, even when
                                          ' Validate was called with another culture.
                                          Using sSalida As New System.IO.StringWriter(CultureInfo.CurrentCulture)

                                              sSalida.WriteLine("")

                                              For Each textoProblema As String In listaProblemasEncontrados

                                                  sSalida.WriteLine(textoProblema)

                                              Next

                                              sSalida.WriteLine("")
                                              sSalida.Flush()

                                              ' The report has a blank first line, then one line
                                              ' per problem in the order it was found, then a
                                              ' blank line, which matches the layout of the
                                              ' messages built in Validate.
                                              Me.ResultadoValidacion = New ValidationResult(False, sSalida.ToString)

                                          End Using

                                      End If

                                  End Sub)

        ' The checks run as a Task on the default scheduler. The lambda writes its answer only
        ' into ResultadoValidacion, so overlapping calls on the same instance would write to the
        ' same property.
        tareaValidacion.Start()

        ' Wait blocks the calling thread until the lambda finishes, so the method stays
        ' synchronous for the caller. An exception that escapes the lambda would be thrown from
        ' here wrapped in an AggregateException.
        tareaValidacion.Wait()

        ' The result is read from the property after Wait returns, so it is the value the lambda
        ' stored at its end.
        Return Me.ResultadoValidacion

    End Function
#End Region

#Region "Patrón Dispose"

    ''' <summary>
    ''' This stays False until the first call to Dispose(True). IsDisposed reports it, and it keeps
    ''' cleanup from running twice.
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Callers can check this before reusing an instance, because after disposal IsValid always
    ''' reports False until another validation stores a new result.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Destruye los objetos creados
    ''' </summary>
    ''' <param name="paramQuienMeLLama">Quien me llama</param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        ' Once the flag is set, further calls do nothing, so calling Dispose more than once has no
        ' extra effect.
        If Me.campoDisposedValue = False Then

            ' When called with False nothing is cleared and the flag is not set, so only the
            ' public Dispose path changes any state here.
            If paramQuienMeLLama = True Then

                ' The flag is set before the result is cleared, so IsDisposed already reads True
                ' while the cleanup is still running.
                Me.campoDisposedValue = True


                If Me.ResultadoValidacion IsNot Nothing Then

                    ' Clearing the stored result makes IsValid return False afterwards, since it
                    ' treats a missing result as not valid.
                    Me.ResultadoValidacion = Nothing

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' This is the public IDisposable entry point. It always passes True, so the shared result is
    ''' cleared and the object is marked as disposed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        ' This delegates to the overridable method, so derived classes can add their own cleanup
        ' by overriding Dispose(Boolean).
        Me.Dispose(True)

        ' GC.SuppressFinalize tells the runtime not to run a finalizer for this object, because
        ' the cleanup has already been done here.
        GC.SuppressFinalize(Me)

    End Sub
#End Region

End Class
End Namespace
