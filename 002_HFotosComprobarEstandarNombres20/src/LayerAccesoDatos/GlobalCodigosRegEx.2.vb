#Region "Referencias para Global code"
#End Region

Namespace LayerAccesoDatos

Partial Public Class GlobalCodigosRegEx
    Inherits Object
    Implements IDisposable

    Private Shared campoPatronRegExBuscarNomficMasNumeroSubrayados As String

    ''' <summary>
    ''' Built on the first read and kept in the shared field, so later reads return the same string.
    ''' Regex.IsMatch looks for the pattern anywhere in the name, not only across the whole name.
    ''' </summary>
    Public Shared ReadOnly Property PatronRegExBuscarNomficMasNumeroSubrayados() As String
        Get

            'Tiene que contener cuatro bloques de Texto separados por el carácter [_]

            ' [\w]{1,}    Que sea un bloque alfanumérico [A-Z][a-z][_][0-9] de longitud mínima de un caracter
            ' [_]{1}      Un separador
            ' [\d]{2,4}   Que sea un bloque de 2 a 4 dígitos

            If campoPatronRegExBuscarNomficMasNumeroSubrayados Is Nothing Then
                ' The lazy build takes no lock. Two threads reading at the same time may both
                ' build the string, but both store the same text.
                Dim sb As New Text.StringBuilder
                ' Four blocks joined by single underscores: word characters, 2 to 4 digits, 2 to 4
                ' digits, word characters. \w also matches digits and underscore, so the first and
                ' last blocks can absorb extra underscore-separated parts.
                sb.Append("     [\w]{1,}[_]{1}[\d]{2,4}[_]{1}[\d]{2,4}[_]{1}[\w]{1,}")
                campoPatronRegExBuscarNomficMasNumeroSubrayados = sb.ToString
                sb = Nothing
            End If
            Return campoPatronRegExBuscarNomficMasNumeroSubrayados
        End Get
    End Property

    Private Shared campoPatronRegExBuscarDirectorioSubrayados As String
    ''' <summary>
    ''' Built from the same text as the file pattern, so directory names and file names are tested
    ''' against an identical expression.
    ''' </summary>
    Public Shared ReadOnly Property PatronRegExBuscarDirectorioSubrayados() As String
        Get

            'Tiene que contener cuatro bloques de Texto separados por el carácter [_]

            ' [\w]{1,}    Que sea un bloque alfanumérico [A-Z][a-z][_][0-9] de longitud mínima de un caracter
            ' [_]{1}      Un separador
            ' [\d]{2,4}   Que sea un bloque de 2 a 4 dígitos

            If campoPatronRegExBuscarDirectorioSubrayados Is Nothing Then
                Dim sb As New Text.StringBuilder
                sb.Append("     [\w]{1,}[_]{1}[\d]{2,4}[_]{1}[\d]{2,4}[_]{1}[\w]{1,}")
                campoPatronRegExBuscarDirectorioSubrayados = sb.ToString
                sb = Nothing
            End If
            Return campoPatronRegExBuscarDirectorioSubrayados
        End Get
    End Property

#Region "Region Dispossable"

    ''' <summary>
    ''' Para saber si ya ha sido ejecutado el Dispose
    ''' </summary>
    Private m_IsDisposed As Boolean
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            IsDisposed = Me.m_IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Indica si este recurso ha sido liberado
    ''' </summary>
    ''' <returns>En caso de haber sido liberado devuelve TRUE</returns>
    Shadows ReadOnly Property Disposed As Boolean
        Get
            Return m_IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Libera la memoria de los recursos usados en la clase
    ''' </summary>
    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        ' Marks the instance as disposed. A second call does nothing, because Dispose(Boolean)
        ' checks m_IsDisposed first.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Libera la memoria de los recursos usados en la clase
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' Usar siempre TRUE, significa que el desarrador desde 
    ''' el codigo de su aplicación
    ''' </param>
    Shadows Sub Dispose(paramQuienMeLLama As Boolean)

        ' Keeps Dispose idempotent: the flag is set once and never cleared.
        If Not Me.m_IsDisposed Then

            If paramQuienMeLLama Then
                'Libero todos mis objetos
            End If
            Me.m_IsDisposed = True
        End If

    End Sub
#End Region

End Class
End Namespace
