' Self-check for RutaToCarpetasEnumerable: enumerates a sample Windows path, joins the items with
' the directory separator, re-adds the drive prefix and compares the result with the input,
' returning "OK", a mismatch report, or an exception message.
Imports System
Imports System.IO
Imports System.Linq

Namespace Enumerable
    Public NotInheritable Class RutaToCarpetasEnumerableTest

        ''' <summary>
        ''' Devuelve una cadena con mensaje de Error o el Ok
        ''' </summary>
        Public Shared Function Test() As String
            Try
                Using sw As New StringWriter()
                    Dim primero As String = "E:\users\usuario\mis_paginas_web\web2008\documentos\informática\lenguajes\puntoNET\System\un<Fichero.bak"
                    Dim montada = String.Empty

                    Dim miaCarp As New RutaToCarpetasEnumerable(primero)

                    Dim item As String = String.Empty
                    For Each item In miaCarp
                        montada &= item & System.IO.Path.DirectorySeparatorChar
                    Next
                    ' Every item was given a trailing separator, so the last one is dropped; an
                    ' empty enumeration leaves the string empty.
                    If montada.Length > 0 Then montada = montada.Substring(0, montada.Length - 1)

                    montada = "E:\" & montada

                    ' Ordinal, case-sensitive match; it needs the directory separator to be a
                    ' backslash, as in the sample path.
                    If String.Equals(montada, primero) Then
                        sw.WriteLine("OK")
                    Else
                        sw.WriteLine("Problema ")
                        sw.WriteLine("Original  [{0}]", primero)
                        sw.WriteLine("Montada   [{0}]", montada)
                    End If

                    sw.Flush()

                    Return sw.ToString()

                End Using
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function 'Test

    End Class 'EOF
End Namespace 'EOF Dll_Infraestructura2024.Util.Enumerable
