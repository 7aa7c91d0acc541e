' Launches System Information, msinfo32.exe, from the Windows system folder and maps the outcome
' to a ValidationResult. The presence check runs outside any Try and returns False with the probed
' path when the file is absent. The launch itself is guarded. On completion the command's stored
' result is returned, and an exception becomes an InvalidOperationException whose message holds a
' timestamp, the failing method and the original message, without writing a log entry.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Command
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Ext
Imports Dll_Infraestructura2024.Util.Sis

Namespace Lanzar
    ''' <summary>
    ''' Arranca el proceso de mostrar la herramienta [Información del sistema] [msinfo32.exe]
    ''' </summary>
    Public NotInheritable Class WpfLanzarAyudaHerramientaInformacionDelSistema
        ''' <summary>
        ''' Only the shared method is used, so the constructor is private to stop instantiation.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' proceso mostrar la herramienta de  [Información del sistema] [msinfo32.exe] 
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
            ' Any exception from resolving the folder or probing the file is not caught here and
            ' reaches the caller in its original form.
            Dim lcRutaSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Dim lcFileToLaunch As String = Path.Combine(lcRutaSystem, "msinfo32.exe")
            Dim lofile = New FileInfo(lcFileToLaunch)
            ' A missing file ends the method with a False result, and nothing is started or
            ' displayed.
            If lofile.Exists = False Then
                'Mostremos el mensaje de la capa 
                ' ///////////////////////////////////////////////////////////////////////////
                Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                    lwError.WriteLine($"Proceso mostrar la [Información del sistema] [msinfo32.exe]")
                    lwError.WriteLine($"No encuentro el programa [msinfo32.exe] en la carpeta del sistema")
                    lwError.WriteLine($"La he buscado en el directorio del sistema ")
                    ' The last line of the text names the exact full path that was checked.
                    lwError.WriteLine("Buscando el fichero [{0}]", lofile.FullName)
                    lwError.Flush()
                    Return New ValidationResult(False, lwError.ToString())
                End Using
            End If

            Try
                Using oCommand = New InternetProcessStartUrlCommnad()
                    ' The full path is the command parameter, and the command records its outcome
                    ' in ResultadoOperacion for the next line to read.
                    DirectCast(oCommand, DelegateCommand).Execute(lofile.FullName)
                    Return New ValidationResult(oCommand.ResultadoOperacion.IsValid, oCommand.ResultadoOperacion.ErrorContent.ToString())
                End Using
            Catch ex As Exception
                Dim msj As String
                Using loException As New StringWriter
                    ' Mostramos el mensaje de la capa 
                    '///////////////////////////////////////////////////////////////////////////
                    loException.WriteLine($"----")
                    ' The F format and the label padded to 16 characters give a timestamp line
                    ' aligned with the other entries.
                    loException.WriteLine($"{"Fecha local ",-16} [{Date.Now.ToString("F")}]")
                    loException.WriteLine($"ERROR {MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} > {MethodBase.GetCurrentMethod().Name}")
                    loException.WriteLine($"Error no previsto.")
                    loException.WriteLine($"Proceso mostrar la [Información del sistema] [msinfo32.exe]")
                    loException.WriteLine($"Problemas al cargar el programa que muestra la version de Windows [msinfo32.exe]")
                    loException.WriteLine($"Mensaje de error del sistema:")
                    loException.WriteLine("[{0}]", ex.Message)
                    loException.WriteLine("/ Eof")
                    loException.Flush()

                    msj = loException.ToString
                End Using

                ' Here the text is used only as the exception message, and the original exception
                ' is kept as InnerException.
                Throw New InvalidOperationException(msj, ex)
            End Try
        End Function

    End Class

End Namespace
