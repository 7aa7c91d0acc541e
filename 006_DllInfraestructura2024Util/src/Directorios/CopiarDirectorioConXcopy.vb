Option Strict On
Option Explicit On
Imports System.IO

Namespace Directorios
    Public Class CopiarDirectorioConXcopy

        Private WithEvents MyProceso As Process
        Private ReadOnly bloqueoSalida As New Object()
        Public Property ValorSalidaInformacionDelPorceso As String

        Public Sub CopyDirectory(ByVal paramDirectorioOriginalDI As DirectoryInfo,
                                 ByVal paramDirectorioDestinoDI As DirectoryInfo,
                                 ByVal paramFormaDeHacerlaCopiaE As CopiarDirectorioGALVAREL.FormaDeHacerlaCopiaE)

            'Xcopy C:\MyDirectory C:\MyDirectory2 /Y /I /E
            'Xcopy C:\MyDirectory2 C:\MyDirectory3 /T
            'Xcopy C:\MyDirectory3 C:\MyDirectory4 /D
            '
            'The Windows Shell has to confirm your copy. Essentially, asking you if you're sure you want to do this before all changes start. The XCOPY option is a lot more terse. It can be summed up as asking you "Are you sure?", "Sure.", and then proceeding with the copy.
            'Hence, in summary:
            'The xcopy source destination /y/e/s/h/r command being the most commonly used.
            '/i is implicitly handled with the /e option.
            '/d can be used to copy only new files.
            '/h can be used to copy hidden file attribute.
            '/r can be used to copy read-only files attribute.
            'XCOPY 
            '   [Source] 
            '   [Destination] 
            '   [/D[:m-d-y]]
            '   [/P]
            '   [/S [/E]] 
            '   [/V] 
            '   [/W] 
            '   [/C] 
            '   [/I] 
            '   [/Q] 
            '   [/F] 
            '   [/L] 
            '   [/G] 
            '   [/H] 
            '   [/R] 
            '   [/T] 
            '   [/U] 
            '   [/K] 
            '   [/N] 
            '   [/O] 
            '   [/X] 
            '   [/Y] 
            '   [/-Y] 
            '   [/Z] 
            '   [/EXCLUDE:file1[+file2][+file3]...]

            '	Source [Drive:][Path][FileName] 
            '       Specifies the file(s) to copy.

            '   Destination [Drive:][Path][FileName] 
            '       Specifies the location and/or name of new files.

            '   /D[:mm-dd-yyyy] Copies files that were changed on or after the specified date. 
            '       If no date is given, copies only those files whose source time is newer than the destination time.

            '   /P Prompts you before creating each destination file.

            '	/S Copies folders and subfolders except folders empty.
            '       except empty directories.

            '	/S /E Same as S, but also includes empty directories.

            '	/E Copies folders and subfolders including empty folders.

            '	/V Verifies the files. The new file is compared to the original file to make sure that they are identical.

            '	/W Prompts you to press any key before starting to copy files.

            '	/C Flags. 
            '       Continues copying, even if errors occur.

            '	/I If you are unsure if the destination is a file or a directory, use this to specify that the destination is a directory. 
            '       This property means that files will be copied to that directory without a prompt.

            '	/Q Turns off the prompt and ensures that no question are asked.

            '	/F Displays the full path of source and destination files as they are copied.

            '	/L No files are copied but targeted for copying are displayed. Can be used as a test.

            '	/G Allow the copy of encrypted files to destinations that do not support encryption. 
            '       Note: Files copied enter an encrypted state in their destination location.

            '	/H Also copies hidden and system files.

            '	/R Overwrite files even if they are read only.

            '	/T Creates the target directory structure, but does not copy any file. 
            '       Doesn't include empty directories or subdirectories. 
            '       To include empty directories use option /T /E . 
            '       To include empty directories and subdirectories, use option /E

            '	/U Only copies files that already exist in the destination.

            If paramDirectorioDestinoDI.Exists = True Then
                Using myStringWrintger As New StringWriter()
                    myStringWrintger.WriteLine()
                    myStringWrintger.WriteLine(" Proceso de copia de un directorio (con Xcopy)")
                    myStringWrintger.WriteLine(" Ejecutado el [{0:D} a las {0:T} ]", DateTime.Now)
                    myStringWrintger.WriteLine(" Regla de negocio: No se sobrescribe ningún fichero")
                    myStringWrintger.WriteLine(" El directorio de salida ya existe")
                    myStringWrintger.WriteLine(" Directorio de salida :[{0}]", paramDirectorioDestinoDI.FullName)
                    myStringWrintger.WriteLine(" El proceso de copia se detiene")
                    myStringWrintger.WriteLine(" Para ejecutar este proceso, el directorio de salida debe eliminarse previamente")
                    myStringWrintger.WriteLine(" Bien mediante código o bien con el sistema operativo ")
                    myStringWrintger.WriteLine()
                    myStringWrintger.Flush()
                    ValorSalidaInformacionDelPorceso &= myStringWrintger.ToString()
                End Using
            Else
                Try
                    Dim argumentosProcesoXcopy As String =
                        String.Format("{0}{1}{0} {0}{2}{0} /i/e/s/h/r",
                                      Chr(34),
                                      paramDirectorioOriginalDI.FullName,
                                      paramDirectorioDestinoDI.FullName)
                    Using myStringWrintger As New StringWriter()
                        myStringWrintger.WriteLine()
                        myStringWrintger.WriteLine(" Proceso de copia de un directorio (con Xcopy)")
                        myStringWrintger.WriteLine(" Ejecutado el [{0:D} a las {0:T} ]", DateTime.Now)
                        myStringWrintger.WriteLine(" XCopy {0}", argumentosProcesoXcopy)
                        myStringWrintger.WriteLine(" El proceso de copia se inicia")
                        myStringWrintger.WriteLine()
                        myStringWrintger.Flush()
                        ValorSalidaInformacionDelPorceso &= myStringWrintger.ToString()
                    End Using
                    MyProceso = New Process()
                    Using MyProceso
                        MyProceso.EnableRaisingEvents = True
                        Dim startInfo As ProcessStartInfo = New ProcessStartInfo
                        startInfo.FileName = "xcopy"
                        'Argumentos Xcopy
                        startInfo.Arguments = argumentosProcesoXcopy
                        startInfo.RedirectStandardOutput = True
                        startInfo.UseShellExecute = False
                        startInfo.RedirectStandardError = True
                        startInfo.CreateNoWindow = True
                        MyProceso.StartInfo = startInfo
                        MyProceso.Start()
                        SyncLock bloqueoSalida
                            ValorSalidaInformacionDelPorceso &= System.Environment.NewLine
                        End SyncLock

                        MyProceso.BeginErrorReadLine()

                        Dim salidaEstandar As String = MyProceso.StandardOutput.ReadToEnd()
                        SyncLock bloqueoSalida
                            ValorSalidaInformacionDelPorceso &= salidaEstandar
                        End SyncLock
                        MyProceso.WaitForExit()
                    End Using
                Catch ex As Exception
                    SyncLock bloqueoSalida
                        ValorSalidaInformacionDelPorceso &= ex.Message
                        ValorSalidaInformacionDelPorceso &= Environment.NewLine
                    End SyncLock
                End Try
            End If
        End Sub

        Private Sub Proceso_Exited(sender As Object, e As EventArgs) Handles MyProceso.Exited
            Using myStringWrintger As New StringWriter()
                myStringWrintger.WriteLine()
                myStringWrintger.WriteLine("***Proceso_Exited**********************************")

                myStringWrintger.WriteLine("Exit time:   [{0}", MyProceso.ExitTime)
                myStringWrintger.WriteLine("Exit code:   [{0}", MyProceso.ExitCode)
                myStringWrintger.WriteLine("Elapsed time:[{0}", Math.Round((MyProceso.ExitTime - MyProceso.StartTime).TotalMilliseconds))

                myStringWrintger.WriteLine("Process ID:  [{0}", MyProceso.Id)
                myStringWrintger.Flush()
                SyncLock bloqueoSalida
                    ValorSalidaInformacionDelPorceso &= myStringWrintger.ToString()
                End SyncLock
            End Using
        End Sub

        Private Sub Proceso_ErrorDataReceived(sender As Object, e As DataReceivedEventArgs) Handles MyProceso.ErrorDataReceived
            Using myStringWrintger As New StringWriter()
                myStringWrintger.WriteLine()
                myStringWrintger.WriteLine("**ErrorDataReceived*************************")
                myStringWrintger.WriteLine(e.Data)

                If MyProceso.HasExited Then
                    myStringWrintger.WriteLine("Exit time:   [{0}", MyProceso.ExitTime)
                    myStringWrintger.WriteLine("Exit code:   [{0}", MyProceso.ExitCode)
                    myStringWrintger.WriteLine("Elapsed time:[{0}", Math.Round((MyProceso.ExitTime - MyProceso.StartTime).TotalMilliseconds))
                End If

                myStringWrintger.WriteLine("Process ID:  [{0}", MyProceso.Id)
                myStringWrintger.Flush()
                SyncLock bloqueoSalida
                    ValorSalidaInformacionDelPorceso &= myStringWrintger.ToString()
                End SyncLock
            End Using
        End Sub
    End Class
End Namespace
