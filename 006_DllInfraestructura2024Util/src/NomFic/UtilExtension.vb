Option Explicit On
Option Strict On
Option Infer Off

Imports System.IO

Namespace NomFic
''' <summary>
''' Shared helpers only. The private constructor prevents creating instances.
''' </summary>
Public NotInheritable Class UtilExtension
    ''' <summary>
    ''' Constante de carácter Punto (.) Utilizado para colocar las extensiones
    ''' </summary>
    ''' <remarks>
    ''' Es necesario versionar el procesode carga
    ''' </remarks>
    Public Const CADENA_PUNTO As Char = "."c

    Private Sub New()
        ' Nada
    End Sub

    ''' <summary>
    ''' Quita el punto de una extensión y hace el Trim, devuelve una cadena vacía si hay algun error
    ''' </summary>
    ''' <param name="paramUnaExtension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExtensionQuitarElPuntoInicial(ByVal paramUnaExtension As String) As String
        ' Null or blank gives "". Otherwise the text is trimmed and a single leading dot removed:
        ' " .txt " gives "txt", and "..txt" gives ".txt".
        Dim valorAdevolver As String = String.Empty

        If String.IsNullOrWhiteSpace(paramUnaExtension) Then
            valorAdevolver = String.Empty
        Else
            valorAdevolver = paramUnaExtension.Trim
            If valorAdevolver.StartsWith(CADENA_PUNTO) Then
                valorAdevolver = valorAdevolver.Remove(0, 1)
            End If
        End If

        Return valorAdevolver
    End Function

    ''' <summary>
    ''' Añade el punto a una extensión, si no lo tiene puesto. También hace el Trim
    ''' </summary>
    ''' <param name="paramUnaExtension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExtensionAñadirElPuntoInicial(ByVal paramUnaExtension As String) As String
        ' Null or blank gives "" rather than a lone dot. Otherwise the text is trimmed and a dot
        ' added if missing: " txt " gives ".txt", and ".txt" stays ".txt".
        Dim valorAdevolver As String = String.Empty

        If String.IsNullOrWhiteSpace(paramUnaExtension) Then
            valorAdevolver = String.Empty
        Else
            valorAdevolver = paramUnaExtension.Trim
            If Not valorAdevolver.StartsWith(CADENA_PUNTO) Then
                valorAdevolver = CADENA_PUNTO & valorAdevolver
            End If
        End If

        Return valorAdevolver
    End Function

    ''' <summary>
    ''' Cambia la extensión de una nombre de fichero existente
    ''' </summary>
    ''' <param name="paramNombreCompletoFichero"></param>
    ''' <param name="paramNuevaExtension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CambiarLaExtension(ByVal paramNombreCompletoFichero As NomFic.NombreDeFichero2020, ByVal paramNuevaExtension As String) As String
        ' Path.ChangeExtension accepts the extension with or without its dot: "C:\a\b.txt" with
        ' "csv" gives "C:\a\b.csv". A Nothing extension removes the extension, and a Nothing file
        ' object throws NullReferenceException on FullName.
        Return Path.ChangeExtension(paramNombreCompletoFichero.FullName, paramNuevaExtension)
    End Function

    ''' <summary>
    ''' Cambia la extensión de una nombre de fichero existente
    ''' </summary>
    ''' <param name="paramNombreCompletoFichero"></param>
    ''' <param name="paramNuevaExtension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CambiarLaExtension(ByVal paramNombreCompletoFichero As String, ByVal paramNuevaExtension As String) As String
        ' Same rules as above. A Nothing path returns Nothing.
        Return Path.ChangeExtension(paramNombreCompletoFichero, paramNuevaExtension)
    End Function
End Class
End Namespace
