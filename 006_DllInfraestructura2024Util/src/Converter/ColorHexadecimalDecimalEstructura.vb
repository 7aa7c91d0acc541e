Imports System.Globalization

Namespace Converter

    ''' <summary>
    ''' One colour component (one byte, 0 to 255) read from its hexadecimal text. A text that is
    ''' not hexadecimal gives 0, and ZMensajeToolTip tells why; a value above 255 is kept at 255.
    ''' </summary>
    Public Class ColorHexadecimalDecimalEstructura
        Inherits HexadecimalBaseConverter

        ''' <summary>
        ''' The text as received (upper case), or the two-character form when it had to change.
        ''' </summary>
        Public ReadOnly Property ZValueHexadecimal As String

        ''' <summary>
        ''' Always two characters: 10 gives "0A".
        ''' </summary>
        Public ReadOnly Property ZValueHexadecimalDosCaracteres As String

        Public ReadOnly Property ZValueNumeroDouble As Double

        Public ReadOnly Property ZMensajeToolTip As String

        Public Sub New(ByVal paramCadenaHexadecimal As String)
            MyBase.New()

            Dim texto As String = If(paramCadenaHexadecimal, String.Empty).Trim().ToUpper(CultureInfo.InvariantCulture)
            Dim valor As Integer = 0
            Dim problema As String = String.Empty

            Try
                If Not EsUnNumeroHexadecimal(texto) Then
                    problema = $"[{texto}] no es un número hexadecimal"
                Else
                    For Each caracter As Char In texto
                        valor = Math.Min(valor * 16 + CaracterHexadecimal_ValorNumericoDecimal(caracter), 256)
                    Next
                    If valor > 255 Then
                        valor = 255
                        problema = $"[{texto}] es mayor que FF (255); se toma FF"
                    End If
                End If
            Catch ex As Exception
                valor = 0
                problema = ex.Message
            End Try

            Me._ZValueNumeroDouble = valor
            Me._ZValueHexadecimalDosCaracteres = valor.ToString("X2", CultureInfo.InvariantCulture)
            If problema.Length = 0 Then
                Me._ZValueHexadecimal = texto
                Me._ZMensajeToolTip = $"Hexadecimal [{Me.ZValueHexadecimalDosCaracteres}] = Decimal [{valor}]"
            Else
                Me._ZValueHexadecimal = Me.ZValueHexadecimalDosCaracteres
                Me._ZMensajeToolTip = $"{problema}. Hexadecimal [{Me.ZValueHexadecimalDosCaracteres}] = Decimal [{valor}]"
            End If
        End Sub

    End Class

End Namespace
