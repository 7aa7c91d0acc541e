Option Explicit On
Option Strict On
Option Infer Off

Imports System.Environment
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Namespace Lanzar
    ''' <summary>
    ''' Clase(utilidades) (sellada) con métodos Shared (de clase) 
    ''' para lanzar la ayuda (manual) de la
    ''' herramienta interactiva: {Windows Powershell}
    ''' {powershell.exe}
    ''' y {powershell_ise.exe}
    ''' y que está alojados la siguiente carpeta:
    ''' {{C:\Windows}}\{WindowsPowerShell}\{v1.0}\
    ''' Si no encuentra el fichero {powershell.exe} 
    ''' dará un mensaje de error y no lanzará la herramienta,
    ''' </summary>
    ''' <remarks> 
    ''' Usamos este método alternativo , donde lanzamos el programa
    ''' con una llamada: {_comandoInternetProcessStartUrl("")}
    ''' < /remarks> 
    Public NotInheritable Class WpfLanzarAydaHerrWindowsPowerShell

#Region "Constructor"

        ''' <summary>
        ''' Clase(utilidades) (sellada) con métodos | Funciones  Shared (de clase)
        ''' para que:
        ''' Lanza la ayuda (manual) de la
        ''' herramienta interactiva: {Windows Powershell}
        ''' {powershell.exe}
        ''' y {powershell_ise.exe}
        ''' y que está alojados la siguiente carpeta:
        ''' {{C:\Windows}}\{WindowsPowerShell}\{v1.0}\
        ''' Si no encuentra el fichero {powershell.exe} 
        ''' dará un mensaje de error y no lanzará el programa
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

#Region "Propiedades públicas"

#End Region

#Region "Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult"

        ''' <summary>
        ''' {Visual Basic} INTENTA Lanzar mediante la Ayuda (manual) de la
        ''' herramienta interactiva: {Windows Powershell}
        ''' {powershell.exe}
        ''' y {powershell_ise.exe}
        ''' y que está alojados la siguiente carpeta:
        ''' {{C:\Windows}}\{WindowsPowerShell}\{v1.0}\
        ''' Si no encuentra el fichero {powershell.exe} 
        ''' dará un mensaje de error y no lanzará el programa,
        ''' para ello usa un {InternetProcessStartUrlCommnad}
        ''' </summary>
        ''' <remarks> 
        ''' Usamos este método alternativo , donde lanzamos el programa
        ''' estableciendo como ejecutable y argumentos
        ''' </remarks>
        ''' <returns {ValidationResult}>
        ''' true si todo va bien
        ''' en caso de Error/uso puede dar un mensaje error
        ''' con el resultado 
        ''' </returns>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
            Try
                ' GetFolderPath(SpecialFolder.System) gives the system folder, not the Windows
                ' folder, so the path built below is
                ' System32\WindowsPowerShell\v1.0\powershell.exe under the Windows folder.
                Dim laRutaAlProgramaCompletoString As String =
                    Environment.GetFolderPath(SpecialFolder.System)

                laRutaAlProgramaCompletoString = Path.Combine _
        (laRutaAlProgramaCompletoString, "WindowsPowerShell")

                laRutaAlProgramaCompletoString = Path.Combine _
        (laRutaAlProgramaCompletoString, "v1.0")

                ' Only powershell.exe is checked and launched here. The ISE executable is never
                ' touched by this method.
                Dim lOficheroPowerShellFI As FileInfo =
                New FileInfo(Path.Combine(laRutaAlProgramaCompletoString, "powershell.exe"))

                ' A missing executable is an expected case. It returns a not-valid result with
                ' nothing launched and nothing logged, and never reaches the Catch.
                If Not lOficheroPowerShellFI.Exists Then
                    Using lStringWriter As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                        lStringWriter.WriteLine _
                        ("Proceso mostrar la herramienta [Windows PowerShell] [powershell.exe].")

                        lStringWriter.WriteLine _
                        ("No encuentro el programa [powershell.exe]  en la carpeta del sistema")

                        lStringWriter.WriteLine _
                        ("La he buscado en el directorio del sistema ")

                        ' The full searched path goes into the message so the user can see exactly
                        ' where the program looked.
                        lStringWriter.WriteLine _
                        ("Buscando el fichero [{0}]", lOficheroPowerShellFI.FullName)

                        lStringWriter.Flush()

                        Return New ValidationResult _
            (False, lStringWriter.ToString())
                    End Using
                End If

                ' Using disposes the command even when the Return inside the block runs.
                Using _comandoInternetProcessStartUrl As Util.Command.InternetProcessStartUrlCommnad = New Util.Command.InternetProcessStartUrlCommnad()

                    Call _comandoInternetProcessStartUrl.Execute _
        (lOficheroPowerShellFI.FullName)

                    ' The result follows what the command reports. ErrorContent
                    ' must not be Nothing, or ToString throws and the Catch turns that into an
                    ' InvalidOperationException.
                    Return New ValidationResult _
                (_comandoInternetProcessStartUrl.ResultadoOperacion.IsValid, _comandoInternetProcessStartUrl.ResultadoOperacion.ErrorContent.ToString())

                End Using

            Catch errorEnElProceso As Exception

                Dim m As String

                Using lwMensaje As New StringWriter()

                    lwMensaje.WriteLine("----")

                    ' "F" is the full date and long time pattern of the current culture, so the
                    ' text depends on the user's regional settings.
                    lwMensaje.WriteLine _
                    ("{0,-16} [{1}]",
                     "Fecha local ", Date.Now.ToString("F"))

                    ' Module, type and method name are taken by reflection, so the message follows
                    ' this method if it is renamed or moved.
                    lwMensaje.WriteLine _
                    ("ERROR {0} > {1} > {2}", _
                     Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                     Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                     Reflection.MethodInfo.GetCurrentMethod().Name
                    )

                    lwMensaje.WriteLine("Error no previsto.")

                    lwMensaje.WriteLine _
                    ("Proceso mostrar la herramienta [Windows PowerShell] [powershell.exe]. ")

                    lwMensaje.WriteLine _
                    ("Problemas al cargar  la herramienta [Windows PowerShell] [powershell.exe]")

                    lwMensaje.WriteLine("Mensaje de error del sistema:")

                    lwMensaje.WriteLine("[{0}]", errorEnElProceso.Message)

                    lwMensaje.WriteLine("/ Eof")

                    lwMensaje.Flush()

                    m = lwMensaje.ToString()

                End Using

                ' The log entry is filed under the module name of this method.
                Using miLog As New Util.Log.LogAplicacion2020(Reflection.MethodInfo. _
                                                              GetCurrentMethod(). _
                                                              Module.Name)

                    miLog.WriteEntryError(m,
                                          "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_02_Ayuda\WpfLanzarAydaHerrWindowsPowerShell.vb")
                End Using

                ' The error is logged first and then raised again. The original exception stays as
                ' InnerException, so callers get InvalidOperationException for unexpected failures
                ' and a ValidationResult only for a missing file.
                Throw New InvalidOperationException(m, errorEnElProceso)

            End Try

        End Function
#End Region

    End Class

End Namespace
