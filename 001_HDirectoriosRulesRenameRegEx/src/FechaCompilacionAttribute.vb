<System.AttributeUsage(AttributeTargets.Assembly)> _
Public Class FechaCompilacionAttribute
    Inherits Attribute

    Public Property FechaDeCompilacion As DateTime

    Public Sub New(paramFechaCompilacion As String)
        ' Parsing uses the current culture. A string that cannot be parsed throws when the
        ' attribute is read.
        FechaDeCompilacion = DateTime.Parse(paramFechaCompilacion)
    End Sub

End Class
