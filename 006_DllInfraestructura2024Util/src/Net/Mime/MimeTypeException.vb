Namespace Net.Mime

    ''' <summary>
    ''' Error of the MIME searches; TipoProblema tells which check failed.
    ''' </summary>
    <Serializable()>
    Public Class MimeTypeException
        Inherits Exception

        ''' <summary>
        ''' The enum is nested, so callers write MimeTypeException.TipoProblemaE plus the value;
        ''' None comes first and so is the default value, 0.
        ''' </summary>
        Public Enum TipoProblemaE
            None
            ExtensionConValorNull
            ExtensionBuscadaNoExisteEnLaListaMime
            CadenaMimeBuscadaNull
            CadenaMimeBuscadaNoExisteEnLaListaMime
            ExcepcionNoControlada
        End Enum

        ''' <summary>
        ''' With no setter, only code inside the class can set this, through its hidden backing
        ''' field _TipoProblema.
        ''' </summary>
        Public ReadOnly Property TipoProblema As TipoProblemaE

        Public Sub New(paramMensaje As String, paramInnerException As Exception, paramTipoProblema As TipoProblemaE)
            MyBase.New(paramMensaje, paramInnerException)
            ' The message and inner exception go to Exception; the problem kind is kept here.
            Me._TipoProblema = paramTipoProblema
        End Sub

    End Class

End Namespace
