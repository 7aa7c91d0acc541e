' Turns a path string into a FileInfo for WPF bindings, and a FileInfo back into its full path.
' The shared Convert and ConvertBack do the work. The IValueConverter methods reject null with
' ArgumentNullException before calling them and turn any other failure into Nothing. Dispose only
' sets the flag that IsDisposed reads, and the class holds no resource.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Data

Namespace Converter.NombreFichero

    ''' <summary>
    ''' Convertidor de String a Fileinfo
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(FileInfo))>
    Friend Class StringToFileInfoConverter
        Implements IValueConverter
        Implements IDisposable


        ''' <summary>
        ''' 
        ''' </summary>
        ''' <param name="paramNombreFicheroString">el nombre de un fichero que se quiere comprobar que este bien</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Convert(paramNombreFicheroString As String) As FileInfo

            Dim sResultado As FileInfo = Nothing
            Try
                ' The file need not exist. An empty string throws ArgumentException, and Nothing
                ' throws ArgumentNullException.
                sResultado = New FileInfo(paramNombreFicheroString)
            Catch ex As Exception
                ' The bare Throw rethrows with the original stack, so callers see FileInfo's own
                ' exception.
                Throw
            End Try

            Return sResultado

        End Function

        ''' <summary>
        ''' CClee que trabaja en formato String Normalito
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ConvertBack(paramNombreFicheroFileInfo As FileInfo) As String
            ' FullName is the absolute path fixed when the FileInfo was built, so "datos.txt"
            ' comes back joined to the current directory of that moment. A Nothing argument throws
            ' NullReferenceException.
            Return paramNombreFicheroFileInfo.FullName
        End Function

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            'Controles previos
            If value Is Nothing Then
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            Try

                ''conversion
                Dim miNombreStringFichero As String = CType(value, String)

                ' A value that VB cannot turn into a string throws here and is caught below.
                Return Convert(miNombreStringFichero)

            Catch ex As Exception
                ' Nothing reaches the target as null, so no fallback value is shown.
                Return Nothing
            End Try

        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

            'Controles previos
            If value Is Nothing Then
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            Try

                'conversion
                Dim miNombreStringFichero As FileInfo = CType(value, FileInfo)

                Return ConvertBack(miNombreStringFichero)

            Catch ex As Exception
                ' Also reached when the target hands back something that is not a FileInfo,
                ' because the CType above throws.
                Return Nothing
            End Try

        End Function

        ' Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean ' para detectar llamadas redundantes

        ' IDisposable
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            If campoDisposedValue = False Then
                ' The flag is set on the first call, so later calls skip the block.
                campoDisposedValue = True
                If paramQuienMeLLama = True Then
                    'liberar recursos
                Else
                    'somos libres de liberar recursos
                End If
            End If

        End Sub


        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class
End Namespace
