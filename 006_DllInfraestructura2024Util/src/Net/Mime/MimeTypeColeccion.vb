' Holds a list of MimeTypeVO entries, each pairing a dotted extension with a MIME string, and
' offers lookups over it. AddLocal normalizes the extension before adding an entry, and
' BuscarLasExtensionesDeUnValorMime filters stored entries by MIME string. BuscarTipoMimeInventado
' builds a one-entry list without touching the collection. Dispose empties the list once and flags
' IsDisposed.
Imports System.Linq
Imports System.Xml.XPath


Namespace Net.Mime

    Partial Public Class MimeTypeColeccion
        Inherits List(Of MimeTypeVO)
        Implements IDisposable

#Region "Constantes..."
        Private Const PUNTO As Char = "."c
#End Region

#Region "Campos..."
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes
#End Region

        Private Sub AddLocal(paramMimeType As String, paramMimefile As String)
            ' The first argument is used as the extension: it is trimmed and given a leading dot
            ' when it lacks one, so "pdf" and " .pdf" both become ".pdf".
            Dim extension As String = paramMimeType.Trim()

            If Not extension.StartsWith(PUNTO) Then
                extension = String.Concat(PUNTO, extension)
            End If

            Dim nombreFichero As String = paramMimefile.Trim()

            Dim objPartialMime As New MimeTypeVO(extension, nombreFichero)
            Add(objPartialMime)
        End Sub

        ''' <summary>
        ''' The entries whose MIME string is the given one (ignoring case and outer blanks).
        ''' </summary>
        Friend Function BuscarLasExtensionesDeUnValorMime(ByVal paramCadenaMimeType As String) As List(Of MimeTypeVO)
            If String.IsNullOrWhiteSpace(paramCadenaMimeType) Then
                Dim mensaje As String = "La cadena mime buscada tiene un valor NULL, Empty, o WhiteSpace"
                Throw New MimeTypeException(mensaje, New ArgumentException(mensaje, NameOf(paramCadenaMimeType)), MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNull)
            End If

            Dim valor As String = paramCadenaMimeType.Trim().ToUpper
            ' Both sides are upper-cased, but only the argument is trimmed, so " text/html "
            ' matches a stored "TEXT/HTML". No match yields an empty list.
            Return Me.Where(Function(elemento) String.Equals(elemento.CadenaMime.ToUpper, valor)).ToList()
        End Function

        ''' <summary>
        ''' A pseudo MIME string made of the extension and the word file: [.abc] gives [abc/file].
        ''' </summary>
        Friend Function BuscarTipoMimeInventado(ByVal paramExtension As String) As List(Of MimeTypeVO)
            Dim extension As String = ControlExtension(paramExtension)
            ' TrimStart removes every leading dot, so ".abc" gives "abc/file".
            Return New List(Of MimeTypeVO) From {New MimeTypeVO(extension, String.Concat(extension.TrimStart(PUNTO), "/file"))}
        End Function

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Me.campoDisposedValue Then
                ' The flag is set before Clear, so any later call does nothing.
                Me.campoDisposedValue = True
                Me.Clear()
            End If
        End Sub

    End Class

End Namespace
