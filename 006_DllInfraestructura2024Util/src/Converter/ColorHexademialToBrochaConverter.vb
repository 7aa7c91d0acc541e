Namespace Converter

    ''' <summary>
    ''' A colour in hexadecimal text ("#AARRGGBB", "#RRGGBB" or a colour name) to a solid brush,
    ''' and a solid brush back to its "#AARRGGBB" text.
    ''' </summary>
    Public Class ColorHexademialToBrochaConverter
        Implements IDisposable

        Public Function Convert(ByVal paramColorHexadecimal As String) As Brush
            Return New SolidColorBrush(CType(ColorConverter.ConvertFromString(paramColorHexadecimal), Color))
        End Function

        ''' <summary>
        ''' Only a SolidColorBrush has one colour; any other brush gives Nothing.
        ''' </summary>
        Public Function ConvertBack(ByVal paramBrocha As Brush) As String
            Dim brochaSolida As SolidColorBrush = TryCast(paramBrocha, SolidColorBrush)
            If brochaSolida Is Nothing Then Return Nothing
            Return brochaSolida.Color.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
