Imports System.Environment
Imports Dll_Infraestructura2024.Util.Ensamblado
Imports System.Net.NetworkInformation
Imports System.Windows.Controls

Namespace Lanzar
    ''' <summary>
    ''' Clase(utilidad) (sellada) con métodos Shared (de clase) 
    ''' para informar de un bug por correo electrónico.
    ''' </summary>
    ''' <remarks> 
    ''' < /remarks> 
    Public NotInheritable Class WpfLanzarCorreoInformarDeUnBug

#Region "Constructor"

        ''' <summary>
        ''' Clase(utilidad) (sellada) con métodos shared (estáticos) 
        ''' para informar de un bug por correo electrónico.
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

#Region "Public Shared Sub  InformarDeUnBug()"

        ''' <summary>
        '''  INFORMAR DE UN BUG.
        ''' </summary>
        ''' <remarks> 
        ''' < /remarks> 
        Public Shared Sub InformarDeUnBug()

            ' Only a failure is shown to the user. On success the mail client is left to do the
            ' rest and nothing else appears.
            Dim validacionResult As ValidationResult = MensajeCorreoElectronico()

            If Not validacionResult.IsValid Then

                Dim mensaje As String = CStr(validacionResult.ErrorContent)
                Dim titulo As String = "Problemas en el proceso de informar de un error o sugerencia"

                Call System.Windows.MessageBox.Show _
                                                (mensaje, titulo,
                                                 System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)

            End If

        End Sub

#End Region

#Region "Private Shared Function MensajeCorreoElectronico() As ValidationResult"

        ''' <summary>
        ''' Preparar un mensaje de correo electrónico con el cliente de correo
        ''' por defecto para informar de un Bug en el programa 
        ''' </summary>
        ''' <returns>Un {ValidationResult} válido si todo va bien</returns>
        Private Shared Function MensajeCorreoElectronico() As ValidationResult

            ' This starts as valid with an empty message. Every path through the Try or the Catch
            ' overwrites it.
            Dim resultado As New ValidationResult(True, String.Empty)

            ' Assembly title and version are read before the Try, so a failure in the wrappers
            ' goes to the caller instead of becoming a not-valid result.
            Dim fAssemblyInfo As WrapperClaseAssemblyInfo = New WrapperClaseAssemblyInfo

            Dim appName As String = fAssemblyInfo.AssemblyTitle

            Dim fVe As WrapperEnsambladoGetVersion = New WrapperEnsambladoGetVersion

            Dim appVersion As String = fVe.ToStringVersionDosCifras()

            Try
                'Si no coge el cliente de correo electrónico por defecto, revisad
                'los permisos de la siguiente clave de registro:
                'Equipo\HKEY_LOCAL_MACHINE\Software\Clients\Mail

                ' http://technet.microsoft.com/en-us/library/cc502732.aspx
                ' mailto user[:password]@]host[:port]]
                ' [?Subject=subject][&Body=body][&CC=address][&BCC=address]

                Dim lMailToString As String = "mailto:informes@correo.example"


                ' The subject is "[BUG/Mejora] - ", then the title, two spaces and the version
                ' text.
                Dim lSubject As String = String.Format("[BUG/Mejora] - {0}  {1}", appName, appVersion)
                ' The two line breaks after the prompt leave the cursor below it for the user's
                ' text.
                Dim lBody As String = "Escribe aquí cual es el problema o la sugerencia" &
                        Environment.NewLine &
                        Environment.NewLine

                Dim mailToFinalString As String = String.Empty

                ' Subject and body are escaped before they go into the mailto query.
                mailToFinalString =
                    String.Format("{0}?subject={1}&body={2}", lMailToString,
                                  System.Uri.EscapeDataString(lSubject), System.Uri.EscapeDataString(lBody))


                ' Connectivity is checked first, and the mail client is opened only when the
                ' connection is reported as available.
                Using laConexionInternetGalvarel2023 As Util.Net.ConexionInternetGalvarel2023 = Util.Net.ConexionInternetGalvarel2023.CreateNew()

                    laConexionInternetGalvarel2023.ExecuteTrabajo()
                    resultado = laConexionInternetGalvarel2023.ResultadoOperacion
                    If laConexionInternetGalvarel2023.IsAvailable Then

                        Using _comandoInternetProcessStartUrl = New Util.Command.InternetProcessStartUrlCommnad()

                            Call _comandoInternetProcessStartUrl.Execute _
                                (mailToFinalString)

                            ' Once the command has run, the result follows the command's and
                            ' carries its ErrorContent as text.
                            resultado = New ValidationResult _
                                        (_comandoInternetProcessStartUrl.ResultadoOperacion.IsValid, _comandoInternetProcessStartUrl.ResultadoOperacion.ErrorContent.ToString())

                        End Using

                    Else

                        resultado = New ValidationResult _
                            (False, "Problema - No hay conexión con Internet. No se puede mandar un mensaje")
                    End If
                End Using

            Catch ex As Exception
                ' Error

                resultado = New ValidationResult _
                    (False, ex.Message)

            End Try

            ' Any exception inside the Try ends up here as a not-valid result holding only
            ' ex.Message. InformarDeUnBug then shows it, and nothing is thrown.
            Return resultado

        End Function
#End Region


    End Class

End Namespace
