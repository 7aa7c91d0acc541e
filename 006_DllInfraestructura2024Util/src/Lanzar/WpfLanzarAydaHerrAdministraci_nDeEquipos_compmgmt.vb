Imports System.IO
Imports System.Globalization
Imports System.Windows.Controls

Imports Dll_Infraestructura2024.Util.Command
Imports Dll_Infraestructura2024.Util.Log


Namespace Lanzar


    ''' <summary>
    ''' Lanzar la ayuda o la herramienta de Windows [Administración de equipos]
    ''' </summary>
    Public NotInheritable Class WpfLanzarAydaHerrAdministraciónDeEquipos

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inhibir el constructor
        ''' </summary>
        Private Sub New()
        End Sub

#End Region


        ''' <summary>
        ''' Muestra la herramienta de Windows [Administración de equipos]
        ''' </summary>
        ''' <returns>ValidationResult</returns>
        Public Shared Function TryLanzarAyudaHerramienta() As System.Windows.Controls.ValidationResult
            Try
                ' PASO 1
                ' Protección programador errónea
                ' NO PUEDE FALLAR siempre
                ' ( Si el sistema no se ha corrompido esta BIEN )
                Dim fileToFindFI As System.IO.FileInfo

                ' The path is built from the Windows system folder, so it follows the drive where
                ' Windows is installed.
                fileToFindFI = New System.IO.FileInfo(System.IO.Path.Combine(
                    Environment.GetFolderPath(Environment.SpecialFolder.System),
                    "compmgmt.msc")
                    )

                ' No es necesario tratamiento de error ¡Siempre debe estar ahi, es del sistema!

                If Not fileToFindFI.Exists Then
                    ' A missing file is reported as a failed ValidationResult, not thrown and not
                    ' logged.
                    Using writer As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                        writer.WriteLine(
                            "Proceso mostrar la herramienta [Administración de equipos] [compmgmt.msc].")
                        writer.WriteLine(
                            "No encuentro el programa [diskmgmt.msc] en la carpeta del sistema")
                        writer.WriteLine(
                            "La he buscado en el directorio del sistema ")
                        writer.WriteLine(
                            "Buscando el fichero [{0}]", fileToFindFI.FullName)
                        writer.Flush()

                        Return New ValidationResult(False, writer.ToString())
                    End Using
                End If

                ' PASO 2
                ' Ejecutamos el programa
                ' No deberia dar error si esta bien confeccionado el programa
                Using lanzaWindowsNET As InternetProcessStartUrlCommnad = New InternetProcessStartUrlCommnad
                    lanzaWindowsNET.Execute(fileToFindFI.FullName)

                    ' Valid follows the command's result. The message is the text of ErrorContent.
                    Return New ValidationResult(lanzaWindowsNET.ResultadoOperacion.IsValid, lanzaWindowsNET.ResultadoOperacion.ErrorContent.ToString())
                End Using


            Catch ex As Exception
                Dim mensajeErrorString As String

                ' Any exception is logged and then rethrown as InvalidOperationException with the
                ' original as inner exception. Callers only receive a ValidationResult from the
                ' two paths above.
                Using writer As StringWriter = New StringWriter()
                    writer.WriteLine("----")
                    writer.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                    writer.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                     Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                     Reflection.MethodBase.GetCurrentMethod().Name)
                    writer.WriteLine("Error no previsto.")
                    writer.WriteLine("Proceso mostrar la herramienta [Administración de equipos] [compmgmt.msc]. ")
                    writer.WriteLine("Problemas al cargar el programa que muestra la version de Windows [diskmgmt.msc]")
                    writer.WriteLine("Mensaje de error del sistema:")
                    writer.WriteLine("[{0}]", ex.Message)
                    writer.WriteLine("/ Eof")
                    writer.Flush()

                    mensajeErrorString = writer.ToString()
                End Using


                ' The log entry is written before the throw, so it exists even if the caller
                ' catches the exception.
                Using logAplicacionErrores As New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    logAplicacionErrores.WriteEntryError(mensajeErrorString)
                End Using

                Throw New InvalidOperationException(mensajeErrorString, ex)
            End Try
        End Function

    End Class

End Namespace
