Imports System.Globalization
Imports System.IO
Imports System.Windows.Data

Namespace Converter.NombreFichero

    ''' <summary>
    ''' Formatea un String, si no tiene 
    ''' file:// dentro
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(FileInfo))>
    Friend Class StringRutaToRutaConUriSchemeFileConverter
        Implements IValueConverter
        Implements IDisposable


        ''' <summary>
        ''' 
        ''' </summary>
        ''' <param name="paramNombreFicheroString">el nombre de un fichero que se quiere comprobar que este bien</param>
        ''' <returns></returns>
        ''' <remarks> Crea una String que se pone al principio de las gestiones de hipervinculo</remarks>
        Public Shared Function Convert(paramNombreFicheroString As String) As String

            ' Blank names throw ArgumentNullException here, as do null and empty ones.
            ' ConvertBack, by contrast, accepts blank text.
            If String.IsNullOrWhiteSpace(paramNombreFicheroString) Then
                Throw New ArgumentNullException("paramNombreFicheroString", "(1)No se permiten  nombres de fichero vacíos o nulos")
            End If

            Dim sResultado As String = paramNombreFicheroString

            ' The prefix is added only when absent, and the test is case-sensitive. Only then are
            ' system separators turned into the alternate ones, so input already starting with the
            ' scheme and a colon keeps its separators as given.
            If sResultado.StartsWith(Uri.UriSchemeFile & ":", StringComparison.CurrentCulture) = False Then
                sResultado = Uri.UriSchemeFile & Uri.SchemeDelimiter & sResultado
                sResultado = sResultado.Replace(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
            End If

            Return sResultado

        End Function

        ''' <summary>
        ''' 
        ''' </summary>
        ''' <param name="paramNombreFicheroString">el nombre de un fichero que se quiere comprobar que este bien</param>
        ''' <returns></returns>
        ''' <remarks> Devuelbe un String Normalito, con barra de dir del sistema </remarks>

        Public Shared Function ConvertBack(paramNombreFicheroString As String) As String

            If String.IsNullOrEmpty(paramNombreFicheroString) Then
                Throw New ArgumentNullException("paramNombreFicheroString", "(1)No se permiten  nombres de fichero vacíos o nulos")
            End If

            ' Input that is the scheme alone, in any letter case, is rejected because no path
            ' would remain after stripping it.
            If String.Compare(paramNombreFicheroString.ToUpper, Uri.UriSchemeFile.ToUpper, StringComparison.CurrentCulture) = 0 Then
                Throw New ArgumentException("(2)Nombre completo del fichero no es valido, Solo tiene el Host [" & paramNombreFicheroString & "]", "paramNombreFicheroString")
            End If

            Dim sResultado As String = paramNombreFicheroString

            'Jugamos con el tema de que puede llegar en el paraMetro de entrada con file: y con barra de / o \
            If sResultado.ToUpper(System.Globalization.CultureInfo.CurrentCulture).StartsWith((Uri.UriSchemeFile & ":").ToUpper(System.Globalization.CultureInfo.CurrentCulture), StringComparison.CurrentCulture) Then
                sResultado = sResultado.Substring(Uri.UriSchemeFile.Length)
                If sResultado.StartsWith(Uri.SchemeDelimiter, StringComparison.Ordinal) Then sResultado = sResultado.Substring(Uri.SchemeDelimiter.Length)
                If sResultado.Length > 2 AndAlso sResultado.Chars(0) = "/"c AndAlso sResultado.Chars(2) = ":"c Then sResultado = sResultado.Substring(1)
                sResultado = sResultado.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)
            End If

            Return sResultado

        End Function

        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert

            'Controles previos
            If value Is Nothing Then
                ' A null source yields UnsetValue, so the binding uses its fallback value. Any
                ' later failure, such as a non-string or blank value, returns Nothing.
                Return System.Windows.DependencyProperty.UnsetValue
            End If


            Try
                ' ''conversion  
                Dim miNombreStringFichero As String = CType(value, String)

                Return Convert(miNombreStringFichero)

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

            'Controles previos
            If value Is Nothing Then
                ' Null throws. Failures from ConvertBack, such as the scheme alone, return
                ' Nothing.
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            Try

                'conversion
                Dim miNombreStringFichero As String = CType(value, String)

                Return ConvertBack(miNombreStringFichero)

            Catch ex As Exception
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

        ''' <summary>
        ''' The flag is set for both callers, and nothing is held to release.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            If campoDisposedValue = False Then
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
