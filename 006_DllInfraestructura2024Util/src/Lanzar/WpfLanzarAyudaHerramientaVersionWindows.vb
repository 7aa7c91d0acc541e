' Shows the Windows version dialog by launching winver.exe from the system folder and returns what
' happened as a ValidationResult. A file probe runs first, outside any Try, and a missing file
' gives False with the searched path. Otherwise InternetProcessStartUrlCommnad receives the full
' path, and its stored validity and message become the result. Exceptions during the launch are
' rethrown as InvalidOperationException carrying a formatted multi-line message.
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
    ''' Arranca el proceso de mostrar la [Versión de Windows]
    ''' </summary>
    Public NotInheritable Class WpfLanzarAyudaHerramientaVersionWindows
        ''' <summary>
        ''' Instantiation is blocked, so the class is used only through its shared method.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' proceso mostrar la herramienta de  [Versión de Windows] [winver.exe]
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
            ' This lookup happens before the Try, so any exception it raises reaches the caller
            ' unchanged.
            Dim lcRutaSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Dim lcFileToLaunch As String = Path.Combine(lcRutaSystem, "winver.exe")
            Dim lofile = New FileInfo(lcFileToLaunch)
            ' A missing winver.exe produces a False result naming the probed path, and nothing is
            ' started.
            If lofile.Exists = False Then
                'Mostremos el mensaje de la capa 
                ' ///////////////////////////////////////////////////////////////////////////
                Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                    lwError.WriteLine($" proceso mostrar la [Versión de Windows] [winver.exe]")
                    lwError.WriteLine($"No encuentro el programa [winver.exe] en la carpeta del sistema")
                    lwError.WriteLine($"La he buscado en el directorio del sistema ")
                    ' Composite formatting inserts the full path that was checked into the final
                    ' line.
                    lwError.WriteLine("Buscando el fichero [{0}]", lofile.FullName)
                    lwError.Flush()
                    Return New ValidationResult(False, lwError.ToString())
                End Using
            End If

            Try
                Using oCommand = New InternetProcessStartUrlCommnad()
                    ' Execute gets the absolute path, and the command stores its outcome in
                    ' ResultadoOperacion for the next line.
                    DirectCast(oCommand, DelegateCommand).Execute(lofile.FullName)
                    ' The result is copied from the command before the Using disposes it on
                    ' return.
                    Return New ValidationResult(oCommand.ResultadoOperacion.IsValid, oCommand.ResultadoOperacion.ErrorContent.ToString())
                End Using
            Catch ex As Exception
                Dim msj As String
                Using loException As New StringWriter
                    ' Mostramos el mensaje de la capa 
                    '///////////////////////////////////////////////////////////////////////////
                    loException.WriteLine($"----")
                    ' Padding the 12-character label to 16 characters aligns the bracketed full
                    ' date and time.
                    loException.WriteLine($"{"Fecha local ",-16} [{Date.Now.ToString("F")}]")
                    loException.WriteLine($"ERROR {MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} > {MethodBase.GetCurrentMethod().Name}")
                    loException.WriteLine($"Error no previsto.")
                    loException.WriteLine($" proceso mostrar la [Versión de Windows] [winver.exe]")
                    loException.WriteLine($"Problemas al cargar el programa que muestra la [Versión de Windows] [winver.exe]")
                    loException.WriteLine($"Mensaje de error del sistema:")
                    loException.WriteLine("[{0}]", ex.Message)
                    loException.WriteLine("/ Eof")
                    loException.Flush()

                    msj = loException.ToString
                End Using

                ' The caller catches this with the formatted text as Message and the original
                ' exception as InnerException.
                Throw New InvalidOperationException(msj, ex)
            End Try
        End Function

    End Class

End Namespace
