' Opens a Command Prompt window by starting cmd.exe from the Windows system folder and returns the
' outcome as a ValidationResult. The executable's presence is checked outside any Try, and if it
' is absent a False result names the probed path. Otherwise the path goes to
' InternetProcessStartUrlCommnad, and the command's stored validity and message are returned. An
' exception during the launch is rethrown as InvalidOperationException with a timestamped,
' formatted message.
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
    ''' Arranca el proceso de abrir una ventana del [Símbolo del sistema]
    ''' </summary>
    Public NotInheritable Class WpfLanzarAyudaHerramientaSimboloDelSistema
        ''' <summary>
        ''' The constructor is private so that no instance is ever created.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Abre una ventana del [Símbolo del sistema] [cmd.exe]  
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
            ' Exceptions from this lookup or the probe below are not wrapped, since they occur
            ' before the Try.
            Dim lcRutaSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Dim lcFileToLaunch As String = Path.Combine(lcRutaSystem, "cmd.exe")
            Dim lofile = New FileInfo(lcFileToLaunch)
            ' Absence of cmd.exe is reported, not thrown, and nothing is launched in that case.
            If lofile.Exists = False Then
                'Mostremos el mensaje de la capa 
                ' ///////////////////////////////////////////////////////////////////////////
                Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                    lwError.WriteLine($"Proceso Abre una ventana del [Símbolo del sistema] [cmd.exe]")
                    lwError.WriteLine($"No encuentro el programa [cmd.exe] en la carpeta del sistema")
                    lwError.WriteLine($"La he buscado en el directorio del sistema ")
                    lwError.WriteLine("Buscando el fichero [{0}]", lofile.FullName)
                    lwError.Flush()
                    ' The caller receives IsValid False and the text as ErrorContent, and no
                    ' dialog is shown.
                    Return New ValidationResult(False, lwError.ToString())
                End Using
            End If

            Try
                Using oCommand = New InternetProcessStartUrlCommnad()
                    ' The command is handed the absolute path, and its outcome lands in
                    ' ResultadoOperacion.
                    DirectCast(oCommand, DelegateCommand).Execute(lofile.FullName)
                    Return New ValidationResult(oCommand.ResultadoOperacion.IsValid, oCommand.ResultadoOperacion.ErrorContent.ToString())
                End Using
            Catch ex As Exception
                Dim msj As String
                Using loException As New StringWriter
                    ' Mostramos el mensaje de la capa 
                    '///////////////////////////////////////////////////////////////////////////
                    loException.WriteLine($"----")
                    ' "Fecha local " is 12 characters, so the -16 alignment appends four spaces
                    ' before the bracketed F-formatted date and time.
                    loException.WriteLine($"{"Fecha local ",-16} [{Date.Now.ToString("F")}]")
                    ' GetCurrentMethod here refers to TryLanzarAyudaHerramienta, naming the
                    ' module, class and method in the text.
                    loException.WriteLine($"ERROR {MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} > {MethodBase.GetCurrentMethod().Name}")
                    loException.WriteLine($"Error no previsto.")
                    loException.WriteLine($"Proceso Abre una ventana del [Símbolo del sistema] [cmd.exe]")
                    loException.WriteLine($"Problemas al cargar el programa [cmd.exe]")
                    loException.WriteLine($"Mensaje de error del sistema:")
                    loException.WriteLine("[{0}]", ex.Message)
                    loException.WriteLine("/ Eof")
                    loException.Flush()

                    msj = loException.ToString
                End Using

                ' The original exception is kept as InnerException, and the formatted text becomes
                ' Message.
                Throw New InvalidOperationException(msj, ex)
            End Try


        End Function

    End Class

End Namespace
