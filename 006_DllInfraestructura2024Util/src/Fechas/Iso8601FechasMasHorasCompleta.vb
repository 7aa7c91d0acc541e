' Formats a DateTime as an ISO 8601 date and time to whole seconds, in extended form (with dashes
' and colons) or basic form (without), optionally with a Z suffix. Each parameterless overload
' reads the clock (Now for local, UtcNow for UTC) and delegates to its DateTime overload. The UTC
' overloads reuse the local formatting and only append Z. Instances hold no state beyond a
' disposed flag.
Imports System

Namespace Fechas
    Public Class Iso8601FechasMasHorasCompleta
        Implements IDisposable

        Public Function FechaCompletaLocalFormatoExtendido() As String

            Dim miFechaAhora As DateTime = DateTime.Now

            Return FechaCompletaLocalFormatoExtendido(miFechaAhora)

        End Function

        Public Function FechaCompletaLocalFormatoExtendido(paramUnaFecha As DateTime) As String

            ' Fixed-width zero-padded fields, e.g. hour 7, minute 8, second 9 give "T07:08:09";
            ' fractional seconds and any offset are dropped and the value's Kind is ignored.
            Return String.Format("{0,4:0000}-{1,2:00}-{2,2:00}" & "T" & "{3,2:00}:{4,2:00}:{5,2:00}", paramUnaFecha.Year, paramUnaFecha.Month, paramUnaFecha.Day, paramUnaFecha.Hour, paramUnaFecha.Minute, paramUnaFecha.Second)

        End Function

        Public Function FechaCompletaUtcFormatoExtendido() As String

            Dim miFechaAhora As DateTime = DateTime.UtcNow

            Return FechaCompletaUtcFormatoExtendido(miFechaAhora)

        End Function

        Public Function FechaCompletaUtcFormatoExtendido(paramUnaFecha As DateTime) As String

            ' Z is appended without converting the value, so the argument must already be UTC; the
            ' parameterless overload guarantees this by passing UtcNow.
            Return String.Format("{0}Z", FechaCompletaLocalFormatoExtendido(paramUnaFecha))

        End Function

        Public Function FechaCompletaLocalFormatoBasico() As String

            Dim miFechaAhora As DateTime = DateTime.Now

            Return FechaCompletaLocalFormatoBasico(miFechaAhora)

        End Function ' FechaCompletaLocalFormatoBasico

        Public Function FechaCompletaLocalFormatoBasico(paramUnaFecha As DateTime) As String

            ' Same fields as the extended form without separators: hour 7, minute 8, second 9 give
            ' "T070809".
            Dim salidaIso8601 As String = String.Format("{0,4:0000}{1,2:00}{2,2:00}" & "T" & "{3,2:00}{4,2:00}{5,2:00}",
                                                        paramUnaFecha.Year, paramUnaFecha.Month, paramUnaFecha.Day,
                                                        paramUnaFecha.Hour, paramUnaFecha.Minute, paramUnaFecha.Second)

            Return salidaIso8601

        End Function ' FechaCompletaLocalFormatoBasico

        Public Function FechaCompletaUtcFormatoBasico() As String

            Dim miFechaAhora As DateTime = DateTime.UtcNow

            Return FechaCompletaUtcFormatoBasico(miFechaAhora)

        End Function ' FechaCompletaUtcFormatoBasico

        Public Function FechaCompletaUtcFormatoBasico(paramUnaFecha As DateTime) As String

            Return String.Format("{0}Z", FechaCompletaLocalFormatoBasico(paramUnaFecha))

        End Function ' FechaCompletaUtcFormatoBasico

#Region "Implementacion de IDisposable"

        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' Disposal only sets the flag behind IsDisposed; no formatting method checks it, so
            ' the instance stays usable afterwards.
            If Not campoDisposedValue Then
                If paramQuienMeLLama Then
                    campoDisposedValue = True
                End If

            End If
            Return
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
