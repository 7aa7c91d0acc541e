Namespace Ensamblado

    ''' <summary>
    ''' Even several exceptions must be handled for this 'WrapperLecturaFicheroAssemblyInfo' method. Like for intanca [FileNotFound] or [UnauthorizedAccess] if the application can not alter the location process should be launched
    ''' </summary>
    <Obsolete("Usar [WrapperEnsambladoGetNombre] o [WrapperEnsambladoGetVersion]")>
    Public Class WrapperLecturaFicheroAssemblyInfo

        Implements IDisposable

#Region "Declaraciones Privadas"

        Private _ensambladoEnEjecucion As System.Reflection.Assembly = Nothing
        Private _fileVersionInfo As FileVersionInfo = Nothing

#End Region 'Declaraciones Privadas

#Region "Constructores"

        Public Sub New()
            Me.New(ensambladoEnEjecucion:=System.Reflection.Assembly.GetEntryAssembly)
        End Sub

        Public Sub New(ByVal ensambladoEnEjecucion As System.Reflection.Assembly)

            _ensambladoEnEjecucion = ensambladoEnEjecucion
            Try
                If _fileVersionInfo Is Nothing AndAlso _ensambladoEnEjecucion IsNot Nothing Then

                    _fileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(_ensambladoEnEjecucion.Location)

                End If
            Catch ex As Exception
                Throw
            End Try

        End Sub 'New

#End Region 'Constructores

#Region "Propiedades Privadas"

        Private ReadOnly Property EnsambladoFileInfo As System.IO.FileInfo
            Get
                Try
                    Dim FI As System.IO.FileInfo = Nothing
                    If _ensambladoEnEjecucion IsNot Nothing Then
                        If Not String.IsNullOrWhiteSpace(_ensambladoEnEjecucion.Location) Then
                            FI = New System.IO.FileInfo(_ensambladoEnEjecucion.Location)
                        End If 'Not String.IsNullOrWhiteSpace(_ensambladoEnEjecucion.Location)
                    End If '_ensambladoEnEjecucion IsNot Nothing

                    Return FI

                Catch ex As Exception
                    Throw
                End Try
            End Get
        End Property 'EnsambladoFileInfo

        Private ReadOnly Property EnsambladoFechaCompilacion As System.DateTime
            Get
                Try
                    Dim UTCCreation As DateTime = DateTime.Now

                    If _ensambladoEnEjecucion IsNot Nothing Then
                        If System.IO.File.Exists(_ensambladoEnEjecucion.Location) Then
                            UTCCreation = System.IO.File.GetCreationTimeUtc(_ensambladoEnEjecucion.Location)
                        End If 'System.IO.File.Exists
                    End If '_ensambladoEnEjecucion IsNot Nothing

                    Return UTCCreation

                Catch ex As Exception
                    Throw
                End Try
            End Get
        End Property 'EnsambladoFechaCompilacion

        Private ReadOnly Property AccesoFileVersionInfo() As FileVersionInfo
            Get
                Try
                    If _fileVersionInfo Is Nothing Then

                        _fileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(_ensambladoEnEjecucion.Location)

                    End If
                Catch ex As Exception
                    Throw
                End Try
                Return _fileVersionInfo
            End Get
        End Property 'AccesoFileVersionInfo


#End Region 'Propiedades Privadas

#Region "Propiedades Públicas"

        Public ReadOnly Property AssemblyTitle() As String

            Get
                Return AccesoFileVersionInfo.FileDescription
            End Get
        End Property 'AssemblyTitle

        Public ReadOnly Property AssemblyDescription() As String

            Get
                Return AccesoFileVersionInfo.Comments
            End Get

        End Property 'AssemblyDescription

        Public ReadOnly Property AssemblyCompany() As String

            Get
                Return AccesoFileVersionInfo.CompanyName
            End Get

        End Property 'AssemblyCompany

        Public ReadOnly Property AssemblyCopyright() As String

            Get
                Return AccesoFileVersionInfo.LegalCopyright
            End Get
        End Property 'AssemblyCopyright

        Public ReadOnly Property AssemblyTrademark() As String
            Get
                Return AccesoFileVersionInfo.LegalTrademarks
            End Get
        End Property 'AssemblyTrademark

#Region "Version"

        Public ReadOnly Property AssemblyFileVersion() As String
            Get

                Return AccesoFileVersionInfo.FileVersion

            End Get
        End Property 'AssemblyFileVersion

        Public ReadOnly Property AssemblyFileVersionFileMajorPart() As String
            Get
                Return AccesoFileVersionInfo.FileMajorPart.ToString(System.Globalization.CultureInfo.CurrentCulture)
            End Get

        End Property 'AssemblyFileVersionFileMajorPart

        Public ReadOnly Property AssemblyFileVersionFileMinorPart() As String
            Get
                Return AccesoFileVersionInfo.FileMinorPart.ToString(System.Globalization.CultureInfo.CurrentCulture)
            End Get

        End Property 'AssemblyFileVersionFileMinorPart

        Public ReadOnly Property AssemblyFileVersionFileBuildPart() As String
            Get
                Return AccesoFileVersionInfo.FileBuildPart.ToString(System.Globalization.CultureInfo.CurrentCulture)
            End Get
        End Property 'AssemblyFileVersionFileBuildPart

        Public ReadOnly Property AssemblyFileVersionFilePrivatePart() As String
            Get

                Return AccesoFileVersionInfo.FilePrivatePart.ToString(System.Globalization.CultureInfo.CurrentCulture)

            End Get
        End Property 'AssemblyFileVersionFilePrivatePart

        Public ReadOnly Property ToStringVersionDosCifras() As String
            Get
                Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "V.: {0}.{1}", Me.AssemblyFileVersionFileMajorPart, Me.AssemblyFileVersionFileMinorPart)
            End Get
        End Property 'ToStringVersionDosCifras

        Public ReadOnly Property ToStringVersionCuatroCifras() As String
            Get
                Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "V.: {0}.{1}.{2}.{3}", Me.AssemblyFileVersionFileMajorPart, Me.AssemblyFileVersionFileMinorPart, Me.AssemblyFileVersionFileBuildPart, Me.AssemblyFileVersionFilePrivatePart)
            End Get
        End Property 'ToStringVersionCuatroCifras

#End Region 'Version

#End Region 'Propiedades Públicas

#Region "Métodos Públicos"

        Public Function ToInforme() As String
            Using swInt As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                swInt.WriteLine(" ")
                swInt.WriteLine("------------------------------------")
                swInt.WriteLine(" ### Información del AssemblyInfo ###")
                swInt.WriteLine("{0,-16} [{1,-20}Z]", "Fecha UTC ", System.DateTime.UtcNow)
                swInt.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F"))
                swInt.WriteLine(" ")
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyTitle", AssemblyTitle)
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyDescription", AssemblyDescription)
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyCompany", AssemblyCompany)
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyCopyright", AssemblyCopyright)
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyTrademark", AssemblyTrademark)
                swInt.WriteLine(" ")
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyFileVersion", AssemblyFileVersion)
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyFileVersionFileMajorPart", AssemblyFileVersionFileMajorPart)
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyFileVersionFileMinorPart", AssemblyFileVersionFileMinorPart)

                swInt.WriteLine("{0,-16} [{1}]", "AssemblyFileVersionFileBuildPart", AssemblyFileVersionFileBuildPart)
                swInt.WriteLine("{0,-16} [{1}]", "AssemblyFileVersionFilePrivatePart", AssemblyFileVersionFilePrivatePart)
                swInt.WriteLine(" ")
                swInt.WriteLine("{0,-16} [{1}]", "ToStringVersionDosCifras", ToStringVersionDosCifras)
                swInt.WriteLine("{0,-16} [{1}]", "ToStringVersionCuatroCifras", ToStringVersionCuatroCifras)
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

                campoDisposedValue = True

                If paramQuienMeLLama Then

                    'Release unmanaged and managed resources up to (but excluding) System.Object.
                    If _fileVersionInfo IsNot Nothing Then
                        _fileVersionInfo = Nothing
                    End If '_fileVersionInfo IsNot Nothing

                    If _ensambladoEnEjecucion IsNot Nothing Then
                        _ensambladoEnEjecucion = Nothing
                    End If '_ensambladoEnEjecucion IsNot Nothing
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            'Do not change this code. 
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'Miembros de IDisposable

    End Class 'WrapperLecturaFicheroAssemblyInfo

End Namespace 'Dll_Infraestructura2024.Util.Ensamblado
