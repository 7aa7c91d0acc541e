Imports System.Globalization
Imports Dll_Infraestructura2024.Util.IO.Varios
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.NomFic


Namespace Log
''' <summary>
''' <para>
''' LogSencillo2020. Versión revisada de LogSencillo2010.
''' </para>
''' <para>
''' Utiliza la interface <strong>IDisposable</strong>
''' </para>
''' </summary>
''' <remarks></remarks>
Public Class LogSencillo2020
    Implements ILogSencillo2020, IDisposable

#Region "Campos "

#Region "CtesDeClase"
    ''' <summary>
    ''' The value is stored without the dot; both the constructor and GenerarNombreFichero prepend
    ''' it when missing.
    ''' </summary>
    Public Const EXTENSION_POR_DEFECTO As String = "LandavelLog"

#End Region

    '
    'Esta libreria asume que va a estar en un directorio que el proceso actual tiene permiso de lectura/escritura
    '
    ''' <summary>
    ''' Puntero al objeto escritor
    ''' </summary>
    ''' <remarks></remarks>
    Protected campoObjEscritor As System.IO.StreamWriter = Nothing
    ''' <summary>
    ''' Nombre completo del fichero backup que se crea al iniciar el LOG
    ''' </summary>
    ''' <remarks></remarks>
    Private campoNombreCompletoFicheroBackString As String
    
    ''' <summary>
    ''' Semaforo para saber si se ha realizado la copia de seguridad
    ''' </summary>
    ''' <remarks></remarks>
    Private campoSemaforoCopiaSeguridadRealizada As Boolean = False
    ''' <summary>
    ''' Campo StopWatch para medir el tiempo transcurrido
    ''' </summary>
    ''' <remarks></remarks>
    Private campoObjStopWatch As New System.Diagnostics.Stopwatch
    ''' <summary>
    ''' Campo para el nombre del fichero Log
    ''' </summary>
    ''' <remarks></remarks>
    Private campoNombreDeFicheroLogUsadoFI As System.IO.FileInfo = Nothing
    ''' <summary>
    ''' Mutex compartido para la escritura sincrona
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared campoMutex As System.Threading.Mutex = New System.Threading.Mutex
    ''' <summary>
    ''' Ultima escritura asincrona lanzada sobre el escritor
    ''' </summary>
    ''' <remarks></remarks>
    Private campoTareaEscrituraPendiente As System.Threading.Tasks.Task = Nothing
#End Region

#Region "Propiedades fisicas de las clases"
    Public ReadOnly Property NombreDeFicheroLogUsadoFI As System.IO.FileInfo
        Get
            ' This returns the path actually used, which differs from the one passed when the
            ' drive is not fixed.
            Return campoNombreDeFicheroLogUsadoFI
        End Get
    End Property
    ''' <summary>
    ''' This is read only inside Open; see the note there on timing.
    ''' </summary>
    Public Property ZClienteQueEjecutaEsteLog As String = String.Empty Implements ILogSencillo2020.ZClienteQueEjecutaEsteLog
#End Region

