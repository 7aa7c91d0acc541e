Imports System.IO
Imports System.Runtime.InteropServices.ComTypes

Namespace Directorios
    Partial Public NotInheritable Class UtilDirectorios


#Region "RUTA - COMBINAR DOS RUTAS"


        ''' <summary>
        ''' Combina la rutaPadre + rutaHija y le añade al final un DirectorySeparatorChar
        ''' Convierte un arco altDirectorySeparatorChar ( / )  a un directorySeparatorChar (\) de cada
        ''' paramRutaPadre y paramRutaHija
        ''' </summary>
        ''' <param name="paramRutaPadre">ruta padre</param>
        ''' <param name="paramRutaHija">ruta hija</param>
        ''' <returns>Devuelve una ruta válida con el directorySeparatorChar al final de la ruta</returns>
        ''' <remarks>La ruta padre se completa con el DirectorySeparatorChar - la ruta hija se le quita el DirectorySeparatorChar</remarks>
        Public Shared Function RutaCombine(
                                        ByVal paramRutaPadre As String,
                                        ByVal paramRutaHija As String
                                        ) As String

            ' The parent gets the separator helper first. A blank parent becomes Empty, and
            ' Path.Combine then returns the child alone. A rooted child replaces the parent
            ' entirely. ArgumentException from the helper for malformed roots propagates.
            Try
                ' inicio
                paramRutaPadre = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramRutaPadre)
                Dim rutaString As String

                rutaString = System.IO.Path.Combine(paramRutaPadre, paramRutaHija)
                ' The combined path goes through the helper again so the result ends with a
                ' separator and uses '\' throughout, unless the last name contains a dot.
                rutaString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaString)

                ' fin
                Return rutaString

            Catch ex As Exception
                ' error
                Throw
            End Try
        End Function

        Public Shared Function RutaCombine(
                            paramRutaPadreDI As DirectoryInfo,
                            paramRutaHija As String
            ) As String

            ' FullName is read directly, so the DirectoryInfo must not be Nothing.
            Return RutaCombine(paramRutaPadreDI.FullName, paramRutaHija)
        End Function

#End Region

    End Class
End Namespace
