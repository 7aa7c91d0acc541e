' Marks a class as obsolete. Its two members throw NotImplementedException on every call, so
' callers must move to the class named in the attribute.
Option Explicit On
Option Strict On

Imports Dll_Infraestructura2024.Util
Namespace Global.Dll_Infraestructura2024
<Obsolete("Usar en su lugar la clase [WpfLanzarLinkGalvarel]]")>
Public Class WpfLanzarLink
    Public Function CanExecute() As Boolean
        Throw New NotImplementedException("La clase esta obsoleta y hay que cambiarla")
    End Function

    Public Sub Execute()
        Throw New NotImplementedException("La clase esta obsoleta y hay que cambiarla")
    End Sub

End Class
End Namespace
