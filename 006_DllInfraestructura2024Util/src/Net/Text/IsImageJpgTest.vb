' Runs four fixed checks against IsImageJpg.IsJpg and returns a text report headed by the class
' name, with one line per check marked OK or Error.
Imports System
Imports System.IO
Imports Dll_Infraestructura2024.Util.Net

Namespace Net.Text
    Public Class IsImageJpgTest

        Public Shared Function Test() As String

            Using miSw As New StringWriter
                miSw.WriteLine("Test de la clase [IsImageJpg]")

                '---------------------------

                If IsImageJpg.IsJpg(Nothing) = False Then
                    miSw.WriteLine("(1) Prueba Nothing  ...... OK")
                Else
                    miSw.WriteLine("(1) Prueba Nothing  ...... Error")
                End If

                '---------------------------

                Dim miFile As New FileInfo("uno.uno")
                ' The FileInfo objects are built from bare relative names. Only their Extension is
                ' read, so the files need not exist on disk.
                If IsImageJpg.IsJpg(miFile) = False Then
                    miSw.WriteLine("(2) Prueba no es Jpg  .... OK")
                Else
                    miSw.WriteLine("(2) Prueba no es Jpg  .... Error")
                End If

                '---------------------------

                Dim miFile2 As New FileInfo("dos.jpg")
                ' Cases 3 and 4 expect True, so a line ending in Error here shows that a lowercase
                ' .jpg or .jpeg extension was rejected.
                If IsImageJpg.IsJpg(miFile2) Then
                    miSw.WriteLine("(3) Prueba si es Jpg  .... OK")
                Else
                    miSw.WriteLine("(3) Prueba si es Jpg  .... Error")
                End If

                '---------------------------

                Dim miFile3 As New FileInfo("tres.jpeg")
                If IsImageJpg.IsJpg(miFile3) Then
                    miSw.WriteLine("(4) Prueba si es Jpeg  ... OK")
                Else
                    miSw.WriteLine("(4) Prueba si es Jpeg  ... Error")
                End If

                miSw.Flush()
                ' The report is the whole writer content, so callers must display or scan the
                ' OK/Error markers themselves.
                Return miSw.ToString
            End Using

        End Function


    End Class
End Namespace
