' Starts the Disk Management console for a WPF caller and reports the outcome as a
' ValidationResult. The single shared method passes three gates in order. First the process must
' pass the local-administrator check. Then diskmgmt.msc must exist in the system folder. Only then
' is its full path handed to InternetProcessStartUrlCommnad. Expected failures come back as a
' False result carrying a multi-line text, while any exception is logged and rethrown as
' InvalidOperationException.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Command
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Ext
Imports Dll_Infraestructura2024.Util.Net

Namespace Lanzar
    ''' <summary>
    ''' Arranca el proceso de mostrar la herramienta [Administrador de discos]
    ''' </summary>
    Public NotInheritable Class WpfLanzarAydaHerrAdministradorDeDiscos
        ''' <summary>
        ''' The private constructor stops callers from creating instances, so the class is used only
        ''' through its shared method.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' proceso mostrar la herramienta de  [Administrador de discos] [diskmgmt.msc]
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
            ' The Try also covers the admin check and the file lookup, so an exception from either
            ' is logged and wrapped like a launch failure.
            Try
                ' Miramos si somos ADMINISTRADOR
                ' /////////////////////////////////////////////////////////////
                Dim lnResult As Boolean = IsAdministrador.IsRunningAsLocalAdmin()
                ' When the check fails nothing is launched. The user sees an error box, and the
                ' same text is returned with IsValid set to False.
                If (lnResult = False) Then
                    Dim lcMsj As String
                    ' error.
                    Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                        ' The empty first line makes the message open with a line break.
                        lwError.WriteLine()
                        lwError.WriteLine($"Proceso mostrar la herramienta de  [Administrador de discos] [diskmgmt.msc]")
                        lwError.WriteLine($"Este proceso necesita permisos de ADMINISTRADOR para ejecutarse")
                        lwError.WriteLine($"Como eres un USUARIO LOCAL, el proceso no se ejecuta ")
                        lwError.WriteLine($"/Eof")
                        lwError.Flush()
                        lcMsj = lwError.ToString()
                    End Using
                    ' Mostramos el MsgBox de Error
                    Dim lcCaption = "Error"
                    ' MessageBox.Show is modal and blocks until OK is pressed, so the method does
                    ' not return before then.
                    MessageBox.Show(lcMsj, lcCaption, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
                    Return New ValidationResult(False, lcMsj)
                End If
                ' /////////////////////////////////////////////////////////////

                Dim lcRutaSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
                ' With a system folder of C:\Windows\System32, for example, this yields
                ' C:\Windows\System32\diskmgmt.msc.
                Dim lcFileToLaunch As String = Path.Combine(lcRutaSystem, "diskmgmt.msc")
                Dim lofile = New FileInfo(lcFileToLaunch)
                ' Exists is False when the file is absent or cannot be checked. Unlike the admin
                ' case, this failure is returned without showing a message box.
                If lofile.Exists = False Then
                    'Mostremos el mensaje de la capa 
                    ' ///////////////////////////////////////////////////////////////////////////
                    Using lwError As New StringWriter(CultureInfo.CurrentCulture)
                        lwError.WriteLine($"Proceso mostrar la herramienta de  [Administrador de discos] [diskmgmt.msc]")
                        lwError.WriteLine($"No encuentro el programa [diskmgmt.msc] en la carpeta del sistema")
                        lwError.WriteLine($"La he buscado en el directorio del sistema ")
                        ' Composite formatting puts the probed full path into {0}, using the
                        ' writer's current-culture provider.
                        lwError.WriteLine("Buscando el fichero [{0}]", lofile.FullName)
                        lwError.Flush()
                        Return New ValidationResult(False, lwError.ToString())
                    End Using
                End If
                '/////////////////////////////////////////////////////////////////////////

                Using oCommand = New InternetProcessStartUrlCommnad()
                    ' The cast reaches Execute on the DelegateCommand base with the full path as
                    ' parameter. The outcome is read back from ResultadoOperacion rather than from
                    ' the call.
                    DirectCast(oCommand, DelegateCommand).Execute(lofile.FullName)
                    ' If ErrorContent were Nothing, ToString would throw and the Catch below would
                    ' handle it as an unexpected error.
                    Return New ValidationResult(oCommand.ResultadoOperacion.IsValid, oCommand.ResultadoOperacion.ErrorContent.ToString())
                End Using
            Catch ex As Exception
                Dim msj As String
                Using loException As New StringWriter
                    ' Mostramos el mensaje de la capa 
                    '///////////////////////////////////////////////////////////////////////////
                    loException.WriteLine($"----")
                    ' The -16 alignment left-justifies the 12-character label "Fecha local " with
                    ' four trailing spaces. F gives the full date and long time in the current
                    ' culture.
                    loException.WriteLine($"{"Fecha local ",-16} [{Date.Now.ToString("F")}]")
                    ' Inside this method GetCurrentMethod is TryLanzarAyudaHerramienta, so the
                    ' line reads module file name > class > method.
                    loException.WriteLine($"ERROR {MethodBase.GetCurrentMethod().Module.Name} > {MethodBase.GetCurrentMethod().DeclaringType.Name} > {MethodBase.GetCurrentMethod().Name}")
                    loException.WriteLine($"Error no previsto.")
                    loException.WriteLine($"Proceso mostrar la herramienta de [Administrador de discos] [diskmgmt.msc] ")
                    loException.WriteLine($"Mensaje de error del sistema:")
                    loException.WriteLine("[{0}]", ex.Message)
                    loException.WriteLine("/ Eof")
                    loException.Flush()

                    msj = loException.ToString
                End Using
                ' Escribimos en el Log 
                Using mylog As New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                    ' The text is logged before rethrowing, so it is recorded even if the caller
                    ' later swallows the exception.
                    mylog.WriteEntryError(msj)
                End Using

                ' The original exception stays reachable as InnerException. Unexpected failures
                ' never come back as a False ValidationResult, so callers must catch this.
                Throw New InvalidOperationException(msj, ex)
            End Try
        End Function

    End Class

End Namespace
