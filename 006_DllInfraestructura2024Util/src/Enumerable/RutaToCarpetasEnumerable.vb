Namespace Enumerable

    ''' <summary>
    ''' Splits a full path into its root (GetPathRoot) and the folder names that follow it, in order.
    ''' </summary>
    Public Class RutaToCarpetasEnumerable
        Implements IEnumerable(Of String)

        Private ReadOnly campoRutaCompleta As String

        Public Sub New(ByVal paramRutaCompleta As String)
            Me.campoRutaCompleta = paramRutaCompleta
        End Sub

        ''' <summary>
        ''' The root of the path, for example "C:\".
        ''' </summary>
        Public Function GetPathRoot() As String
            Return System.IO.Path.GetPathRoot(Me.campoRutaCompleta)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
            Dim carpetas As String() = Me.campoRutaCompleta.Substring(Me.GetPathRoot().Length).Split(
                {System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar},
                StringSplitOptions.RemoveEmptyEntries)
            Return CType(carpetas, IEnumerable(Of String)).GetEnumerator()
        End Function

        Private Function GetEnumeratorObject() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.GetEnumerator()
        End Function

    End Class

End Namespace
