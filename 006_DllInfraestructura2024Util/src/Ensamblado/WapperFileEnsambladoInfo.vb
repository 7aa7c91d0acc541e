Namespace Ensamblado

    ''' <summary>
    ''' Even several exceptions must be handled for this 'EnsambladoDesdeEnsambladoInfo' method. Like for intanca [FileNotFound] or [UnauthorizedAccess] if the application can not alter the location process should be launched
    ''' </summary>
    <Obsolete("Usar [WrapperEnsambladoGetNombre] o [WrapperEnsambladoGetVersion]")>
    Public Class WapperFileEnsambladoInfo

        Implements IDisposable

#Region "Declaraciones Privadas"

        Private campoEnsambladoEnEjecucionAssembly As System.Reflection.Assembly = Nothing
        Private CampoFileVersionInfoAssembly As System.Diagnostics.FileVersionInfo = Nothing
        Private CampoNombreCompletoDelEnsambladoString As String = String.Empty
        Private CampoSoloRutaDelEnsambladoString As String = String.Empty


        ''' <summary>
        ''' Caches the folder of this library's assembly. Throws FileNotFoundException when Location
        ''' is empty, or when no directory can be taken from it.
        ''' </summary>
        Private Function ObtenerRutaDelEnsamblado() As String

            If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then

                If String.IsNullOrWhiteSpace(CampoNombreCompletoDelEnsambladoString) Then
                    CampoNombreCompletoDelEnsambladoString = System.Reflection.Assembly.GetExecutingAssembly().Location
                    If String.IsNullOrWhiteSpace(CampoNombreCompletoDelEnsambladoString) Then Throw New System.IO.FileNotFoundException("No he podido cargar el nombre del ensamblado")
                End If
                If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then
                    CampoSoloRutaDelEnsambladoString = System.IO.Path.GetDirectoryName(CampoNombreCompletoDelEnsambladoString)
                    If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then Throw New System.IO.FileNotFoundException("No he podido calcular (extraer) la ruta del ensamblado")
                End If

            End If
            Return CampoSoloRutaDelEnsambladoString
        End Function

#End Region

#Region "Constructores"

        Public Sub New()
            ' GetExecutingAssembly is the assembly holding this class, which is this library's DLL
            ' and not the entry executable.
            Me.New(ensambladoEnEjecucion:=System.Reflection.Assembly.GetExecutingAssembly())
        End Sub

        ''' <summary>
        ''' ensambladoEnEjecucion must not be Nothing and must have a file on disk. The version data
        ''' is read at once, so a bad assembly makes construction throw instead of a later read.
        ''' </summary>
        Public Sub New(ByVal ensambladoEnEjecucion As System.Reflection.Assembly)
            campoEnsambladoEnEjecucionAssembly = ensambladoEnEjecucion
            Try
                If CampoFileVersionInfoAssembly Is Nothing Then
                    CampoFileVersionInfoAssembly = System.Diagnostics.FileVersionInfo.GetVersionInfo(campoEnsambladoEnEjecucionAssembly.Location)
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub 'New

#End Region 'Constructores

#Region "Propiedades Privadas"

        Public Function FileVersionInfo() As System.Diagnostics.FileVersionInfo
            Try
                ' Refills the cache if it was cleared. After Dispose the assembly field is Nothing
                ' too, so a call here then fails with NullReferenceException.
                If CampoFileVersionInfoAssembly Is Nothing Then
                    CampoFileVersionInfoAssembly = System.Diagnostics.FileVersionInfo.GetVersionInfo(campoEnsambladoEnEjecucionAssembly.Location)
                End If
            Catch ex As Exception
                Throw
            End Try
            Return CampoFileVersionInfoAssembly
        End Function 'FileVersionInfo

#End Region 'Propiedades Privadas

#Region "Propiedades Públicas"

        Public Function EnsambladoSoloNombreSinExtension() As String
            ' All name parts come from FileVersionInfo.FileName, the full path read in the
            ' constructor. Example: C:\App\Lib.dll gives Lib, C:\App with no trailing separator,
            ' and .dll.
            Return System.IO.Path.GetFileNameWithoutExtension(Me.FileVersionInfo.FileName)
        End Function 'EnsambladoSoloNombreSinExtension

        Public Function EnsambladoRutaNombreYExtension() As String
            Return Me.FileVersionInfo.FileName
        End Function 'EnsambladoRutaNombreYExtension

        Public Function EnsambladoSoloRuta() As String
            Return System.IO.Path.GetDirectoryName(Me.FileVersionInfo.FileName)
        End Function 'EnsambladoSoloRuta

        Public Function EnsambladoExtension() As String
            Return System.IO.Path.GetExtension(Me.FileVersionInfo.FileName)
        End Function 'EnsambladoExtension

        Public Function EnsambladoFechaCreacion() As String
            Try

                Dim fI As System.IO.FileInfo = New System.IO.FileInfo(Me.FileVersionInfo.FileName)

                Dim fechaLocal As DateTime = fI.CreationTime
                fechaLocal = fechaLocal.ToLocalTime()
                ' Formatted with the current culture, so the text differs between machines with
                ' different regional settings.
                Return fechaLocal.ToString(System.Globalization.CultureInfo.CurrentCulture)

            Catch ex As Exception
                Throw
            End Try
        End Function 'EnsambladoFechaCreacion


#End Region 'Propiedades Públicas

#Region "Métodos Públicos"

        Public Function ToInforme() As String
            Using swInt As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                swInt.WriteLine(" ")
                swInt.WriteLine("------------------------------------")
                swInt.WriteLine(" ### Información del EnsambladoInfo ###")
                ' The UTC value is padded to 20 characters and followed by a literal Z. Labels
                ' longer than 16 characters are not cut, so their brackets do not line up.
                swInt.WriteLine("{0,-16} [{1,-20}Z]", "Fecha UTC ", System.DateTime.UtcNow)
                swInt.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F"))
                swInt.WriteLine(" ")
                swInt.WriteLine("{0,-16} [{1}]", "EnsambladoFechaCreacion", EnsambladoFechaCreacion())
                swInt.WriteLine("{0,-16} [{1}]", "EnsambladoRutaNombreYExtension", EnsambladoRutaNombreYExtension())
                swInt.WriteLine("{0,-16} [{1}]", "EnsambladoSoloNombreSinExtension", EnsambladoSoloNombreSinExtension())
                swInt.WriteLine("{0,-16} [{1}]", "EnsambladoSoloRuta", EnsambladoSoloRuta())
                swInt.WriteLine("{0,-16} [{1}]", "EnsambladoExtension", EnsambladoExtension())
                swInt.WriteLine(" ")
                swInt.WriteLine("' / Eof informe ")
                swInt.WriteLine(" ")
                swInt.Flush()
                Return swInt.ToString
            End Using 'swInt
        End Function 'ToInforme

#End Region 'Métodos Públicos

#Region "Miembros de IDisposable"

        Private campoDisposedValue As Boolean   '= false;
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Dispose(disposing As Boolean) se ejecuta en dos distintos contextos. Si paramQuienMeLLama valor true entonces el método se ha 
        '''  invocado desde el código del propio usuario. En este caso, los objetos administrados y no administrados pueden liberarse. 
        ''' Si paramQuienMeLLama vale false, al objeto quienMeLLama finalizado por el administrador de memoria en segundo plano.
        ''' En este caso, sólo deberían liberarse los recursos no administrados.
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks>
        ''' Non-virtual, Dispose()-method, disposing-method and finalizer-method.
        ''' </remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                If paramQuienMeLLama Then

                    ' The flag is set only when disposing is True.
                    campoDisposedValue = True

                    'Release unmanaged and managed resources up to (but excluding) System.Object.
                    If CampoFileVersionInfoAssembly IsNot Nothing Then
                        CampoFileVersionInfoAssembly = Nothing
                    End If 'CampoFileVersionInfoAssembly IsNot Nothing

                    If campoEnsambladoEnEjecucionAssembly IsNot Nothing Then
                        campoEnsambladoEnEjecucionAssembly = Nothing
                    End If 'campoEnsambladoEnEjecucionAssembly IsNot Nothing

                Else
                    'No counterpart in unmanaged code.
                End If
            End If
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            'Do not change this code. 
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'Miembros de IDisposable

    End Class 'WapperFileEnsambladoInfo

End Namespace 'Dll_Infraestructura2024.Util.Ensamblado
