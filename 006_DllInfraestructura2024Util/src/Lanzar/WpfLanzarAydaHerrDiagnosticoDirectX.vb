' Launches the DirectX diagnostic tool, DxDiag.exe, from the Windows system folder and reports the
' result as a ValidationResult. The file's presence is checked first. A missing file returns False
' with a text naming the probed path, while an existing one is passed to
' InternetProcessStartUrlCommnad and its recorded outcome is returned. An exception during the
' launch is written to the application log and rethrown as InvalidOperationException carrying the
' formatted text.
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
    ''' Arranca el proceso de mostrar la herramienta [Diagnóstico de DirectX]
    ''' </summary>
    Public NotInheritable Class WpfLanzarAydaHerrDiagnosticoDirectX
        ''' <summary>
        ''' Instances cannot be created, because only the shared method is meant to be called.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Lanza la herramienta [Diagnóstico de DirectX] [DxDiag.exe]
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult

            ' This lookup and the existence test run before the Try, so an exception from them
            ' reaches the caller unwrapped and unlogged.
            Dim lcRutaSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Dim lcFileToLaunch As String = Path.Combine(lcRutaSystem, "DxDiag.exe")
            Dim lofile = New FileInfo(lcFileToLaunch)
            If lofile.Exists = False Then
                'Mostremos el mensaje de la capa 
                ' ///////////////////////////////////////////////////////////////////////////
                Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                    lwError.WriteLine($"Proceso mostrar la herramienta de diagnostico de Direct X")
                    lwError.WriteLine($"No encuentro el programa [DxDiag.exe] en la carpeta del sistema")
                    lwError.WriteLine($"La he buscado en el directorio del sistema ")
                    lwError.WriteLine("Buscando el fichero [{0}]", lofile.FullName)
                    lwError.Flush()
                    ' The text is read before the Using disposes the writer. No message box
                    ' appears here, so presenting the text is up to the caller.
                    Return New ValidationResult(False, lwError.ToString())
                End Using
            End If

            Try
                Using oCommand = New InternetProcessStartUrlCommnad()
                    ' The command receives the absolute path as its parameter and stores its
                    ' outcome in ResultadoOperacion, which the next line copies.
                    DirectCast(oCommand, DelegateCommand).Execute(lofile.FullName)
                    Return New ValidationResult(oCommand.ResultadoOperacion.IsValid, oCommand.ResultadoOperacion.ErrorContent.ToString())
                End Using
            Catch ex As Exception
                Dim msj As String
                Using loException As New StringWriter
                    ' Mostramos el mensaje de la capa 
                    '///////////////////////////////////////////////////////////////////////////
                    loException.WriteLine($"----")
                    ' The label is padded to 16 characters (12 plus 4 spaces) so the bracketed
                    ' timestamp lines up across entries.
                    loException.WriteLine($"{"Fecha local ",-16} [{Date.Now.ToString("F")}]")
                    loException.WriteLine($"ERROR {MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} > {MethodBase.GetCurrentMethod().Name}")
                    loException.WriteLine($"Error no previsto.")
                    loException.WriteLine($"Proceso mostrar la herramienta de diagnostico de Direct X")
                    loException.WriteLine($"Problemas al cargar el programa que muestra la version de Windows [DxDiag.exe]")
                    loException.WriteLine($"Mensaje de error del sistema:")
                    loException.WriteLine("[{0}]", ex.Message)
                    loException.WriteLine("/ Eof")
                    loException.Flush()

                    msj = loException.ToString
                End Using
                ' Escribimos en el Log 
                Using mylog As New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                    ' The entry goes to a log named after the module, and the log object is
                    ' disposed before the throw.
                    mylog.WriteEntryError(msj)
                End Using

                ' The formatted text becomes Message and the original exception becomes
                ' InnerException.
                Throw New InvalidOperationException(msj, ex)
            End Try
        End Function

    End Class

End Namespace
