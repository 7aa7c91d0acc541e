Option Explicit On
Option Strict On
Option Infer Off

Imports System.Environment
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Namespace Lanzar
    ''' <summary>
    ''' Clase(utilidades) (sellada) con métodos para 
    ''' mostar el {NotePad.exe} que está alojados la siguiente carpeta:
    ''' {{C:\Windows}}\System32\notepad.exe
    ''' </summary>
    ''' <remarks> 
    ''' < /remarks> 
    Public NotInheritable Class WpfLanzarNotepad

#Region "Constructor"

        ''' <summary>
        ''' Clase(utilidades) (sellada) con métodos Shared (de clase) 
        ''' para que:
        ''' Lanza el {NotePad.exe} que está alojados la siguiente carpeta:
        ''' {{C:\Windows}}\System32\notepad.exe
        ''' </summary>
        ''' <remarks>
        ''' Esta clase usaconstructor privado 
        ''' ya que no admite NINGUNA instancia.
        ''' Sólo contendrá miembros {Shared} y nada más
        ''' Esta clase tampoco implementa la técnica de {Singleton}
        ''' </remarks>
        Private Sub New()

        End Sub

#End Region

#Region "Public Shared Sub TryLanzarNotepad()"

        ''' <summary>
        ''' Lanza el {NotePadSystem.exe} que está alojados la siguiente carpeta:
        ''' {{C:\Windows}}\System32\notepad.exe
        ''' sin especificarle nada para que lo abra ..
        ''' </summary>
        ''' <remarks> 
        ''' Usamos este método alternativo , donde lanzamos el programa
        ''' con {System.Dianostics.Process}
        ''' {{C:\Windows}}\System32\notepad.exe
        ''' < /remarks> 
        ''' <returns {ValidationResult}>
        ''' Todo va bien: {ValidationResult(True)}
        ''' En caso de Error/uso  {ValidationResult (False, MensajeString)}
        '''  nos puede dar un mensaje error
        ''' con el resultado 
        ''' </returns>
        Public Shared Function TryLanzarNotepad() As ValidationResult

            ' Notepad must exist in the system folder, for example ...\System32\notepad.exe,
            ' before anything else is tried.
            Dim lOficheroNotepadFI As FileInfo = New FileInfo _
                    (Path.Combine(GetFolderPath(SpecialFolder.System), "notepad.exe"))

            If Not lOficheroNotepadFI.Exists Then
                Using lwMensaje As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                    lwMensaje.WriteLine _
                    ("No encuentro El fichero [NotePad.exe]")

                    lwMensaje.WriteLine _
                    ("La he buscado en el directorio del sistema ")

                    lwMensaje.WriteLine _
                    ("Buscando el fichero [{0}]", lOficheroNotepadFI.FullName)

                    lwMensaje.Flush()

                    Return New ValidationResult _
                    (False, lwMensaje.ToString())

                End Using

            End If

            ' Notepad is started with no file, so it opens an empty document. Disposing the
            ' Process object only releases the local handle.
            Using Proceso As Process = Process.Start(lOficheroNotepadFI.FullName)
            End Using

            Return New ValidationResult(True, Nothing)

        End Function

#End Region

#Region "Public Shared Function TryLanzarNotepad(ByVal NombreFicheroTextoFI As FileInfo) As ValidationResult"

        ''' <summary>
        ''' Lanza el {NotePadSystem.exe} que está alojados la siguiente carpeta:
        ''' {{C:\Windows}}\System32\notepad.exe
        ''' con un {fichero} {NombreFicheroTextoFI.FullName} ya cargado en:
        ''' {NombreFicheroTextoFI}
        ''' </summary>
        ''' <remarks> 
        ''' Usamos este método alternativo , donde lanzamos el programa
        ''' con {System.Dianostics.Process} estableciendo el paso del {fichero} con:
        ''' {{C:\Windows}}\System32\notepad.exe C:\query_001.txt
        ''' < /remarks> 
        ''' <remarks> 
        ''' </remarks>
        ''' <returns {ValidationResult}>
        ''' Todo va bien: {ValidationResult(True)}
        ''' En caso de Error/uso  {ValidationResult (False, MensajeString)}
        '''  nos puede dar un mensaje error
        ''' con el resultado 
        ''' </returns>
        Public Shared Function TryLanzarNotepad _
            (ByVal NombreFicheroTextoFI As FileInfo) As ValidationResult

            ' This constant is compared against the Exists value below.
            Const ficheroExisteTrue As Boolean = True

            Dim lOficheroNotepadFI As FileInfo = New FileInfo _
                    (Path.Combine(GetFolderPath(SpecialFolder.System), "notepad.exe"))

            If Not lOficheroNotepadFI.Exists Then
                Using lwMensaje As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                    lwMensaje.WriteLine _
                    ("No encuentro El fichero [NotePad.exe]")

                    lwMensaje.WriteLine _
                    ("La he buscado en el directorio del sistema ")

                    lwMensaje.WriteLine _
                    ("Buscando el fichero [{0}]", lOficheroNotepadFI.FullName)

                    lwMensaje.Flush()

                    Return New ValidationResult _
                    (False, lwMensaje.ToString())


                End Using
            End If

            ' The result starts valid, and each check below can only turn it to False. Whether
            ' Notepad gets the file depends solely on this value.
            Dim _validacionTryLanzarNotepad As New ValidationResult(True, Nothing)

            Try

                If NombreFicheroTextoFI Is Nothing Then
                    _validacionTryLanzarNotepad = New ValidationResult _
                    (False, "Problema - Parámetro 'NombreFicheroTextoFI' con valor Nothing")
                Else

                    ' Exists and Length come from FileInfo's cached state, loaded on first access.
                    ' The file must already be written when this runs, or later writes are not
                    ' seen.
                    Dim _ficheroExiste As Boolean = NombreFicheroTextoFI.Exists

                    ' el fichero no existe
                    If _ficheroExiste = False Then

                        Using lwMensaje As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                            lwMensaje.WriteLine _
                            ("El fichero NO existe en el disco")

                            lwMensaje.WriteLine _
                            ("Nombre completo del fichero:")

                            lwMensaje.WriteLine _
                            (" [{0}] ", NombreFicheroTextoFI.FullName)

                            lwMensaje.Flush()

                            _validacionTryLanzarNotepad =
                            New ValidationResult _
                            (False, lwMensaje.ToString())
                        End Using

                    Else
                        ' el fichero existe
                        If _ficheroExiste = ficheroExisteTrue Then
                            ' se supone que existe
                            If NombreFicheroTextoFI.Length = 0 Then
                                ' si está vacío

                                Using lwMensaje As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                                    lwMensaje.WriteLine _
                                    ("El fichero SI existe en el disco pero esta vacío")

                                    lwMensaje.WriteLine _
                                    ("Nombre completo del fichero:")

                                    lwMensaje.WriteLine _
                                    (" [{0}] ", NombreFicheroTextoFI.FullName)

                                    lwMensaje.Flush()

                                    _validacionTryLanzarNotepad =
                                    New ValidationResult _
                                    (False, lwMensaje.ToString())


                                End Using


                            End If

                        End If

                    End If
                End If

                ' This is valid only when the argument is not Nothing, the file exists and it
                ' holds at least one byte.
                If _validacionTryLanzarNotepad.IsValid Then

                    ' Disposing the Process object only releases the local handle. Notepad keeps
                    ' running.
                    Using Proceso As Process = New Process()

                        With Proceso
                            .StartInfo.FileName = lOficheroNotepadFI.FullName
                            .StartInfo.Arguments = NombreFicheroTextoFI.
                                FullName
                            .StartInfo.UseShellExecute = True
                            .StartInfo.CreateNoWindow = True

                            Call .Start()
                        End With

                    End Using

                Else

                    ' Any failed check still opens Notepad, with no file. The caller gets both the
                    ' open window and the not-valid result.
                    Using _comandoInternetProcessStartUrl As Util.Command.InternetProcessStartUrlCommnad = New Util.Command.InternetProcessStartUrlCommnad()

                        Call _comandoInternetProcessStartUrl.Execute _
                        (lOficheroNotepadFI.FullName)
                    End Using
                End If

            Catch ex As Exception

                Using errorStartProcess As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                    errorStartProcess.WriteLine _
                    (
                        "ERROR EN: >" &
                         Reflection.MethodInfo.GetCurrentMethod().Module.Name & ">" &
                         Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & ">" &
                         Reflection.MethodInfo.GetCurrentMethod().Name
                      )

                    errorStartProcess.WriteLine _
                   ("FECHA (UTC)" & "  : " & Date.Now.ToUniversalTime.ToString(CultureInfo.CurrentCulture))

                    errorStartProcess.WriteLine _
                        ("DESCRIPCION " & " : ")

                    errorStartProcess.WriteLine _
                        ("Ni idea ")

                    errorStartProcess.WriteLine _
                        ("MENSAJE DEL SISTEMA " & ": ")

                    errorStartProcess.WriteLine(ex.Message)

                    errorStartProcess.Flush()

                    ' The throw happens inside the Using, so the writer is disposed as the
                    ' exception leaves. No log entry is written here.
                    Throw New InvalidOperationException(errorStartProcess.ToString(), ex)

                End Using
            End Try

            ' The value reflects the file checks, not whether Notepad actually started.
            Return _validacionTryLanzarNotepad

        End Function
