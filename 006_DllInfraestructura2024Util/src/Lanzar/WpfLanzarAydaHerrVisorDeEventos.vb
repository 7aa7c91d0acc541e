' Starts the Event Viewer, eventvwr.exe, from the Windows system folder and returns a
' ValidationResult describing what happened. Lookup, existence check and launch all run inside one
' Try. An absent file yields False with a text ending in the probed path. A launch through
' InternetProcessStartUrlCommnad returns the command's validity and message, and an exception is
' logged under the module name and then rethrown as InvalidOperationException.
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
    ''' Arranca el proceso de mostrar el [Visor de Eventos]
    ''' </summary>
    Public NotInheritable Class WpfLanzarAydaHerrVisorDeEventos
        ''' <summary>
        ''' This constructor prevents creating instances of a class that has only a shared method.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' proceso mostrar la herramienta [Visor de Eventos] [eventvwr.exe]
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
            Try
                Dim lcRutaSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
                ' Path.Combine inserts the separator, so the system directory plus eventvwr.exe
                ' forms one absolute path.
                Dim lcFileToLaunch As String = Path.Combine(lcRutaSystem, "eventvwr.exe")

                Dim lofile = New FileInfo(lcFileToLaunch)
                ' File existence is the only precondition tested here, and no administrator check
                ' is made before launching.
                If lofile.Exists = False Then
                    'Mostremos el mensaje de la capa 
                    ' ///////////////////////////////////////////////////////////////////////////
                    Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                        lwError.WriteLine($"Proceso mostrar la herramienta [Visor de Eventos] [eventvwr.exe].")
                        lwError.WriteLine($"No encuentro el programa [eventvwr.exe] en la carpeta del sistema")
                        lwError.WriteLine($"La he buscado en el directorio del sistema ")
                        lwError.WriteLine("Buscando el fichero [{0}]", lofile.FullName)
                        lwError.Flush()
                        ' The caller receives IsValid False with the four-line text as
                        ' ErrorContent, and nothing is shown to the user from this method.
                        Return New ValidationResult(False, lwError.ToString())
                    End Using
                End If
                '/////////////////////////////////////////////////////////////////////////
                ' Ahora ya arrancamos la herramienta
                Using oCommand = New InternetProcessStartUrlCommnad()
                    DirectCast(oCommand, DelegateCommand).Execute(lofile.FullName)
                    ' The result must be created inside the Using, since oCommand is disposed on
                    ' exit. The result carries the command's validity and ErrorContent text.
                    Return New ValidationResult(oCommand.ResultadoOperacion.IsValid, oCommand.ResultadoOperacion.ErrorContent.ToString())
                End Using

            Catch ex As Exception
                Dim msj As String
                Using loException As New StringWriter
                    ' Mostramos el mensaje de la capa 
                    '///////////////////////////////////////////////////////////////////////////
                    loException.WriteLine($"----")
                    ' Padding "Fecha local " to 16 characters adds four spaces before the
                    ' bracketed full date and time.
                    loException.WriteLine($"{"Fecha local ",-16} [{Date.Now.ToString("F")}]")
                    ' Module.Name is the file name of the module holding this code, so the line
                    ' shows which assembly, class and method failed.
                    loException.WriteLine($"ERROR {MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} > {MethodBase.GetCurrentMethod().Name}")
                    loException.WriteLine($"Error no previsto.")
                    loException.WriteLine($"Proceso mostrar la herramienta [Visor de Eventos] [eventvwr.exe].. ")
                    loException.WriteLine($"Problemas al cargar el programa que muestra el [Visor de Eventos] [eventvwr.exe]")
                    loException.WriteLine($"Mensaje de error del sistema:")
                    loException.WriteLine("[{0}]", ex.Message)
                    loException.WriteLine("/ Eof")
                    loException.Flush()

                    msj = loException.ToString
                End Using
                ' Escribimos en el Log 
                Using mylog As New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                    ' The log entry is written and the log object released before the exception
                    ' leaves the method.
                    mylog.WriteEntryError(msj)
                End Using

                ' Wrapping keeps the original exception as InnerException under the formatted
                ' message.
                Throw New InvalidOperationException(msj, ex)
            End Try

        End Function
    End Class
End Namespace
