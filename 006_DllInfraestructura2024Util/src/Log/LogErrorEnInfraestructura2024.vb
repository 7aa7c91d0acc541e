' Writes an error text to a fixed log file under the user's local application data folder. It then
' copies that file's path to the clipboard when possible and shows a modal error box naming the
' path. The log writer is disposed before the clipboard and dialog steps run.
Imports System.IO
Imports System.Windows

Namespace Log

    Public Class LogErrorEnInfraestructura2024

        ''' <summary>
        ''' The protected constructor stops outside code from creating instances, so callers use the
        ''' shared method directly.
        ''' </summary>
        Protected Sub New()
        End Sub
        Public Shared Sub WriteError(ByVal paramTextoDelError As String)
            Try
                ' SpecialFolderOption.Create makes the base folder if it does not already exist.
                Dim applicationData As String =
                    Environment.GetFolderPath(
                        Environment.SpecialFolder.LocalApplicationData,
                        Environment.SpecialFolderOption.Create)

                Dim folderPath = System.IO.Path.Combine(applicationData, "landavel32")
                folderPath = System.IO.Path.Combine(folderPath, "ErroresEnInfraestructura")
                Dim FICH_GESTOR_LOG = "LandavelLog"
                ' Resolves to
                ' LocalApplicationData\landavel32\ErroresEnInfraestructura\ErroresEnInfraestructura.LandavelLog.
                Dim filePath = System.IO.Path.Combine(folderPath, "ErroresEnInfraestructura" & "." & FICH_GESTOR_LOG)

                Dim Ficher As New FileInfo(filePath)
                Using L As New LogAplicacion2020(Ficher)
                    L.WriteEntryError(paramTextoDelError, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_40_UtilLog\LogErrorEnInfraestructura2024.vb")
                End Using

                ' Clipboard errors are swallowed, so the dialog still appears when the thread is
                ' not STA or the clipboard is held by another process.
                Try
                    Clipboard.SetText(filePath, TextDataFormat.Text)
                Catch exHilo As System.Threading.ThreadStateException
                Catch exPortapapeles As Runtime.InteropServices.ExternalException
                End Try
                Dim STS_Texto = ""
                Using SS As New System.IO.StringWriter
                    SS.WriteLine()
                    SS.WriteLine("Ha ocurrido un error en una.")
                    SS.WriteLine("clase de infraestructura (2024).")
                    SS.WriteLine("Se ha copiado en el portapapeles el nombre de fichero.")
                    SS.WriteLine("Se ha grabado un log con el problema.")
                    SS.WriteLine("[{0}]", filePath)
                    SS.WriteLine("/Eof")
                    SS.WriteLine()
                    SS.Flush()
                    STS_Texto = SS.ToString
                End Using

                Dim STS_Caption = "Error"
                Dim btMessageBoxButton = MessageBoxButton.OK
                Dim icImage = MessageBoxImage.Error
                Dim dfStandar = MessageBoxResult.OK
                ' DefaultDesktopOnly shows the box on the default desktop without an owner window.
                Dim mOpciones = MessageBoxOptions.DefaultDesktopOnly
                Dim msgboxres = MessageBox.Show(
                    STS_Texto, STS_Caption, btMessageBoxButton,
                    icImage, dfStandar, mOpciones)
            Catch ex As Exception
                ' Throw without an argument rethrows with the original stack trace; a failure at
                ' any step skips every later step.
                Throw
            End Try
        End Sub

    End Class

End Namespace
