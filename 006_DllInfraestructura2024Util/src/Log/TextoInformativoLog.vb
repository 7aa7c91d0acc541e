' Builds one pipe-separated line of text that describes a validation result or error, for use in a
' log. The shared ComponerMensajeParaErrorContent returns an empty string when the error name, the
' file or directory name and the description are all blank. Otherwise it writes a UTC timestamp,
' an identifier with the valid flag, and then each non-blank field in a fixed order. A shared
' Mutex, created on the first call that needs it, serializes this work across threads, and any
' exception while building the text is returned as text instead of thrown.
Imports System.IO
Imports System.Threading
Imports Dll_Infraestructura2024.Util.Fechas

Namespace Log
Public Class TextoInformativoLog

    ''' <summary>
    ''' Unnamed, so it only orders threads within this process.
    ''' </summary>
    Protected Shared campoMutex As Mutex = Nothing

    Public Shared Function ComponerMensajeParaErrorContent(ByVal paramIsValid As Boolean,
                                                           Optional ByVal paramIdentificacionDelProceso As String = Nothing,
                                                           Optional ByVal paramNombreOriginalFicheroDirectorio As String = Nothing,
                                                           Optional ByVal paramNombreDelError As String = Nothing,
                                                           Optional ByVal paramTextoConLaDescripcionDelProblema As String = Nothing) As String

        Dim localTextoConLosMensajesDeError As String = String.Empty

        If String.IsNullOrWhiteSpace(paramNombreDelError) AndAlso String.IsNullOrWhiteSpace(paramNombreOriginalFicheroDirectorio) AndAlso String.IsNullOrWhiteSpace(paramTextoConLaDescripcionDelProblema) Then
            Return localTextoConLosMensajesDeError
        End If
        'Inicializamos solo una vez y en la primera llamada esta a nulo, mutex para gestion de proceso
        If campoMutex Is Nothing Then
            Dim localMutexNuevo As New Mutex()
            ' If two threads arrive together, CompareExchange lets only the first one store its
            ' mutex. The other disposes its own, and both then wait on the stored one.
            If Interlocked.CompareExchange(campoMutex, localMutexNuevo, Nothing) IsNot Nothing Then
                localMutexNuevo.Dispose()
            End If
        End If

        ' The wait is inside Try, so the Finally release runs on the same thread that acquired the
        ' mutex. A formatting failure is reported in the returned text instead of stopping the
        ' caller.
        Try
            campoMutex.WaitOne() 'Nos bloqueamos al comienzo

            Using vSW As New StringWriter()
                Using _Fecha As New Iso8601FechasMasHorasCompleta
                    vSW.Write("|{0,-20}|", _Fecha.FechaCompletaUtcFormatoExtendido)
                End Using

                If Not String.IsNullOrWhiteSpace(paramIdentificacionDelProceso) Then
                    Dim localTextoIdentificadorDelResultado As String
                    ' PadRight never truncates: "Copia" becomes "Copia" plus 15 dots, while a
                    ' 25-character id stays 25 characters long and shifts the later columns.
                    localTextoIdentificadorDelResultado = paramIdentificacionDelProceso.PadRight(20, "."c)
                    ' Convert.ToString of a Boolean gives "True" or "False", left-aligned in five
                    ' characters, so both results take the same width.
                    vSW.Write(" {0,-20} [{1,-5}] |", localTextoIdentificadorDelResultado, Convert.ToString(paramIsValid))
                Else
                    vSW.Write(" {0,-20} [{1,-5}] |", "Is Valid".PadRight(20, "."c), Convert.ToString(paramIsValid))
                End If

                If Not String.IsNullOrWhiteSpace(paramNombreDelError) Then
                    vSW.Write(" {0, -30} |", paramNombreDelError)
                End If

                If Not String.IsNullOrWhiteSpace(paramNombreOriginalFicheroDirectorio) Then
                    vSW.Write(" {0,-40} |", paramNombreOriginalFicheroDirectorio)
                End If

                If Not String.IsNullOrWhiteSpace(paramTextoConLaDescripcionDelProblema) Then
                    vSW.Write(" {0} ", paramTextoConLaDescripcionDelProblema)
                End If

                vSW.Write("")
                vSW.Flush()
                localTextoConLosMensajesDeError = vSW.ToString()
            End Using

        Catch ex As Exception
            'Pues no hacemos nada, no paramos el proceso
            localTextoConLosMensajesDeError = String.Format("Error en [ComponerMensajeParaErrorContent] | {0} | {1} | ", ex.GetType.ToString, ex.Message)
        Finally
            campoMutex.ReleaseMutex() 'Liberamos el proceso
        End Try

        Return localTextoConLosMensajesDeError
    End Function

End Class
End Namespace
