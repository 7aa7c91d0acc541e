' Sends the stored text to the default mail program by building a mailto URI and handing it to
' InternetProcessStartUrlCommnad. SendMensajeCorreoEToGestorCorreos does nothing for blank text.
' Otherwise it adds a timestamped subject, passes the body through ConvertEntidades and
' percent-escapes both. Errors show in a message box and are not thrown to the caller. Dispose
' only marks the instance and clears the text.
Imports System.Windows
Imports Dll_Infraestructura2024.Util.Command
Imports Dll_Infraestructura2024.Util.Converter

Namespace Lanzar
''' <summary> Envía un texto al gestor de correo por defecto </summary>
Public NotInheritable Class WpfSendCorreo
    Implements IDisposable
    ''' <summary> Texto que se mandara por correo. (Propiedad Get-set) </summary>
    Public Property TextoQueSeEnviaPorCorreo As String
    ''' <summary> Constructor Por Defecto </summary>
    Public Sub New()
        ' Starting with an empty string means a send made before the text is set returns without
        ' opening anything.
        Me.TextoQueSeEnviaPorCorreo = String.Empty
    End Sub
    ''' <summary> MÉTODO FACTORY -- Contructor Nuevo </summary>
    ''' <returns>SendCorreo</returns>
    Public Shared Function CreateNew() As WpfSendCorreo
        ' Same as New(); the text stays empty until assigned.
        Return New WpfSendCorreo()
    End Function
    ''' <summary> MÉTODO FACTORY -- Constructo con Argumento </summary>
    ''' <param name="paramTextoQueSeEnviaPorCorreo">paramTextoQueSeEnviaPorCorreo </param>
    ''' <returns>SendCorreo</returns>
    Public Shared Function Create(paramTextoQueSeEnviaPorCorreo As String) As WpfSendCorreo
        Dim sendCorreo = New WpfSendCorreo()
        sendCorreo.TextoQueSeEnviaPorCorreo = paramTextoQueSeEnviaPorCorreo
        '
        Return sendCorreo
    End Function
    ''' <summary> Constructor con Argumento </summary>
    ''' <param name="paramTextoQueSeEnviaPorCorreo">paramTextoQueSeEnviaPorCorreo </param>
    Public Sub New(paramTextoQueSeEnviaPorCorreo As String)
        Me.TextoQueSeEnviaPorCorreo = String.Empty
        '
        Me.TextoQueSeEnviaPorCorreo = paramTextoQueSeEnviaPorCorreo
    End Sub

    ''' <summary>Send Mensaje Correo To Gestor Correos </summary>
    Public Sub SendMensajeCorreoEToGestorCorreos()
        '
        Try
            ' Null, empty or whitespace-only text ends the call silently: no mail program opens
            ' and no message is shown.
            If String.IsNullOrWhiteSpace(Me.TextoQueSeEnviaPorCorreo) Then
                Return
            End If
            '
            Dim mailtoTo As String = "mailto:falta@falta.falta"
            Dim ahora As DateTime = DateTime.Now
            ' Fixed-width fields keep the subject uniform; for example a time of 9:05:03 is
            ' written as 09:05:03.
            Dim subject As String = String.Format("Texto enviado a las: {0,4:0000}/{1,2:00}/{2,2:00} {3,2:00}:{4,2:00}:{5,2:00} ",
                                                 ahora.Year,
                                                 ahora.Month,
                                                 ahora.Day,
                                                 ahora.Hour,
                                                 ahora.Minute,
                                                 ahora.Second)
            '

            Dim textoConvertido As String = Me.TextoQueSeEnviaPorCorreo

            ' The body goes through CaracterToEntidad with EConvertir.SoloAngulitos and
            ' EEntidades.Xml before it is placed in the URI.
            textoConvertido = ConvertEntidades.CaracterToEntidad(textoConvertido,
                                                                 EConvertir.SoloAngulitos,
                                                                 EEntidades.Xml)

            ' EscapeDataString percent-encodes subject and body so spaces, ampersands, question
            ' marks and line breaks cannot break the query; a space becomes %20 and an ampersand
            ' %26.
            Dim mailtoFinal As String = String.Empty
            ' Construccion del correo
            mailtoFinal = String.Format("{0}?subject={1}&body={2}",
                                        mailtoTo,
                                        Uri.EscapeDataString(subject),
                                        Uri.EscapeDataString(textoConvertido))
            '
            Using vuelcaCorreo As New InternetProcessStartUrlCommnad()
                ' The finished URI goes to the command, which starts it as a process so the system
                ' opens its registered mail handler.
                vuelcaCorreo.Execute(mailtoFinal)
            End Using

        Catch ex As Exception
            ' Any failure, during conversion or launch alike, is reported to the user in an
            ' informational OK box instead of propagating.
            Dim msgCaption As String = "Error al enviar un correo electrónico"
            Dim msgBoxText As String = ex.Message
            Dim msgBoxButton As MessageBoxButton = MessageBoxButton.OK
            Dim msgBoxImage As MessageBoxImage = MessageBoxImage.Information
            Dim msgBoxDefaultResult As MessageBoxResult = MessageBoxResult.OK
            Dim msgBoxOption As MessageBoxOptions = MessageBoxOptions.None
            '
            Dim result As MessageBoxResult = MessageBox.Show(msgBoxText,
                                                             msgCaption,
                                                             msgBoxButton,
                                                             msgBoxImage,
                                                             msgBoxDefaultResult,
                                                             msgBoxOption)
        End Try
        '
    End Sub

#Region " IDisposable Support "

    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
    ''' <summary> Dispose </summary>
    ''' <param name="paramQuienMeLLama">paramQuienMeLLama</param>
    Public Sub Dispose(paramQuienMeLLama As Boolean)
        ' The flag makes repeated Dispose calls harmless; only the first one clears the text.
        If Not Me.campoDisposedValue Then
            '
            Me.campoDisposedValue = True
            ' Both True and False reach the same cleanup, since nothing extra is released for an
            ' explicit call.
            If paramQuienMeLLama Then
                ' libero otros recursos gestionados explícitamente

            End If
            '
            ' Liberar recursos se haga o no una llamada explícita
            Me.TextoQueSeEnviaPorCorreo = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Calls Dispose(True) and then GC.SuppressFinalize, the standard IDisposable pattern.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' no cambie este código. Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean) arriba.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
