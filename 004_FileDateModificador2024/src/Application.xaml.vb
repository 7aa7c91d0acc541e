Imports System.Globalization
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Threading
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Lanzar


Public Class Application

    ''' <summary>
    ''' Module file name without its extension, e.g. "App.dll" gives "App"; it names the log that
    ''' every entry in this class writes to.
    ''' </summary>
    Private Shared ReadOnly campoNombreAplicacion As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
    Private Shared ReadOnly campoVersionInfo As Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version()

    ''' <summary>
    ''' <para>
    '''      Si el objeto Application trata de abrir un objeto Window pero no tiene permisos de acceso de escritura a disco
    '''      lanza la excepción vía DispatcherUnhandledException/
    ''' </para>
    ''' <para>
    '''      WND: UnauthorizedAccessException.Handled
    ''' </para>
    ''' <para>
    '''      Access to the path 'c:\\...'is denied.
    ''' </para>
    ''' </summary>
    ''' <remarks>
    '''      Muestra un ventana con el texto 
    '''      Cierra la aplicación
    ''' </remarks>
    Private Sub VentanaNoHayPermisosDeEscritura()
        ' ShowDialog blocks until the user closes the notice, so Shutdown only runs after it has
        ' been read.
        Dim lvNoHayPermisosDeEscritura As New WindowMensajeNoHayPermisosDeEscritura
        lvNoHayPermisosDeEscritura.ShowDialog()
        lvNoHayPermisosDeEscritura.Close()
        ' Shutdown takes 8344 as the process exit code.
        Current.Shutdown(8344)
    End Sub


#Disable Warning IDE0060 ' Quitar el parámetro no usado
    Public Sub WriteEntryInfo(paramTextoLog As String, <System.Runtime.CompilerServices.CallerFilePath()> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
#Enable Warning IDE0060 ' Quitar el parámetro no usado
        ' Null, empty or whitespace-only text writes nothing.
        If String.IsNullOrWhiteSpace(paramTextoLog) = False Then
            ' CallerFilePath supplies the caller's source path at compile time. Only the last
            ' extension is removed, so "C:\src\Application.xaml.vb" is logged as
            ' "Application.xaml".
            Dim lvClaseLLamadora As String = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)
            Dim lvLineaLog As New LineaLog2020(MyEventLogEntryType.Information, lvClaseLLamadora, paramTextoLog)

            ' A new log object is opened for each entry and disposed right after writing it.
            Using lvLog As New LogAplicacion2020(campoNombreAplicacion)
                lvLog.WriteEntry(lvLineaLog)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Returns an empty name when the path is Nothing or raises ArgumentException, so logging goes
    ''' on without a caller name.
    ''' </summary>
    Private Function AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora As String) As String
        Dim lvClaseLLamadora As String = String.Empty

        Try
            If paramRutaCompletaClaseLlamadora IsNot Nothing Then
                lvClaseLLamadora = System.IO.Path.GetFileNameWithoutExtension(paramRutaCompletaClaseLlamadora)
            End If
        Catch ex As ArgumentException
            lvClaseLLamadora = String.Empty
        Catch ex As Exception
            Dim lvDetalleError As String

            Using lvStringWriter As New IO.StringWriter
                lvStringWriter.WriteLine("Función AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora")
                lvStringWriter.WriteLine("{0-30] - [{1}] ", "Valor Ruta Completa Clase Llamadora   ", paramRutaCompletaClaseLlamadora)
                lvStringWriter.WriteLine("---")
                lvStringWriter.WriteLine("Función Auxiliar")
                lvStringWriter.WriteLine("Extrae de la ruta completa el nombre de la clase que origina el mensaje log")
                lvStringWriter.WriteLine("Error indefinido del tipo [System.Exception]")

                lvStringWriter.Flush()

                lvDetalleError = lvStringWriter.ToString
            End Using

            ' The second argument takes the caller path's place, so this entry is logged under the
            ' name "Clase application".
            WriteEntryError(lvDetalleError, "Clase application")
        End Try

        Return lvClaseLLamadora
    End Function

#Disable Warning IDE0060 ' Quitar el parámetro no usado
    Public Sub WriteEntryError(paramTextoLog As String, <System.Runtime.CompilerServices.CallerFilePath()> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
#Enable Warning IDE0060 ' Quitar el parámetro no usado
        If String.IsNullOrWhiteSpace(paramTextoLog) = False Then
            Dim lvClaseLLamadora As String = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)
            Dim lvLineaLog As New LineaLog2020(MyEventLogEntryType.Error, lvClaseLLamadora, paramTextoLog)

            Using lvLog As New LogAplicacion2020(campoNombreAplicacion)
                lvLog.WriteEntry(lvLineaLog)
            End Using
        End If
    End Sub

