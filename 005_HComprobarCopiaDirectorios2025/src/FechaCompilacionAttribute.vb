''' <summary>
''' Assembly-only attribute that turns a date string into the stored compilation date.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute
    Inherits Attribute
    Public Property FechaDeCompilacion As Date
    ''' <summary>
    ''' Date.Parse uses the current culture and throws if the text cannot be parsed.
    ''' </summary>
    Public Sub New(paramFechaCompilacion As String)
        'Metodo constructor
        FechaDeCompilacion = Date.Parse(paramFechaCompilacion)
    End Sub
End Class
