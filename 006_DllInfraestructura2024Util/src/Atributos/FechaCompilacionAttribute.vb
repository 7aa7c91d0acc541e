' Assembly-level attribute that turns a date string into a DateTime with DateTime.Parse, using the
' current culture's date rules.
Namespace Atributos
<AttributeUsage(AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute
    Inherits Attribute

    Public Property FechaDeCompilacion As DateTime

    Public Sub New(paramFechaCompilacionString As String)
        FechaDeCompilacion = DateTime.Parse(paramFechaCompilacionString)
    End Sub
End Class
End Namespace