#Region "Constructores&Destructores"

    ''' <summary>
    ''' This sets no file; the public constructors chain here and then fill in the file name.
    ''' </summary>
    Protected Sub New()

    End Sub
    Public Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo)
        '
        '
        Me.New

        '
        '
        If paramNombreFicheroFileInfo Is Nothing Then
            'el nombre del fichero no puede ser null,empty o whitespaces
            Throw New ArgumentException("LOG - El nombre de fichero no puede ser Null, Empty o WhiteSpace")
        End If

        '
        '
        campoNombreDeFicheroLogUsadoFI = paramNombreFicheroFileInfo

        ' -------------
        Dim esUnidadFija As Boolean = False
        Try
            Dim laUnidad As New System.IO.DriveInfo(paramNombreFicheroFileInfo.FullName)
            esUnidadFija = (laUnidad.DriveType = System.IO.DriveType.Fixed)
        Catch ex As ArgumentException
            ' una ruta de red no tiene letra de unidad
            esUnidadFija = False
        End Try
        ' A log path on any drive that is not fixed is replaced by the same file name under the
        ' current user's Desktop\Log_Borrable\. NombreDeFicheroLogUsadoFI then reports the
        ' replaced path.
        If esUnidadFija = False Then
            ' 1/2 organizar en el escritorio LA NARANJA !! 
            Dim RutaBase As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            ' 
            '
            RutaBase = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(RutaBase)
            '
            RutaBase += "Log_Borrable" & System.IO.Path.DirectorySeparatorChar
            ' 2/2
            Dim inombre As String = paramNombreFicheroFileInfo.Name
            ' copiarlo
            campoNombreDeFicheroLogUsadoFI = New System.IO.FileInfo(RutaBase & inombre)
        End If

        '
        'asegurarse de que existe el directorio del fichero
        If campoNombreDeFicheroLogUsadoFI.Directory.Exists = False Then
            ' This is needed for the redirected Desktop folder, which may not exist yet.
            campoNombreDeFicheroLogUsadoFI.Directory.Create()
        End If

        ' Proceso de Backup del fichero viejo
        HacerCopiaSeguridad()


        '
        ' Abrir el fichero para ESCRITURA
        Open()


    End Sub

    ''' <summary>
    ''' <para> Constructor con 1 parámetro inicial
    ''' </para>
    ''' </summary>
    ''' <param name="paramNombreFicheroSinExtension"></param>
    ''' <remarks></remarks>
    Public Sub New(paramNombreFicheroSinExtension As String)
        ' This uses EXTENSION_POR_DEFECTO; the next constructor adds the dot.
        Me.New(paramNombreFicheroSinExtension, EXTENSION_POR_DEFECTO)
    End Sub

    ''' <summary>
    ''' <para> Constructor con 2 parámetros iniciales
    ''' </para>
    '''<para> paramNombreFicherosinExtension.- es el nombre del fichero SIN extension</para> 
    '''<para> paramExtensionConPunto.- [opcional] Por defecto = LandavelLog. 
    ''' <list type="bullet">
    ''' <item>Se admite el punto ( . ) delante. Por ejemplo, ".landavelLog"</item>
    ''' </list>
    '''<para> </para>
    '''</summary>
    ''' <param name="paramNombreFicheroSinExtension"></param>
    ''' <param name="paramExtensionConPunto"> </param>
    ''' <remarks></remarks>
    Public Sub New(paramNombreFicheroSinExtension As String, paramExtensionConPunto As String)
        ' Unlike the FileInfo constructor, this one applies no drive-type check. The file always
        ' goes under the library folder built by GenerarNombreFichero, and its directory is only
        ' created in Open, after the backup step.
        Me.New()

        '
        '
        If String.IsNullOrWhiteSpace(paramNombreFicheroSinExtension) Then
            'el nombre del fichero no puede ser null,empty o whitespaces
            Throw New ArgumentException("LOG - El nombre de fichero no puede ser Null, Empty o WhiteSpace")
        End If

        '
        '
        If String.IsNullOrWhiteSpace(paramExtensionConPunto) Then
            Throw New ArgumentException("LOG - La extension de fichero no puede ser Null, Empty o WhiteSpace")
        End If


        ' Test si el usuario se ha equivocado y ha escrito la extension con punto
        ' Ahora como convencion, no utilizo el punto.
        If paramExtensionConPunto.StartsWith(Convert.ToChar(".")) = False Then
            '
            ' Me ha dado LandavelLog entonces
            ' Convierto LandavelLog en, .LandavelLog
            paramExtensionConPunto = "." & paramExtensionConPunto
        End If

        '  Quitar extension si lo tiene!!!
        Dim nombreFichero As String = System.IO.Path.GetFileName(paramNombreFicheroSinExtension)
        ' Any directory part and one extension are dropped, so "C:\Temp\App.txt" becomes "App".
        Dim NombreFicheroSinExtension As String = System.IO.Path.GetFileNameWithoutExtension(nombreFichero)


        '
        ' Generar nombre de fichero
        campoNombreDeFicheroLogUsadoFI = GenerarNombreFichero(NombreFicheroSinExtension, paramExtensionConPunto)

        ' Proceso de Backup del fichero viejo
        HacerCopiaSeguridad()


        '
        ' el fichero se mantiene abierto para ser escrito constantemente
        Open()

    End Sub

    ''' <summary>
    ''' <para>Determina el nombre del objeto fileinfo que va a ser utilizado.</para>
    ''' <para> Copia de seguridad, borrado del fichero.</para>
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub HacerCopiaSeguridad()
        ' Cerrar fichero si esta abierto
        If campoObjEscritor IsNot Nothing Then
            ' Closing writes the elapsed time and the end trailer into the current log before that
            ' file is copied to the backup.
            Close()
        End If

        '
        '
        Dim elDirectorio As String = campoNombreDeFicheroLogUsadoFI.Directory.FullName
        ' The backup sits beside the log with "_Back" before the extension, so "App.LandavelLog"
        ' gives "App_Back.LandavelLog". Only one generation is kept, because the previous backup
        ' is deleted first.
        Dim nombreFicheroBak As String = System.IO.Path.GetFileNameWithoutExtension(campoNombreDeFicheroLogUsadoFI.FullName) & "_Back"
        Dim laextension As String = campoNombreDeFicheroLogUsadoFI.Extension
        campoNombreCompletoFicheroBackString = System.IO.Path.Combine(elDirectorio, nombreFicheroBak & laextension)

        ' Borrar log.back
        If System.IO.File.Exists(campoNombreCompletoFicheroBackString) Then
            Try
                ' A FileDeleteException while removing the previous backup is ignored and the
                ' process continues. Any other exception is wrapped in LogSencillo2020Exception.
                Dim ParamBorrarFichero As New FileDeleteGalvarel(campoNombreCompletoFicheroBackString)
                ParamBorrarFichero.ExecuteTrabajo()
                If ParamBorrarFichero.IsValid = False Then
                End If
            Catch ex As FileDeleteException

            Catch ex As Exception
                Throw New LogSencillo2020Exception(
                    New NombreDeFichero2020(NombreDeFicheroLogUsadoFI),
                    New NombreDeFichero2020(campoNombreCompletoFicheroBackString),
                    campoSemaforoCopiaSeguridadRealizada,
                    EXTENSION_POR_DEFECTO,
                    campoObjEscritor,
                    "Ha ocurrido haciendo una copia de seguridad. Proceso de borrado del fichero BACK",
                    ex)
            End Try
        End If


        ' proceso de copiar Log-->log_back
        If System.IO.File.Exists(campoNombreDeFicheroLogUsadoFI.FullName) Then

            Try
                '
                ' Borrar fichero log_back
                If System.IO.File.Exists(campoNombreCompletoFicheroBackString) Then
                    ' If the earlier, ignored delete left the backup in place, a failure here is
                    ' wrapped and rethrown.
                    System.IO.File.Delete(campoNombreCompletoFicheroBackString)
                End If
                '
                ' Copiar log --> log_back
                '
                Dim paramFileCopy As FileCopy2024Galvarel = FileCopy2024Galvarel.CreateNew()
                paramFileCopy.ValorEntradaFicheroViejoFI = New System.IO.FileInfo(campoNombreDeFicheroLogUsadoFI.FullName)
                paramFileCopy.ValorEntradaFicheroNuevoFI = New System.IO.FileInfo(campoNombreCompletoFicheroBackString)
                ' The flag becomes True only after ExecuteTrabajo returns. If validation fails, no
                ' copy is made and the flag stays False.
                paramFileCopy.Validate()
                If paramFileCopy.IsValid = True Then
                    paramFileCopy.ExecuteTrabajo()
                    campoSemaforoCopiaSeguridadRealizada = True
                Else
                    campoSemaforoCopiaSeguridadRealizada = False
                End If
            Catch ex As Util.IO.Varios.FileCopyException
                Throw New LogSencillo2020Exception(
                                        New NombreDeFichero2020(NombreDeFicheroLogUsadoFI),
                                        New NombreDeFichero2020(campoNombreCompletoFicheroBackString),
                                        campoSemaforoCopiaSeguridadRealizada,
                                        EXTENSION_POR_DEFECTO,
                                        campoObjEscritor,
                                        "Ha ocurrido haciendo una copia de seguridad. Proceso de copiado del fichero viejo en el fichero BACK",
                                        ex)
            Catch ex As Exception
                Throw New LogSencillo2020Exception(
                                        New NombreDeFichero2020(NombreDeFicheroLogUsadoFI),
                                        New NombreDeFichero2020(campoNombreCompletoFicheroBackString),
                                        campoSemaforoCopiaSeguridadRealizada,
                                        EXTENSION_POR_DEFECTO,
                                        campoObjEscritor,
                                        "Ha ocurrido haciendo una copia de seguridad. Proceso de copiado del fichero viejo en el fichero BACK",
                                        ex)

            End Try


            ' Borrar el log viejo
            Try
                '
                ' Borrar el log
                Dim paramFileDeleteGalvarel As New FileDeleteGalvarel(NombreDeFicheroLogUsadoFI)
                ' The old log is deleted whether or not the copy above ran;
                ' campoSemaforoCopiaSeguridadRealizada only records whether it did. After this
                ' delete, the append-mode writer in Open starts on an empty file.
                paramFileDeleteGalvarel.ExecuteTrabajo()

            Catch ex As Util.IO.Varios.FileDeleteException
                Throw New LogSencillo2020Exception(
                    New NombreDeFichero2020(NombreDeFicheroLogUsadoFI),
                    New NombreDeFichero2020(campoNombreCompletoFicheroBackString),
                    campoSemaforoCopiaSeguridadRealizada,
                    EXTENSION_POR_DEFECTO,
                    campoObjEscritor,
                    "Ha ocurrido haciendo una copia de seguridad. Proceso de borrado del fichero viejo LOG",
                    ex)
            Catch ex As Exception
                Throw New LogSencillo2020Exception(
                    New NombreDeFichero2020(NombreDeFicheroLogUsadoFI),
                    New NombreDeFichero2020(campoNombreCompletoFicheroBackString),
                    campoSemaforoCopiaSeguridadRealizada,
                    EXTENSION_POR_DEFECTO,
                    campoObjEscritor,
                    "Ha ocurrido haciendo una copia de seguridad. Proceso de borrado del fichero viejo LOG",
                    ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' <para>Abre un fichero para que esté en espera de ser escrito.</para>
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overridable Sub Open()
        '
        ' Cerrar fichero si esta abierto
        If campoObjEscritor IsNot Nothing Then
            ' Reopening closes first, which appends the trailer. It then appends a fresh header to
            ' the same file without a new backup, since the writer opens in append mode.
            Close()
        End If

        '
        ' proceso de apertura del fichero
        ' preguntar si existe
        If System.IO.Directory.Exists(campoNombreDeFicheroLogUsadoFI.Directory.FullName) = False Then
            System.IO.Directory.CreateDirectory(campoNombreDeFicheroLogUsadoFI.Directory.FullName)
        End If

        ' Arrancar el cronometro
        campoObjStopWatch = New System.Diagnostics.Stopwatch
        ' The stopwatch restarts on every Open, so the time written by Close covers only the span
        ' since the latest Open.
        campoObjStopWatch.Start()

        ' crear el objeto escritor
        campoObjEscritor = New System.IO.StreamWriter(campoNombreDeFicheroLogUsadoFI.FullName, True)

        ' --------------------
        ' Helper: cabeceras
        Dim lineLog2000Cabecera As New LineaLog2020(MyEventLogEntryType.SuccessAudit, "Nombre fichero", campoNombreDeFicheroLogUsadoFI.Name)
        ' Escribir la cabecera
        campoObjEscritor.WriteLine(lineLog2000Cabecera.WriteCabeceras)
        ' escribir el nombre del fichero en el log normalito
        WriteEntry(lineLog2000Cabecera)

        ' Escribir la observacion sobre las fechas UTC
        ''-----
        Dim lineLog20003 As New LineaLog2020(MyEventLogEntryType.SuccessAudit, "Observación", "Las fechas y las horas están en formato Zulu (GMT)")
        WriteEntry(lineLog20003)

        ' The backup notice appears only when this instance copied an old log. Dispose resets the
        ' flag.
        If campoSemaforoCopiaSeguridadRealizada = True Then
            Dim contenido As String
            ' preparar el mensaje
            Using sw As New System.IO.StringWriter
                sw.WriteLine("¡¡¡ ATENCION !!!")
                sw.WriteLine("Existía un informe anterior del que")
                sw.WriteLine("se ha realizado una copia de seguridad")
                sw.WriteLine("El nombre del fichero [copia] es:")
                Dim ruta As String = System.IO.Path.GetDirectoryName(campoNombreCompletoFicheroBackString)
                ' A path of 75 characters or more is split into 75-character pieces, one per line.
                ' The first piece shares the line with "- Ruta: " because that label is written
                ' without a line break. A 160-character path gives pieces of 75, 75 and 10; a path
                ' of exactly 75 ends with an empty "- " line.
                If ruta.Length < 75 Then
                    sw.WriteLine("- Ruta:  [{0}]", ruta)
                Else
                    '
                    sw.Write("- Ruta: ")
                    Do
                        Dim partir As String = ruta.Substring(0, 75)
                        ruta = ruta.Substring(75)
                        sw.WriteLine("- {0}", partir)
                    Loop While ruta.Length > 75
                    sw.WriteLine("- {0}", ruta)
                End If
                sw.WriteLine("- Nombre:[{0}]", System.IO.Path.GetFileName(campoNombreCompletoFicheroBackString))
                sw.Flush()
                contenido = sw.ToString
            End Using
            Dim lineLog20002 As New LineaLog2020(MyEventLogEntryType.SuccessAudit, "Copia Bak", contenido)
            WriteEntry(lineLog20002)
        End If

        '
        ' guardar una entrada en el LOG con el nombre del apk.dll que abre el log
        ' para identificar el cliente de este recurso
        ' Hay un campo publico que puede o no tener el nombre del aplicativo.
        ' Nota. 20150713.x
        Dim lineLog2003 As LineaLog2020
        ' The constructors call Open before returning, so a client name assigned after
        ' construction only appears if Open runs again. An empty name still produces an entry,
        ' because the LineaLog2020 overload only skips Nothing.
        If String.IsNullOrWhiteSpace(ZClienteQueEjecutaEsteLog) Then
            lineLog2003 = New LineaLog2020(MyEventLogEntryType.SuccessAudit, "Open Informe", String.Empty)
        Else
            lineLog2003 = New LineaLog2020(MyEventLogEntryType.SuccessAudit, "Open Informe", ZClienteQueEjecutaEsteLog)
        End If

        WriteEntry(lineLog2003)

    End Sub

    ''' <summary>
    ''' <para> Cierra el fichero</para>
    ''' <para> Libera los recursos</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Close() Implements ILogSencillo2020.Close
        If campoObjEscritor IsNot Nothing Then
            'Parar el reloj
            campoObjStopWatch.Stop()
            ' Mostrar los resultados
            Dim ts As TimeSpan = campoObjStopWatch.Elapsed
            ' VB "\" truncates to whole hundredths, so the last field
            ' shows hundredths: 1 h 2 min 3 s 456 ms prints "01:02:03.45". Hours excludes whole
            ' days, so a log open longer than 24 hours shows only the remainder.
            Dim elapsedTime As String = String.Format("Tiempo invertido: {0:00}:{1:00}:{2:00}.{3:00}", ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds \ 10)
            Dim lineLog2000Time As New LineaLog2020(MyEventLogEntryType.SuccessAudit, "Elapsed Time", elapsedTime)

            ' escribir el tiempo transcurrido
            WriteEntry(lineLog2000Time)

            ' Escribir en el Log el final
            Dim lineLog2003 As New LineaLog2020(MyEventLogEntryType.SuccessAudit, "/Eof Informe ", String.Empty)
            ' These entries must be written before the writer is set to Nothing below, because
            ' WriteEntry throws LogSencillo2020Exception once there is no writer.
            WriteEntry(lineLog2003)

            ' These two lines are written raw, without LineaLog2020 formatting and without taking
            ' the shared mutex.
            campoObjEscritor.WriteLine(" ----------- ")
            campoObjEscritor.WriteLine("/Eof Informe ")
            campoObjEscritor.Flush()
            campoObjEscritor.Close()
            campoObjEscritor.Dispose()
            ' With the writer set to Nothing, a second Close does nothing and any later write
            ' throws LogSencillo2020Exception.
            campoObjEscritor = Nothing

        End If
    End Sub

    ''' <summary>
    ''' <para>[Privado] Genera el nombre del fichero LOG en formato
    ''' <strong>FileInfo</strong> de .Net </para>
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GenerarNombreFichero(nombreClase As String, extension As String) As System.IO.FileInfo
        '
        If String.IsNullOrWhiteSpace(nombreClase) Then
            Dim contenido As String
            ' preparar el mensaje
            Using sw As New System.IO.StringWriter
                sw.WriteLine("Proceso [Shared] GenerarNombreFichero(nombre, extension)")
                sw.WriteLine("Genera el nombre de fichero en función de un nombre(sin ruta y sin extension)")
                sw.WriteLine("y de su extension.")
                sw.WriteLine(" Falta el nombre")
                sw.Flush()
                contenido = sw.ToString
            End Using
            Throw New LogSencillo2020Exception(
                Nothing, Nothing,
                False, String.Empty, Nothing,
                contenido, Nothing)
        End If

        If String.IsNullOrWhiteSpace(extension) Then
            ' preparar el mensaje
            Dim contenido As String
            Using sw As New System.IO.StringWriter
                sw.WriteLine("Proceso [Shared] GenerarNombreFichero(nombre, extension)")
                sw.WriteLine("Genera el nombre de fichero en función de un nombre(sin ruta y sin extension)")
                sw.WriteLine("y de su extension.")
                sw.WriteLine("Falta La extensión")
                sw.Flush()
                contenido = sw.ToString
            End Using
            Throw New LogSencillo2020Exception(
                Nothing, Nothing,
                False, String.Empty, Nothing,
                contenido, Nothing)
        End If

        If extension.StartsWith(CType(".", Char)) = False Then
            extension = "." & extension
        End If

        Dim elAssembly As System.Reflection.Assembly
        elAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim elFileInfoDeLibreria As New System.IO.FileInfo(elAssembly.Location)
        Dim laVersionDeLibreria As FileVersionInfo = FileVersionInfo.GetVersionInfo(elAssembly.Location)

        ' The constructor has already removed one extension, so a dotted name loses a second
        ' segment here. "A.B.C" arrives as "A.B", and the file is named "A" plus the extension.
        If nombreClase.IndexOf(CType(".", Char)) <> -1 Then
            ' es probable que le hayan pasado la clase entera, la recortamos para
            ' quedarnos con el nombre
            nombreClase = System.IO.Path.GetFileNameWithoutExtension(nombreClase)
        End If
        '
        Dim nombreCompletoFichero As String = nombreClase & extension

        Dim resultado As String = elFileInfoDeLibreria.DirectoryName
        ' añadir a la ruta un directorio
        resultado = System.IO.Path.Combine(resultado, "DatosPrograma")
        ' crear el subdirectorio de la versión
        Dim subdirectorioVersion As String = String.Format(CultureInfo.CurrentCulture,
                                                           "{0}_{1}_{2}_{3}",
                                                           laVersionDeLibreria.FileMajorPart,
                                                           laVersionDeLibreria.FileMinorPart,
                                                           laVersionDeLibreria.FileBuildPart,
                                                           laVersionDeLibreria.FilePrivatePart)
        resultado = System.IO.Path.Combine(resultado, subdirectorioVersion)
        ' 2013_10_20 ' Añadir el final si es necesario
        If resultado.Substring(resultado.Length - 1, 1) <> System.IO.Path.DirectorySeparatorChar Then
            resultado = resultado & System.IO.Path.DirectorySeparatorChar
        End If

        ' añadir el nombre con su extension
        Dim nombreCompletoConRuta As String = System.IO.Path.Combine(resultado, nombreCompletoFichero)

        Return New System.IO.FileInfo(nombreCompletoConRuta)

    End Function
#End Region

#Region "Metodos varios"

#Region "Implementación de la interface"
    ''' <summary>
    ''' Semaforo para informar si es disposed
    ''' </summary>
    ''' <remarks></remarks>
    Private campoDisposedValue As Boolean
    ''' <summary>
    ''' Indica el estado de la clase con respecto a la variable disposed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed As Boolean Implements ILogSencillo2020.IsDisposed
        Get
            Return campoDisposedValue
        End Get
    End Property
    ''' <summary>
    ''' dispose. [IDisposable]
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' The flag is set before any cleanup, so a second Dispose call does nothing.
        If Me.campoDisposedValue = False Then
            campoDisposedValue = True
            If paramQuienMeLLama = True Then
                If Me.campoObjEscritor IsNot Nothing Then
                    '
                    ' cerrar el fichero si estuviera abierto
                    Me.Close()
                    Me.campoObjEscritor = Nothing
                End If

                If Me.campoNombreDeFicheroLogUsadoFI IsNot Nothing Then
                    Me.campoNombreDeFicheroLogUsadoFI = Nothing
                End If

                ' This is cleared only after Close above, which stops and reads this stopwatch.
                If Me.campoObjStopWatch IsNot Nothing Then
                    Me.campoObjStopWatch = Nothing
                End If

            End If

            '
            ' LOS objetos no gestionados se liberan fuera de este control
            '

            ' liberar los campos [NO objetos] grandes
            Me.campoNombreCompletoFicheroBackString = Nothing
            Me.campoSemaforoCopiaSeguridadRealizada = False
            ' After Dispose the instance has neither writer nor file name. Writes throw
            ' LogSencillo2020Exception and NombreDeFicheroLogUsadoFI returns Nothing.
            ZClienteQueEjecutaEsteLog = Nothing


        End If
    End Sub
    ''' <summary>
    ''' Liberar memoria [IDisposable]
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "2013- Write Entry"
    Sub WriteEntry(paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry

        '
        ' Crear un objeto 
        Dim laLinea As LineaLog2020 = New LineaLog2020(paramTextoDelEvento)
        ' Mandar escribir en el Log
        WriteEntry(laLinea)
    End Sub
    ''' <summary>
    '''  Escribe una fila de LOG en la versión extendida
    '''  
    ''' </summary>
    ''' <param name="paramEntryType"></param>
    '''<param name="paramFormato"></param>
    '''<param name="paramArgs"></param>
    ''' <remarks>
    '''<para>Mira el estado del parámetro -&gt; <strong>Localizacion</strong> del evento que se desea eescribir</para></remarks>
    Sub WriteEntry(paramEntryType As MyEventLogEntryType,
                   paramFormato As String, ParamArray paramArgs() As Object) Implements ILogSencillo2020.WriteEntry
        '
        ' Hacer el formato
        Dim cultura = CultureInfo.CurrentCulture
        ' The text is a composite format string applied with the current culture. Literal braces
        ' must be doubled, and a placeholder with no matching argument raises FormatException,
        ' which is not caught here.
        Dim laCadenaConFormato As String = String.Format(cultura, paramFormato, paramArgs)
        '
        Dim laLinea As LineaLog2020 = New LineaLog2020(paramEntryType, laCadenaConFormato)
        '
        '
        WriteEntry(laLinea)
    End Sub

    Sub WriteEntry(paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogSencillo2020.WriteEntry
        '
        ' Hacer el formato
        Dim cultura = CultureInfo.CurrentCulture
        ' Same formatting rules as the overload above, but no entry type is passed to
        ' LineaLog2020.
        Dim laCadenaConFormato As String = String.Format(cultura, paramFormato, ParamArgs)
        '
        Dim laLinea As LineaLog2020 = New LineaLog2020(laCadenaConFormato)
        '
        '
        WriteEntry(laLinea)
    End Sub
    ''' <summary>
    ''' Escribe una fila de LOG
    ''' </summary>
    ''' <param name="paramEntryType"></param>
    ''' <param name="paramLocalizacionDelEvento"></param>
    ''' <param name="paramTextoDelEvento"></param>
    ''' <remarks></remarks>
    Sub WriteEntry(paramEntryType As MyEventLogEntryType,
                   paramLocalizacionDelEvento As String,
                   paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
        '
        ' si te mandan un texto vacio
        If String.IsNullOrWhiteSpace(paramTextoDelEvento) Then Exit Sub

        ' Preguntar si el fichero está abierto
        If campoObjEscritor Is Nothing Then
            ' 
            Dim contenido As String
            ' preparar el mensaje
            Using sw As New System.IO.StringWriter
                sw.WriteLine("Función WriteEntry(MyEventLogEntryType,LocalizacionDelEvento,TextoDelEvento")
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor MyEventLogEntryType   ", paramEntryType)
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor LocalizacionDelEvento ", paramLocalizacionDelEvento)
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor TextoDelEvento        ", paramTextoDelEvento)
                sw.WriteLine("---")
                sw.WriteLine("Escribe una linea [Multilínea] en el fichero log")
                sw.WriteLine("Error del tipo [FileNotFoundException]")
                sw.WriteLine("Falta (no esta instanciado) el fichero log que escribe la línea en el fichero")
                sw.Flush()
                contenido = sw.ToString
            End Using
            '
            Throw New LogSencillo2020Exception(
                Me.NombreDeFicheroLogUsadoFI, Me.campoNombreCompletoFicheroBackString,
                Me.campoSemaforoCopiaSeguridadRealizada, EXTENSION_POR_DEFECTO, Me.campoObjEscritor,
                contenido, Nothing)
        End If


        ' crear la linea
        Dim laLinea As LineaLog2020
        ' Whitespace-only text was dropped silently above. With text present and no writer,
        ' LogSencillo2020Exception was thrown before any line is built.
        laLinea = New LineaLog2020(paramEntryType, paramLocalizacionDelEvento, paramTextoDelEvento)
        
        ' mandar escribir el log
        WriteEntry(laLinea)

    End Sub


    ''' <summary>
    ''' Escribe una fila de LOG
    ''' </summary>
    ''' <param name="paramEntryType"></param>
    ''' <param name="paramLocalizacionDelEvento"></param>
    ''' <param name="paramTextoDelEvento"></param>
    ''' <remarks></remarks>
    Function WriteEntryAsyncrono(paramEntryType As MyEventLogEntryType,
                   paramLocalizacionDelEvento As String,
                   paramTextoDelEvento As String) As System.Threading.Tasks.Task Implements ILogSencillo2020.WriteEntryAsyncrono
        '
        ' si te mandan un texto vacio
        If String.IsNullOrWhiteSpace(paramTextoDelEvento) Then Return System.Threading.Tasks.Task.CompletedTask

        ' Preguntar si el fichero está abierto
        If campoObjEscritor Is Nothing Then
            ' 
            Dim contenido As String
            ' preparar el mensaje
            Using sw As New System.IO.StringWriter
                sw.WriteLine("Función WriteEntryAsyncrono(MyEventLogEntryType,LocalizacionDelEvento,TextoDelEvento")
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor MyEventLogEntryType   ", paramEntryType)
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor LocalizacionDelEvento ", paramLocalizacionDelEvento)
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor TextoDelEvento        ", paramTextoDelEvento)
                sw.WriteLine("---")
                sw.WriteLine("Escribe una linea [Multilínea] en el fichero log de forma ASINCRONA")
                sw.WriteLine("Error del tipo [FileNotFoundException]")
                sw.WriteLine("Falta (no esta instanciado) el fichero log que escribe la línea en el fichero")
                sw.Flush()
                contenido = sw.ToString
            End Using
            '
            Throw New LogSencillo2020Exception(
                Me.NombreDeFicheroLogUsadoFI, Me.campoNombreCompletoFicheroBackString,
                Me.campoSemaforoCopiaSeguridadRealizada, EXTENSION_POR_DEFECTO, Me.campoObjEscritor,
                contenido, Nothing)
        End If

        ' crear la linea
        Dim laLinea As LineaLog2020
        laLinea = New LineaLog2020(paramEntryType, paramLocalizacionDelEvento, paramTextoDelEvento)

        ' mandar escribir el log
        Return WriteEntryAsyncrono(laLinea)

    End Function


    ''' <summary>
    ''' CallerFilePath supplies the caller's source path at compile time. The location becomes its
    ''' file name without the last extension, so "Ventana.xaml.vb" gives "Ventana.xaml". Passing
    ''' Nothing explicitly leaves the location empty.
    ''' </summary>
    Sub WriteEntryInfo(paramTextoDelEvento As String,
                       <System.Runtime.CompilerServices.CallerFilePath()>
                       Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryInfo

        '
        ' si te mandan un texto vacio
        If String.IsNullOrWhiteSpace(paramTextoDelEvento) Then Exit Sub

        '
        ' Conseguir el nombre de la clase que está llamando y mandar montar la cadena
        Dim laLocalizacionEnString As String = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)
        '
        ' crear la linea
        Dim laLinea As New LineaLog2020(MyEventLogEntryType.Information, laLocalizacionEnString, paramTextoDelEvento)
        '
        ' mandar escribir el log
        WriteEntry(laLinea)


    End Sub
    ''' <summary>
    ''' Auxiliar que extrae el nombre de la clase llamadora
    ''' </summary>
    ''' <param name="paramRutaCompletaClaseLlamadora"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora As String) As String
        '
        Dim laLocalizacionEnString As String = String.Empty
        Try
            ' Nombre simple de la clase que llama a la libreria
            If paramRutaCompletaClaseLlamadora IsNot Nothing Then
                laLocalizacionEnString = System.IO.Path.GetFileNameWithoutExtension(paramRutaCompletaClaseLlamadora)
            End If
        Catch ex As ArgumentException
            laLocalizacionEnString = String.Empty
        Catch ex As Exception
            '
            ' preparar el mensaje
            Dim contenido As String
            Using sw As New System.IO.StringWriter
                sw.WriteLine("Función AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora")
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor Ruta Completa Clase Llamadora   ", paramRutaCompletaClaseLlamadora)
                sw.WriteLine("---")
                sw.WriteLine("Función Auxiliar")
                sw.WriteLine("Extrae de la ruta completa el nombre de la clase que origina el mensaje log")
                sw.WriteLine("Error indefinido del tipo [System.Exception]")
                sw.Flush()
                contenido = sw.ToString
            End Using
            '
            Throw New LogSencillo2020Exception(
                Me.NombreDeFicheroLogUsadoFI, Me.campoNombreCompletoFicheroBackString,
                Me.campoSemaforoCopiaSeguridadRealizada, EXTENSION_POR_DEFECTO, Me.campoObjEscritor,
                contenido, ex)
        End Try

        Return laLocalizacionEnString
    End Function

    Sub WriteEntryError(paramTextoDelEvento As String,
                        <System.Runtime.CompilerServices.CallerFilePath()>
                        Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryError
        '
        ' si te mandan un texto vacio
        If String.IsNullOrWhiteSpace(paramTextoDelEvento) Then Exit Sub

        '
        ' Conseguir el nombre de la clase que está llamando y mandar montar la cadena
        Dim laLocalizacionEnString As String = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)
        '
        ' crear la linea
        Dim laLinea As New LineaLog2020(MyEventLogEntryType.Error, laLocalizacionEnString, paramTextoDelEvento)
        '
        ' mandar escribir el log
        WriteEntry(laLinea)

    End Sub

    Sub WriteEntryWarning(paramTextoDelEvento As String,
                          <System.Runtime.CompilerServices.CallerFilePath()>
                          Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryWarning
        '
        '
        ' si te mandan un texto vacio
        If String.IsNullOrWhiteSpace(paramTextoDelEvento) Then Exit Sub

        '
        ' Conseguir el nombre de la clase que está llamando y mandar montar la cadena
        Dim laLocalizacionEnString As String = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)
        '
        ' crear la linea
        Dim laLinea As New LineaLog2020(MyEventLogEntryType.Warning, laLocalizacionEnString, paramTextoDelEvento)
        '
        ' mandar escribir el log
        WriteEntry(laLinea)

    End Sub

    ''' <summary>
    ''' Escribe en el fichero un fila
    ''' </summary>
    ''' <param name="paramLineaLog"></param>
    ''' <remarks></remarks>
    Overridable Sub WriteEntry(ByVal paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntry
        '
        ' comprobar en la entrada
        If paramLineaLog Is Nothing Then Exit Sub

        ' A LogSencillo2020Exception raised inside is rethrown as is. Any other failure is wrapped
        ' together with the line text and this log's state.
        Try
            '
            ' Preguntar si el fichero está abierto
            If campoObjEscritor Is Nothing Then
                ' 
                Dim contenido As String
                ' preparar el mensaje
                Using sw As New System.IO.StringWriter
                    sw.WriteLine("Función WriteEntry(paramLineaLog")
                    Dim nombreLinealog As String = "No determinado"
                    If paramLineaLog IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(paramLineaLog.WriteLineaLog) Then
                            nombreLinealog = "WritelineaLog no funciona bien"
                        Else
                            nombreLinealog = paramLineaLog.WriteLineaLog
                        End If
                    End If
                    sw.WriteLine("{0,-30}] - [{1}] ", "Valor paramLineaLog   ", nombreLinealog)
                    sw.WriteLine("---")
                    sw.WriteLine(" [Hace el trabajo]  Escribe una linea [Multilínea] en el fichero log SINCRONO")
                    sw.WriteLine("Error del tipo [FileNotFoundException]")
                    sw.WriteLine("Falta (no esta instanciado) el fichero log que escribe la línea en el fichero")
                    sw.Flush()
                    contenido = sw.ToString
                End Using
                '
                Throw New LogSencillo2020Exception(
                    Me.NombreDeFicheroLogUsadoFI, Me.campoNombreCompletoFicheroBackString,
                    Me.campoSemaforoCopiaSeguridadRealizada, EXTENSION_POR_DEFECTO, Me.campoObjEscritor,
                    contenido, Nothing)
            End If

            '  a ver si se bloqueaba
            If campoMutex Is Nothing Then
                campoMutex = New System.Threading.Mutex
            End If
            ' The mutex is Shared and unnamed, so every LogSencillo2020 instance in this process
            ' waits on the same one, even when they write to different files. It does not
            ' coordinate with other processes, and the asynchronous write path never takes it.
            campoMutex.WaitOne()
            Try
                ' esperar a que termine la escritura asincrona pendiente, si la hay
                Dim laTareaPendiente As System.Threading.Tasks.Task = campoTareaEscrituraPendiente
                If laTareaPendiente IsNot Nothing Then
                    Try
                        laTareaPendiente.Wait()
                    Catch exTarea As AggregateException
                        ' el fallo lo informa WriteEntryAsyncrono
                    End Try
                End If
                '
                campoObjEscritor.WriteLine(paramLineaLog.WriteLineaLog)
                '
            Finally
                campoMutex.ReleaseMutex()
            End Try

        Catch ex As LogSencillo2020Exception
            ' This rethrows unchanged, so the missing-writer error is not wrapped a second time by
            ' the general handler below.
            Throw
        Catch ex As Exception
            ' preparar el mensaje
            Dim contenido As String
            Using sw As New System.IO.StringWriter
                sw.WriteLine("Función WriteEntry(paramLineaLog")
                Dim nombreLinealog As String = "No determinado"
                If paramLineaLog IsNot Nothing Then
                    If String.IsNullOrWhiteSpace(paramLineaLog.WriteLineaLog) Then
                        nombreLinealog = "WritelineaLog no funciona bien"
                    Else
                        nombreLinealog = paramLineaLog.WriteLineaLog
                    End If
                End If
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor paramLineaLog   ", nombreLinealog)
                sw.WriteLine("---")
                sw.WriteLine("[Hace el trabajo]  Escribe una linea [Multilínea] en el fichero log SINCRONO")
                sw.WriteLine("Error indeterminado del tipo del tipo [ System.Exception]")
                sw.Flush()
                contenido = sw.ToString
            End Using
            '
            Throw New LogSencillo2020Exception(
                Me.NombreDeFicheroLogUsadoFI, Me.campoNombreCompletoFicheroBackString,
                Me.campoSemaforoCopiaSeguridadRealizada, EXTENSION_POR_DEFECTO, Me.campoObjEscritor,
                contenido, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Escribe en el fichero un fila de forma asincrona
    ''' </summary>
    ''' <param name="paramLineaLog"></param>
    ''' <remarks></remarks>
    Public Overridable Async Function WriteEntryAsyncrono(paramLineaLog As LineaLog2020) As System.Threading.Tasks.Task Implements ILogSencillo2020.WriteEntryAsyncrono
        '
        ' comprobar en la entrada
        If paramLineaLog Is Nothing Then Exit Function

        ' The caller gets control back at the first Await. Any exception raised here, also the
        ' one for a missing writer, ends in the returned Task, which the caller awaits to see it.
        Try
            '
            ' Preguntar si el fichero está abierto
            If campoObjEscritor Is Nothing Then
                ' 
                Dim contenido As String
                ' preparar el mensaje
                Using sw As New System.IO.StringWriter
                    sw.WriteLine("Función WriteEntryAsyncrono(paramLineaLog")
                    sw.WriteLine("{0,-30}] - [{1}] ", "Valor paramLineaLog   ", paramLineaLog.WriteLineaLog)
                    sw.WriteLine("---")
                    sw.WriteLine("[Hace el trabajo]  Escribe una linea [Multilínea] en el fichero log ASINCRONO")
                    sw.WriteLine("Error del tipo [FileNotFoundException]")
                    sw.WriteLine("Falta (no esta instanciado) el fichero log que escribe la línea en el fichero")
                    sw.Flush()
                    contenido = sw.ToString
                End Using
                '
                Throw New LogSencillo2020Exception(
                    Me.NombreDeFicheroLogUsadoFI, Me.campoNombreCompletoFicheroBackString,
                    Me.campoSemaforoCopiaSeguridadRealizada, EXTENSION_POR_DEFECTO, Me.campoObjEscritor,
                    contenido, Nothing)
            End If

            ' AutoFlush stays True on this writer after the call, so from then on every
            ' synchronous WriteEntry also flushes immediately.
            campoObjEscritor.AutoFlush = True
            campoTareaEscrituraPendiente = AuxEscribirLineaAsync(campoObjEscritor, paramLineaLog.WriteLineaLog)
            Await campoTareaEscrituraPendiente

        Catch ex As LogSencillo2020Exception
            Throw
        Catch ex As Exception
            ' preparar el mensaje
            Dim contenido As String
            Using sw As New System.IO.StringWriter
                sw.WriteLine("Función WriteEntry(paramLineaLog")
                sw.WriteLine("{0,-30}] - [{1}] ", "Valor paramLineaLog   ", paramLineaLog.WriteLineaLog)
                sw.WriteLine("---")
                sw.WriteLine("[Hace el trabajo]  Escribe una linea [Multilínea] en el fichero log ASINCRONO")
                sw.WriteLine("Error indeterminado del tipo del tipo [ System.Exception]")
                sw.Flush()
                contenido = sw.ToString
            End Using
            '
            Throw New LogSencillo2020Exception(
                Me.NombreDeFicheroLogUsadoFI, Me.campoNombreCompletoFicheroBackString,
                Me.campoSemaforoCopiaSeguridadRealizada, EXTENSION_POR_DEFECTO, Me.campoObjEscritor,
                contenido, ex)
        End Try
    End Function

    ''' <summary>
    ''' Escribe la linea y vacia el escritor de forma asincrona
    ''' </summary>
    Private Shared Async Function AuxEscribirLineaAsync(paramEscritor As System.IO.StreamWriter, paramTexto As String) As System.Threading.Tasks.Task
        Await paramEscritor.WriteLineAsync(paramTexto).ConfigureAwait(False)
        Await paramEscritor.FlushAsync().ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' This requires an open writer; after Close or Dispose the field is Nothing.
    ''' </summary>
    Sub Flush() Implements ILogSencillo2020.Flush
        campoObjEscritor.Flush()
    End Sub
    '
    Public Overrides Function ToString() As String
        If campoObjEscritor Is Nothing Then
            Return "[LogSencillo2020] Objeto escritor tiene el valor NULL "
        Else
            ' This flushes as a side effect. StreamWriter does not override ToString, so the
            ' result is the type name, not the log contents.
            campoObjEscritor.Flush()
            Return campoObjEscritor.ToString
        End If

    End Function

#End Region

#End Region

End Class
End Namespace
