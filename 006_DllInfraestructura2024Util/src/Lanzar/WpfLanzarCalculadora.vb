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
    ''' Lanzar la calculadora del sistema:
    ''' {calc.exe}
    ''' que está alojados la siguiente carpeta:
    ''' {{C:\Windows}}\System32\calc.exe
    ''' si no la encuentra, no la podrá lanzar,.
    ''' </summary>
    ''' <remarks> 
    ''' Usamos este método alternativo , donde lanzamos el programa
    ''' con {InternetProcessStartUrlCommnad}
    ''' < /remarks> 
    Public NotInheritable Class WpfLanzarCalculadora

#Region "Constructor"

        ''' <summary>
        ''' Clase(utilidades) (sellada) con métodos Shared (de clase) 
        ''' para que:
        ''' Lanza la calculadora del sistema:
        ''' {calc.exe}
        ''' que está alojados la siguiente carpeta:
        ''' {{C:\Windows}}\System32\calc.exe
        ''' si no la encuentra, no la podrá lanzar..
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

#Region "Public Shared Function TryLanzarCalculadora() As ValidationResult"

        ''' <summary>
        ''' Lanza la calculadora del sistema:
        ''' {calc.exe}
        ''' que está alojados la siguiente carpeta:
        ''' {{C:\Windows}}\System32\calc.exe
        ''' si no la encuentra, no la podrá lanzar..
        ''' </summary>
        ''' <remarks> 
        ''' Usamos:  _comandoInternetProcessStartUrl
        ''' < /remarks> 
        ''' <returns {ValidationResult}>
        ''' Todo va bien: {ValidationResult(True)}
        ''' En caso de Error/uso  {ValidationResult (False, MensajeString)}
        '''  nos puede dar un mensaje error
        ''' con el resultado 
        ''' </returns>
        Public Shared Function TryLanzarCalculadora() As ValidationResult

            ' The path is the system folder plus calc.exe, for example ...\System32\calc.exe.
            Dim lOficheroCalculadoraFI As FileInfo =
                New FileInfo(Path.Combine(Environment.GetFolderPath(SpecialFolder.System), "calc.exe"))

            ' This check runs before the Try. A missing file returns a not-valid result and never
            ' produces an exception.
            If Not lOficheroCalculadoraFI.Exists Then
                Using lwMensaje As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                    lwMensaje.WriteLine _
                    ("No encuentro la calculadora del sistema")

                    lwMensaje.WriteLine _
                    ("La he buscado en el directorio del sistema ")

                    lwMensaje.WriteLine _
                    ("Buscando el fichero [{0}]", lOficheroCalculadoraFI.FullName)
                    lwMensaje.Flush()

                    Return New ValidationResult _
                    (False, lwMensaje.ToString())
                End Using
            End If

            ' Unlike the PowerShell launcher, this Catch writes no log entry. The failure only
            ' reaches the caller as an exception.
            Try

                Using _comandoInternetProcessStartUrl As Util.Command.InternetProcessStartUrlCommnad = New Util.Command.InternetProcessStartUrlCommnad()

                    Call _comandoInternetProcessStartUrl.Execute _
                    (lOficheroCalculadoraFI.FullName)

                    ' The result follows what the command recorded. ErrorContent must not be
                    ' Nothing, or ToString throws inside the Try and is wrapped below.
                    Return New ValidationResult _
                    (_comandoInternetProcessStartUrl.ResultadoOperacion.IsValid, _comandoInternetProcessStartUrl.ResultadoOperacion.ErrorContent.ToString())

                End Using

            Catch errorEnElProceso As Exception

                Dim m As String

                Using lwMensaje As New StringWriter()

                    lwMensaje.WriteLine("----")

                    ' "F" formats with the current culture's full date and time pattern.
                    lwMensaje.WriteLine _
                    ("{0,-16} [{1}]",
                     "Fecha local ", Date.Now.ToString("F"))

                    lwMensaje.WriteLine _
                    ("ERROR {0} > {1} > {2}",
                     Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                     Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                     Reflection.MethodInfo.GetCurrentMethod().Name
                    )

                    lwMensaje.WriteLine _
                    ("Problemas al cargar la calculadora del sistema ")

                    lwMensaje.WriteLine("Error no previsto.")
                    lwMensaje.WriteLine("Mensaje de error del sistema:")
                    lwMensaje.WriteLine("[{0}]", errorEnElProceso.Message)

                    lwMensaje.WriteLine("/ Eof")

                    lwMensaje.Flush()

                    m = lwMensaje.ToString()

                End Using

                ' The original exception is kept as InnerException for the caller.
                Throw New InvalidOperationException(m, errorEnElProceso)

            End Try

        End Function


#End Region


    End Class

End Namespace
