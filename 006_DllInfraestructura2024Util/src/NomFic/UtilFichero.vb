' Adds read-only helpers to the file-name holder that return parts of the stored path: folder,
' name with extension, extension with or without its dot, and name without extension. It also adds
' factories that return the derived type and shared equality checks that compare FileInfo paths.
' Every part accessor reads NombreFicheroFI directly, so a file must be assigned first.
Imports System.IO
Imports Dll_Infraestructura2024.Util.Extension

Namespace NomFic
    Public Class UtilFichero
        Inherits UnFicheroFI

        ''' <summary>
        ''' The implicit base constructor has already run Reset; assigning Nothing to an empty
        ''' holder raises no NombreFicheroChanged event.
        ''' </summary>
        Protected Sub New()
            NombreFicheroFI = Nothing
        End Sub

        Public Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo)
            MyBase.New(paramNombreFicheroFileInfo)
        End Sub

        ''' <summary>
        ''' Shadows lets UtilFichero.CreateNew return the derived type, which Create below relies
        ''' on.
        ''' </summary>
        Public Shared Shadows Function CreateNew() As UtilFichero
            Return New UtilFichero()
        End Function

        Public Shared Shadows Function Create(paramNombreFicheroFileInfo As System.IO.FileInfo) As UtilFichero
            Dim resultado = CreateNew()
            ' Goes through the property setter, so a new FileInfo is built from the argument's
            ' FullName and the change event fires when the argument is not Nothing.
            resultado.NombreFicheroFI = paramNombreFicheroFileInfo
            Return resultado
        End Function

        '----------------------------------------------------
        '              funcion Minombre Seguro
        '----------------------------------------------------
        Public Function FullName() As String
            '---- Devuelve el nombre del fichero contenido
            Return NombreFicheroFI.FullName
        End Function
        Public Function Ruta() As String
            Return NombreFicheroFI.DirectoryName
        End Function
        Public Function NombreMasExtension() As String
            Return NombreFicheroFI.Name
        End Function
        Public Function ExtensionConPunto() As String
            Return NombreFicheroFI.Extension
        End Function
        ''' <summary>
        ''' For "C:\Archi\miarchivo.xml" the Extension is ".xml", which is then handed to the
        ''' extension helper to drop the leading dot.
        ''' </summary>
        Public Function ExtensionSinPunto() As String
            Dim resultado As String = NombreFicheroFI.Extension
            Return UtilExtension.ExtensionQuitarElPuntoInicial(resultado)
        End Function

        ''' <summary>
        ''' Gives the same result as NombreSinExtension: "C:\Archi\miarchivo.xml" yields
        ''' "miarchivo".
        ''' </summary>
        Public Function FileNameWithoutExtension() As String
            '---- Devuelve el nombre del fichero sin la extension
            Return Path.GetFileNameWithoutExtension(NombreFicheroFI.FullName)
        End Function
        Public Function NombreSinExtension() As String
            '---- Devuelve el nombre del fichero sin la extension
            Return Path.GetFileNameWithoutExtension(NombreFicheroFI.FullName)
        End Function

#Region "metodos de igualdad  ___  equals"
        '------------------------------------------------------ metodo compartido de igualdad 1: recibiendo 2 objetos FileInfo
        Public Overloads Shared Function Equals(item1 As System.IO.FileInfo, item2 As System.IO.FileInfo) As Boolean
            ' Two Nothing values are equal and a single Nothing is unequal. Otherwise FullName is
            ' compared ignoring case under the current culture, and any exception yields False.
            Dim resultado As Boolean
            Try
                If item1 Is Nothing AndAlso item2 Is Nothing Then
                    resultado = True
                    Exit Try
                End If
                If item1 Is Nothing AndAlso item2 IsNot Nothing Then
                    resultado = False
                    Exit Try
                End If
                If item1 IsNot Nothing AndAlso item2 Is Nothing Then
                    resultado = False
                    Exit Try
                End If
                '----   comparo las 2 cadenas sin distinguir mayusculas y minusculas
                resultado = String.Equals(item1.FullName, item2.FullName, StringComparison.CurrentCultureIgnoreCase)
            Catch ex As Exception
                resultado = False
            End Try
            Return resultado
        End Function
        Public Overloads Shared Function Equals(item1 As System.IO.FileInfo, item2 As String) As Boolean
            Dim resultado As Boolean
            Try
                ' A null, empty or malformed string makes the FileInfo constructor throw, which is
                ' caught and returns False. For example, "C:\A\X.XML" still matches a FileInfo for
                ' "c:\a\x.xml".
                Dim aux As New System.IO.FileInfo(item2)
                resultado = Equals(item1, aux)
            Catch ex As Exception
                resultado = False
            End Try
            Return resultado
        End Function

#End Region

    End Class
End Namespace
