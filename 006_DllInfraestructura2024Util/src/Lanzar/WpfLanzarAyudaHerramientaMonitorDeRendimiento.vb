' Starts the Performance Monitor, perfmon.exe, from the Windows system folder and reports the
' result as a ValidationResult. The file is probed first, and a missing one yields False with a
' message that ends in the path searched. An existing file is launched through
' InternetProcessStartUrlCommnad, and its recorded validity and message are passed back. Any
' exception from the launch is reformatted and rethrown as InvalidOperationException.
Imports System.Windows.Controls
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.Command
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Ext
Imports Dll_Infraestructura2024.Util.Sis

Namespace Lanzar
    ''' <summary>
    ''' Arranca el proceso de mostrar el monitor de rendimiento
    ''' </summary>
    Public NotInheritable Class WpfLanzarAyudaHerramientaMonitorDeRendimiento
        ''' <summary>
        ''' The private constructor prevents instances, so the shared method is the sole entry
        ''' point.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' proceso mostrar la herramienta de [Monitor de Rendimiento]  [perfmon.exe]
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
            ' For example, a system folder of C:\Windows\System32 gives
            ' C:\Windows\System32\perfmon.exe after Combine.
            Dim lcRutaSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Dim lcFileToLaunch As String = Path.Combine(lcRutaSystem, "perfmon.exe")
            Dim lofile = New FileInfo(lcFileToLaunch)
            ' Because this check is outside the Try, a missing file is a normal False result, not
            ' an exception.
            If lofile.Exists = False Then
                'Mostremos el mensaje de la capa 
                ' ///////////////////////////////////////////////////////////////////////////
                Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                    lwError.WriteLine($"Proceso mostrar [Monitor de Rendimiento]  [perfmon.exe]")
                    lwError.WriteLine($"No encuentro el programa [perfmon.exe] en la carpeta del sistema")
                    lwError.WriteLine($"La he buscado en el directorio del sistema ")
                    ' The {0} placeholder receives the full path, formatted with the writer's
                    ' current-culture provider.
                    lwError.WriteLine("Buscando el fichero [{0}]", lofile.FullName)
                    lwError.Flush()
                    Return New ValidationResult(False, lwError.ToString())
                End Using
            End If

            Try
                Using oCommand = New InternetProcessStartUrlCommnad()
                    ' The path is the only argument, and success or failure is read from
                    ' ResultadoOperacion, not from Execute.
                    DirectCast(oCommand, DelegateCommand).Execute(lofile.FullName)
                    ' The result is built from the command's data before the Using disposes it.
                    Return New ValidationResult(oCommand.ResultadoOperacion.IsValid, oCommand.ResultadoOperacion.ErrorContent.ToString())
                End Using
            Catch ex As Exception
                Dim msj As String
                Using loException As New StringWriter
                    ' Mostramos el mensaje de la capa 
                    '///////////////////////////////////////////////////////////////////////////
                    loException.WriteLine($"----")
                    ' The 16-character left-justified label keeps the timestamp column aligned.
                    loException.WriteLine($"{"Fecha local ",-16} [{Date.Now.ToString("F")}]")
                    loException.WriteLine($"ERROR {MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} > {MethodBase.GetCurrentMethod().Name}")
                    loException.WriteLine($"Error no previsto.")
                    loException.WriteLine($"Proceso mostrar [Monitor de Rendimiento]  [perfmon.exe]")
                    loException.WriteLine($"Problemas al cargar el programa [perfmon.exe]")
                    loException.WriteLine($"Mensaje de error del sistema:")
                    loException.WriteLine("[{0}]", ex.Message)
                    loException.WriteLine("/ Eof")
                    loException.Flush()

                    msj = loException.ToString
                End Using

                ' The formatted text is the exception message, and the caught exception becomes
                ' InnerException.
                Throw New InvalidOperationException(msj, ex)
            End Try
        End Function

    End Class

End Namespace
