' Holds one named color: an English and a Spanish name, a "#RRGGBB"-style hex string, and separate
' red, green and blue integers. The hex text and the three integers are stored independently;
' neither is computed from the other, so the hex-based property and the brush property can
' disagree if they are built from different data. Callers fill everything through the constructor
' and then read text or a brush from the derived read-only properties.
Imports System.Windows.Media

Friend Class UnColor

#Region "Declaracion de variables miembro"

    Private _NombreIngles As String
    Private _NombreEspañol As String
    Private _ValorHexadecimalRgb As String

    Private _ValorDecimalRojo As Integer
    Private _ValorDecimalVerde As Integer
    Private _ValorDecimalAzul As Integer

#End Region

#Region "Declaracion de propiedades publicas"

    Public Property NombreIngles() As String
        Get
            Return _NombreIngles
        End Get
        Set(ByVal value As String)
            _NombreIngles = value
        End Set
    End Property
    Public Property NombreEspañol() As String
        Get
            Return _NombreEspañol
        End Get
        Set(ByVal value As String)
            _NombreEspañol = value
        End Set
    End Property

    Public Property ValorHexadecimalRgb() As String
        Get
            Return _ValorHexadecimalRgb
        End Get
        Set(ByVal value As String)
            _ValorHexadecimalRgb = value
        End Set
    End Property
    ''' <summary>
    ''' Builds an opaque ARGB string by dropping the first character of the RGB text, assumed to be
    ''' "#", and putting "#FF" in front. For example, "#1A2B3C" becomes "1A2B3C" and then
    ''' "#FF1A2B3C". Null, empty or whitespace input returns String.Empty.
    ''' </summary>
    Public ReadOnly Property ValorHexadecimalARgb() As String
        Get
            Dim elValorHexadecimalARgb As String = String.Empty

            If Not String.IsNullOrWhiteSpace(ValorHexadecimalRgb) Then
                elValorHexadecimalARgb = ValorHexadecimalRgb
                elValorHexadecimalARgb = elValorHexadecimalARgb.Remove(0, 1)
                elValorHexadecimalARgb = String.Format("#FF{0}", elValorHexadecimalARgb)
            End If
            Return elValorHexadecimalARgb
        End Get
    End Property
    ''' <summary>
    ''' Creates a new fully opaque brush from the three integer channels on each read. CByte throws
    ''' OverflowException for any channel outside 0 to 255.
    ''' </summary>
    Public ReadOnly Property ColorBrocha() As Brush
        Get
            Dim brush As New SolidColorBrush
            brush.Color = Color.FromArgb(255, CByte(ValorDecimalRojo), CByte(ValorDecimalVerde), CByte(ValorDecimalAzul))
            Return (brush)
        End Get
    End Property

    Public Property ValorDecimalRojo() As Integer
        Get
            Return _ValorDecimalRojo
        End Get
        Set(ByVal value As Integer)
            _ValorDecimalRojo = value
        End Set
    End Property
    Public Property ValorDecimalVerde() As Integer
        Get
            Return _ValorDecimalVerde
        End Get
        Set(ByVal value As Integer)
            _ValorDecimalVerde = value
        End Set
    End Property
    Public Property ValorDecimalAzul() As Integer
        Get
            Return _ValorDecimalAzul
        End Get
        Set(ByVal value As Integer)
            _ValorDecimalAzul = value
        End Set
    End Property

#End Region

#Region "Declaracion de metodos constructores"


    Public Sub New(ByVal paramNombreIngles As String, ByVal paramNombreEspañol As String, ByVal paramValorHexadecimal As String, ByVal paramValorDecimalRojo As Integer, ByVal paramValorDecimalVerde As Integer, ByVal paramValorDecimalAzul As Integer)

        Me.NombreIngles = paramNombreIngles
        Me.NombreEspañol = paramNombreEspañol
        Me.ValorHexadecimalRgb = paramValorHexadecimal

        Me.ValorDecimalRojo = paramValorDecimalRojo
        Me.ValorDecimalVerde = paramValorDecimalVerde
        Me.ValorDecimalAzul = paramValorDecimalAzul

    End Sub

#End Region

#Region "Declaracion de funciones generales"

    ''' <summary>
    ''' Produces text such as "[Red] Rojo ", including the trailing space, so list displays show
    ''' both names.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("[{0}] {1} ", Me.NombreIngles, Me.NombreEspañol)
    End Function

#End Region


End Class