#End Region

#Region "Public Shared MostarTextoToNotePad"

        ''' <summary>
        ''' Muestra en el {NotePad.exe} un texto
        ''' {unTexto}
        ''' </summary>
        ''' <param name="unTexto">Texto a mostra</param>
        ''' <remarks></remarks>
        Public Shared Function MostarTextoToNotePad(ByVal unTexto As String) As ValidationResult

            ' Path.GetTempFileName creates a zero-byte file with a unique name in the temp folder
            ' and returns its path.
            Dim miFicheroTempFI As FileInfo = New FileInfo(Path.GetTempFileName())

            Dim _resultadoOperacion As ValidationResult

            Dim _existeElDirectorio As Boolean = False

            ' The flag records whether this method created the folder, so that only then is the
            ' folder removed at the end.
            If Not miFicheroTempFI.Directory.Exists Then
                miFicheroTempFI.Directory.Create()
                _existeElDirectorio = True
            End If

            ' With False the file is overwritten. StreamWriter's default encoding is UTF-8.
            Using sw As New StreamWriter(miFicheroTempFI.FullName, False)
                sw.Write(unTexto)
                sw.Flush()
            End Using

            _resultadoOperacion = WpfLanzarNotepad.TryLanzarNotepad(miFicheroTempFI)

            ' The calling thread spins for three seconds so Notepad can read the file before it is
            ' deleted. If Notepad takes longer, it finds the file gone.
            Dim _duracionFic As Date = Date.Now.AddSeconds(3)

            Do
            Loop While Date.Now < _duracionFic

            ' The temporary file is deleted whatever the result of the launch was.
            miFicheroTempFI.Delete()

            If _existeElDirectorio Then
                ' Delete(False) removes the folder only if it is empty, and throws otherwise.
                miFicheroTempFI.Directory.Delete(False)
            End If

            Return _resultadoOperacion

        End Function
#End Region

    End Class

End Namespace