#Disable Warning IDE0060 ' Quitar el parámetro no usado
    Public Sub WriteEntryWarning(paramTextoLog As String, <System.Runtime.CompilerServices.CallerFilePath()> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
#Enable Warning IDE0060 ' Quitar el parámetro no usado
        If String.IsNullOrWhiteSpace(paramTextoLog) = False Then
            Dim lvClaseLLamadora As String = AuxWriteSimpleLogLocalizarLLamador(paramRutaCompletaClaseLlamadora)
            Dim lvLineaLog As New LineaLog2020(MyEventLogEntryType.Warning, lvClaseLLamadora, paramTextoLog)

            Using lvLog As New LogAplicacion2020(campoNombreAplicacion)
                lvLog.WriteEntry(lvLineaLog)
            End Using
        End If
    End Sub


    ''' <summary>
    ''' Startup and exit entries use type Other with name and version as location, which brackets
    ''' each run in the log.
    ''' </summary>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        Dim lvLineaLog As New LineaLog2020

        lvLineaLog.EntryType = MyEventLogEntryType.Other
        lvLineaLog.LocalizacionDelEvento = $"{campoNombreAplicacion} V{campoVersionInfo.Major}.{campoVersionInfo.Minor}"
        lvLineaLog.TextoDelEvento = "Application Startup"

        Using lvLog As New LogAplicacion2020(campoNombreAplicacion)
            lvLog.WriteEntry(lvLineaLog)
        End Using
    End Sub
    Private Sub Application_Exit(sender As Object, e As ExitEventArgs) Handles Me.Exit
        Dim lvLineaLog As New LineaLog2020

        lvLineaLog.EntryType = MyEventLogEntryType.Other
        lvLineaLog.LocalizacionDelEvento = $"{campoNombreAplicacion} V{campoVersionInfo.Major}.{campoVersionInfo.Minor}"
        lvLineaLog.TextoDelEvento = "Application Exit"

        Using lvLog As New LogAplicacion2020(campoNombreAplicacion)
            lvLog.WriteEntry(lvLineaLog)
        End Using
    End Sub

    ''' <summary>
    ''' <para>
    '''     Evento de la clase Application asociado con el evento 
    ''' </para>
    ''' <para>
    '''     Permite el control centralizado de la captura de excepciones
    ''' </para>
    ''' </summary>
    ''' <remarks>
    '''     Aqui se puede capturar excepciones de tipo UnauthorizedAccessException cuando este objeto no tiene permisos de lectura
    '''     Control de excepciones 
    '''     -   System.UnauthorizedAccessException - User Path Conflict
    '''     -   The application tries to write to the windows program files or windows system folder
    '''     -   The application tries to retrieve a file in the users file system without holding user permission to this folder
    '''         Access to the path 'c:\\...'is denied.
    '''         
    ''' </remarks>
    Private Sub Application_DispatcherUnhandledException(sender As Object, e As DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException

        ' Matches the exact type only. Subclasses of UnauthorizedAccessException fall through and
        ' are logged as unexpected errors.
        If e.Exception.[GetType]() Is GetType(UnauthorizedAccessException) Then
            e.Handled = True
            VentanaNoHayPermisosDeEscritura()
            Exit Sub
        End If

        Dim lvLineaLog As New LineaLog2020

        lvLineaLog.EntryType = MyEventLogEntryType.Error
        lvLineaLog.LocalizacionDelEvento = $"{campoNombreAplicacion} V{campoVersionInfo.Major}.{campoVersionInfo.Minor}"

        '----
        '---- Pongo el texto del evento en un block default para poderlo seguir en pantalla
        '----
        Using lvStringWriter As New IO.StringWriter(CultureInfo.CurrentCulture)
            lvStringWriter.WriteLine("----")
            ' "F" is the full date and time pattern of the current culture.
            lvStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
            ' This names the handler itself, not where the exception arose. The origin is in the
            ' full exception text written below.
            lvStringWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
            lvStringWriter.WriteLine("Error no previsto.")
            lvStringWriter.WriteLine("Mensaje de error del sistema:")
            lvStringWriter.WriteLine("GetType: [{0}]", e.Exception.[GetType]().ToString())
            lvStringWriter.WriteLine("Message: [{0}]", e.Exception.Message)
            lvStringWriter.WriteLine("----")
            lvStringWriter.WriteLine("----")
            lvStringWriter.WriteLine("Message completo: ")
            lvStringWriter.WriteLine(e.Exception.ToString())
            lvStringWriter.WriteLine("/ Eof")
            lvStringWriter.Flush()

            lvLineaLog.TextoDelEvento = lvStringWriter.ToString()

        End Using

        ' The text is shown in Notepad before the log write, so the user sees it even if logging
        ' fails.
        WpfLanzarNotepad.MostarTextoToNotePad(lvLineaLog.WriteLineaLog())

        ' A failure while logging is shown in Notepad instead of leaving the unhandled-exception
        ' handler with a new exception.
        Try
            Using lvLog As New LogAplicacion2020(campoNombreAplicacion)
                lvLog.WriteEntry(lvLineaLog)
            End Using
        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.ToString())
        End Try


    End Sub


End Class
