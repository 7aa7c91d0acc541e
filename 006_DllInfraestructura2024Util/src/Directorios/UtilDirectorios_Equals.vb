' Compares paths for equality without regard to letter case: files by the folder that holds them,
' folders by full name, and a folder against a text path. Each object overload settles nulls first
' and then hands strings to the string overload, so all share its invariant-culture,
' case-insensitive rule. An exception yields False instead of propagating.
Imports Dll_Infraestructura2024.Util.Directorios

Namespace Directorios
    Partial Public NotInheritable Class UtilDirectorios

#Region "EQUALS"

        ''' <summary>
        ''' Two files match when they sit in the same folder, whatever their names; e.g. C:\A\x.txt
        ''' and c:\a\y.log give True.
        ''' </summary>
        Public Shared Function Equals(ByVal item1FI As System.IO.FileInfo,
                                      ByVal item2FI As System.IO.FileInfo) As Boolean
            Try
                ' Both null counts as equal; exactly one null is unequal.
                If (item1FI Is Nothing) AndAlso (item2FI Is Nothing) Then
                    Return True
                ElseIf (item1FI Is Nothing) AndAlso (item2FI IsNot Nothing) Then
                    Return False
                ElseIf (item1FI IsNot Nothing) AndAlso (item2FI Is Nothing) Then
                    Return False
                End If

                Return Equals(item1FI.DirectoryName, item2FI.DirectoryName)

            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function Equals(ByVal item1DI As System.IO.DirectoryInfo,
                                      ByVal item2DI As System.IO.DirectoryInfo) As Boolean
            Try
                If (item1DI Is Nothing) AndAlso (item2DI Is Nothing) Then
                    Return True
                ElseIf (item1DI Is Nothing) AndAlso (item2DI IsNot Nothing) Then
                    Return False
                ElseIf (item1DI IsNot Nothing) AndAlso (item2DI Is Nothing) Then
                    Return False
                End If

                ' No separator normalization is done, so full names that differ only by a trailing
                ' separator compare as different.
                Return Equals(item1DI.FullName, item2DI.FullName)

            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function Equals(ByVal item1DI As System.IO.DirectoryInfo,
                                      ByVal item2String As String) As Boolean
            Try
                If (item1DI Is Nothing) AndAlso (item2String Is Nothing) Then
                    Return True
                ElseIf (item1DI Is Nothing) AndAlso (item2String IsNot Nothing) Then
                    Return False
                ElseIf (item1DI IsNot Nothing) AndAlso (item2String Is Nothing) Then
                    Return False
                End If

                Return Equals(item1DI.FullName, item2String)

            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function Equals(ByVal item1String As String,
                                      ByVal item2String As String) As Boolean
            Try
                ' Nothing is trimmed or normalized; "C:\Datos" and "c:\DATOS" give True, and two
                ' Nothing values give True.
                Return String.Equals(item1String, item2String, StringComparison.InvariantCultureIgnoreCase)

            Catch ex As Exception
                Return False
            End Try
        End Function

#End Region

    End Class
End Namespace
