' Opens the Control Panel by starting control.exe from the Windows system folder and turns the
' outcome into a ValidationResult. Every step, from resolving the folder to running the command,
' sits inside one Try. A missing file returns False with a descriptive text, and a completed
' launch returns the command's own validity and message. Any exception is logged and rethrown as
' InvalidOperationException.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Command
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Ext
Imports Dll_Infraestructura2024.Util.Net

Namespace Lanzar
    ''' <summary>
    ''' Arranca el proceso de mostrar el [Panel de control]
    ''' </summary>
    Public NotInheritable Class WpfLanzarAydaHerrPanelDeControl
        ''' <summary>
        ''' This constructor blocks instantiation, leaving the shared method as the only entry
        ''' point.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' proceso de mostrar la herramienta [Panel de control] [control.exe]
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult

            Try
                ' SpecialFolder.System resolves to the Windows system directory, so combining
                ' gives a path such as C:\Windows\System32\control.exe.
                Dim lcRutaSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
                Dim lcFileToLaunch As String = Path.Combine(lcRutaSystem, "control.exe")

                Dim lofile = New FileInfo(lcFileToLaunch)
                ' A missing file is an expected outcome and is reported through the result instead
                ' of thrown. The probed full path ends the text.
                If lofile.Exists = False Then
                    'Mostremos el mensaje de la capa 
                    ' ///////////////////////////////////////////////////////////////////////////
                    Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                        lwError.WriteLine($"Proceso mostrar la herramienta [Panel de control.] [control.exe].")
                        lwError.WriteLine($"No encuentro el programa [control.exe] en la carpeta del sistema")
                        lwError.WriteLine($"La he buscado en el directorio del sistema ")
                        lwError.WriteLine("Buscando el fichero [{0}]", lofile.FullName)
                        lwError.Flush()
                        Return New ValidationResult(False, lwError.ToString())
                    End Using
                End If
                '/////////////////////////////////////////////////////////////////////////
                ' Ahora ya arrancamos la herramienta
                Using oCommand = New InternetProcessStartUrlCommnad()
                    ' The return value of Execute is not used, because success or failure is read
                    ' afterwards from ResultadoOperacion.
                    DirectCast(oCommand, DelegateCommand).Execute(lofile.FullName)
                    ' Returning inside the Using still disposes the command, but only after the
                    ' result has been built from it.
                    Return New ValidationResult(oCommand.ResultadoOperacion.IsValid, oCommand.ResultadoOperacion.ErrorContent.ToString())
                End Using

            Catch ex As Exception
                Dim msj As String
                Using loException As New StringWriter
                    ' Mostramos el mensaje de la capa 
                    '///////////////////////////////////////////////////////////////////////////
                    loException.WriteLine($"----")
                    ' The current culture decides the layout of the F timestamp, which shows the
                    ' full date and long time.
                    loException.WriteLine($"{"Fecha local ",-16} [{Date.Now.ToString("F")}]")
                    loException.WriteLine($"ERROR {MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} > {MethodBase.GetCurrentMethod().Name}")
                    loException.WriteLine($"Error no previsto.")
                    loException.WriteLine($"Proceso mostrar la herramienta [Panel de control.] [control.exe]. ")
                    loException.WriteLine($"Problemas al cargar el programa que muestra la version de Windows [control.exe]")
                    loException.WriteLine($"Mensaje de error del sistema:")
                    loException.WriteLine("[{0}]", ex.Message)
                    loException.WriteLine("/ Eof")
                    loException.Flush()

                    msj = loException.ToString
                End Using
                ' Escribimos en el Log 
                Using mylog As New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                    ' Logging comes before the throw so the details survive even if a caller
                    ' catches and ignores the exception.
                    mylog.WriteEntryError(msj)
                End Using

                ' The caller gets the formatted text as Message and the original failure as
                ' InnerException.
                Throw New InvalidOperationException(msj, ex)
            End Try

        End Function

    End Class

End Namespace
