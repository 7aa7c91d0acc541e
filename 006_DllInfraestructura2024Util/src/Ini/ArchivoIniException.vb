' Exception type for INI file errors; each constructor only passes its message and inner exception
' on to Exception.
Option Explicit On


Namespace Ini
<Serializable>
Public Class ArchivoIniException
    Inherits Exception
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(innerException As Exception)
        ' A Nothing message makes Exception report its default message text while still keeping
        ' the cause.
        MyBase.New(Nothing, innerException)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class
End Namespace
