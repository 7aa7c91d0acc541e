' Writes the application's lifecycle and error entries to a log named after the running module.
' Startup and exit each write a success-audit entry. The three public WriteEntry methods let other
' code log information, warnings and errors; each one gets the caller's file name through
' AuxWriteSimpleLogLocalizarLLamador and opens a new LogAplicacion2020 for that single entry. An
' unhandled dispatcher exception of type UnauthorizedAccessException shows a dialog and shuts the
' application down. Any other exception is formatted into a report, shown in Notepad and then
' logged.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Threading
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Wpf_Dll_Libreria_2024

Class Application
    ' Eventos a controlar en el ciclo de vida de la aplicación
    '
    ' Startup se lanza al iniciar la aplicación, antes de que se cree
    '   cualquier ventana.
    ' Exit se lanza al salir de la aplicación 
    '
    ' DispatcherUnhandledException se lanza si se levanta una excepción que no se gestiona
    '     en ninguna otra parte.

    Private Shared ReadOnly campoNombreAplicacion As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
    ''' <summary>
    ''' Only Major.Minor appears in the location of the startup, exit and crash entries, so a
    ''' version of 2.3.x.x gives "Name V2.3".
    ''' </summary>
    Private Shared ReadOnly campoVersionInfo As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version


    '''https://www.wpftutorial.net/ApplicationLifetime.html

    Private Sub VentanaNoHayPermisosDeEscritura()
        ' ShowDialog blocks until the user closes the window, and only then does shutdown run.
        Dim SimpleWindow = New WindowMensajeNoHayPermisosDeEscritura()

        SimpleWindow.ShowDialog()
        SimpleWindow.Close()
        ' Shutdown raises the Exit event, so Application_Exit still writes its audit entry.
        Current.Shutdown(8344)
    End Sub

    ''' <summary>
    ''' The compiler fills in the caller's source path. Blank or whitespace text is dropped without
    ''' writing anything.
    ''' </summary>
    Public Sub WriteEntryInfo(paramTextoLog As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing)
        If String.IsNullOrWhiteSpace(paramTextoLog) Then
            Exit Sub
        End If

        ' Only the last extension is removed, so ".../MainWindow.xaml.vb" gives "MainWindow.xaml".
        Dim nombreClaseLLamadora = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)

        Dim logLine As LineaLog2020 = New LineaLog2020(MyEventLogEntryType.Information, nombreClaseLLamadora, paramTextoLog)

        ' The log object is created and disposed for each entry, so nothing stays open between
        ' calls.
        Using MyLog As LogAplicacion2020 = New LogAplicacion2020(Application.campoNombreAplicacion)
            MyLog.WriteEntry(logLine)
        End Using

    End Sub

    ''' <summary>
    ''' Returns an empty string when the path is null or when GetFileNameWithoutExtension throws
    ''' ArgumentException. Any other exception is logged as an error, and an empty string is still
    ''' returned.
    ''' </summary>
    Private Function AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora As String) As String
        Dim nombreClaseLLamadora As String = String.Empty

        Try
            If paramRutaCompletaClaseLlamadora Is Nothing = False Then
                nombreClaseLLamadora = Path.GetFileNameWithoutExtension(paramRutaCompletaClaseLlamadora)
            End If

        Catch ex As ArgumentException
            nombreClaseLLamadora = String.Empty

        Catch ex As Exception
            Dim textoError As String
            Using ms As New StringWriter
                ms.WriteLine("Función AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora")
                ms.WriteLine("{0-30] - [{1}] ", "Valor Ruta Completa Clase Llamadora   ", paramRutaCompletaClaseLlamadora)
                ms.WriteLine("---")
                ms.WriteLine("Función Auxiliar")
                ms.WriteLine("Extrae de la ruta completa el nombre de la clase que origina el mensaje log")
                ms.WriteLine("Error indefinido del tipo [System.Exception]")
                ms.Flush()
                textoError = ms.ToString
            End Using

            ' Passes a fixed text as the caller path, so the location of this error entry is
            ' "Clase application" rather than a compiler-supplied file.
            WriteEntryError(textoError, "Clase application")
        End Try

        Return nombreClaseLLamadora
    End Function

    ''' <summary>
    ''' Same flow as WriteEntryInfo, but the entry is marked as Error.
    ''' </summary>
    Public Sub WriteEntryError(paramTextoLog As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing)
        If String.IsNullOrWhiteSpace(paramTextoLog) Then
            Exit Sub
        End If

        Dim nombreClaseLLamadora As String = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)

        Dim logLine As LineaLog2020 = New LineaLog2020(MyEventLogEntryType.Error, nombreClaseLLamadora, paramTextoLog)

        Using MyLog As LogAplicacion2020 = New LogAplicacion2020(Application.campoNombreAplicacion)
            MyLog.WriteEntry(logLine)
        End Using

    End Sub

    ''' <summary>
    ''' Same flow as WriteEntryInfo, but the entry is marked as Warning.
    ''' </summary>
    Public Sub WriteEntryWarning(paramTextoLog As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing)
        If String.IsNullOrWhiteSpace(paramTextoLog) Then
            Exit Sub
        End If

        Dim nombreClaseLLamadora As String = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)

        Dim logLine As LineaLog2020 = New LineaLog2020(MyEventLogEntryType.Warning, nombreClaseLLamadora, paramTextoLog)

        Using MyLog As LogAplicacion2020 = New LogAplicacion2020(Application.campoNombreAplicacion)
            MyLog.WriteEntry(logLine)
        End Using

    End Sub


    ''' <summary>
    ''' Runs before any window exists, so this entry marks the start of each session in the log.
    ''' </summary>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup

        Dim logLine As LineaLog2020 = New LineaLog2020() With {
            .EntryType = MyEventLogEntryType.SuccessAudit,
            .LocalizacionDelEvento = $"{campoNombreAplicacion} V{campoVersionInfo.Major}.{campoVersionInfo.Minor}",
            .TextoDelEvento = "Application Startup"}

        Using MyLog As LogAplicacion2020 = New LogAplicacion2020(campoNombreAplicacion)
            MyLog.WriteEntry(logLine)
        End Using

    End Sub

    ''' <summary>
    ''' Also reached after the Shutdown call in VentanaNoHayPermisosDeEscritura.
    ''' </summary>
    Private Sub Application_Exit(sender As Object, e As ExitEventArgs) Handles Me.Exit

        Dim logLine As LineaLog2020 = New LineaLog2020() With {
            .EntryType = MyEventLogEntryType.SuccessAudit,
            .LocalizacionDelEvento = $"{campoNombreAplicacion} V{campoVersionInfo.Major}.{campoVersionInfo.Minor}",
            .TextoDelEvento = "Application Exit"}

        Using MyLog As LogAplicacion2020 = New LogAplicacion2020(campoNombreAplicacion)
            MyLog.WriteEntry(logLine)
        End Using

    End Sub


    Private Sub Application_DispatcherUnhandledException(sender As Object, e As DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException

        ' The type must match exactly, so a subclass of UnauthorizedAccessException takes the
        ' generic report path. Setting Handled keeps WPF from ending the process itself before the
        ' dialog runs.
        If e.Exception.GetType.Equals(GetType(UnauthorizedAccessException)) = True Then
            e.Handled = True
            VentanaNoHayPermisosDeEscritura()
            Exit Sub
        End If

        Dim logLine As LineaLog2020 = New LineaLog2020() With {
            .EntryType = MyEventLogEntryType.Error,
            .LocalizacionDelEvento = $"{campoNombreAplicacion} V{campoVersionInfo.Major}.{campoVersionInfo.Minor}"}

        ' GetCurrentMethod names this handler, not the code that threw. The thrower and stack
        ' appear only in the full exception text.
        Using sw As StringWriter = New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
            sw.WriteLine("----")
            sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
            sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                         System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                         System.Reflection.MethodBase.GetCurrentMethod.Name
                         )

            sw.WriteLine("Error no previsto.")
            sw.WriteLine("Mensaje de error del sistema:")
            sw.WriteLine("GetType: [{0}]", e.Exception.GetType().ToString)
            sw.WriteLine("Message: [{0}]", e.Exception.Message)
            sw.WriteLine("----")
            sw.WriteLine("----")
            sw.WriteLine("Message completo: ")
            sw.WriteLine(e.Exception.ToString)
            sw.WriteLine("/ Eof")
            sw.Flush()

            logLine.TextoDelEvento = sw.ToString
        End Using

        ' The report is shown before logging, so the user still sees it if the log write fails.
        WpfLanzarNotepad.MostarTextoToNotePad(logLine.WriteLineaLog())

        Try
            Using MyLog As LogAplicacion2020 = New LogAplicacion2020(campoNombreAplicacion)
                MyLog.WriteEntry(logLine)
            End Using
        Catch ex As Exception
            ' A failed log write is shown in Notepad as well, and it does not propagate out of the
            ' handler.
            WpfLanzarNotepad.MostarTextoToNotePad(ex.ToString)
        End Try

    End Sub


End Class
