Namespace Ensamblado

    Public Class WrapperClaseAssemblyInfo
        Implements IDisposable

#Region "Declaraciones Privadas"

        Private CampoFileVersionInfo As FileVersionInfo = Nothing

#End Region 'Declaraciones Privadas

        Private ReadOnly Property AccesoFileVersionInfo() As FileVersionInfo

            Get
                Try
                    If CampoFileVersionInfo Is Nothing Then

                        Using wrapper As WrapperEnsambladoGetNombre = New WrapperEnsambladoGetNombre()

                            Dim nombreCompletoStr As String = wrapper.NombreCompletoDelEnsambladoString

                            CampoFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(nombreCompletoStr)

                        End Using 'wrapper

                    End If 'CampoFileVersionInfo  Is Nothing
                Catch ex As Exception
                    Throw
                End Try
                Return CampoFileVersionInfo
            End Get

        End Property 'AccesoFileVersionInfo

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

        Public Function AssemblyProduct() As String

            Return AccesoFileVersionInfo.ProductName

        End Function 'AssemblyProduct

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

#End Region 'Propiedades Públicas

#Region "Constructores"

        Public Sub New()
            CampoFileVersionInfo = Nothing
        End Sub 'New

#End Region 'Constructores

#Region "Factory"

        Public Shared Function CreateNew() As WrapperClaseAssemblyInfo

            Return New WrapperClaseAssemblyInfo

        End Function 'CreateNew

#End Region 'Factory

#Region "Métodos Públicos"

        Public Function ToInforme() As String
            Using swInt As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                swInt.WriteLine("'  ")
                swInt.WriteLine("' ------------------------------------")
                swInt.WriteLine("'  ### Información de la clase AssemblyInfo.vb ###")
                swInt.WriteLine("' {0,-16} [{1,-20}Z]", "Fecha UTC ", System.DateTime.UtcNow)
                swInt.WriteLine("' {0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F"))
                swInt.WriteLine("'  ")
                swInt.WriteLine("' {0,-16} [{1}]", "AssemblyTitle", AssemblyTitle)
                swInt.WriteLine("' {0,-16} [{1}]", "AssemblyDescription", AssemblyDescription)
                swInt.WriteLine("' {0,-16} [{1}]", "AssemblyCompany", AssemblyCompany)
                swInt.WriteLine("' {0,-16} [{1}]", "AssemblyProduct", AssemblyProduct())
                swInt.WriteLine("' {0,-16} [{1}]", "AssemblyCopyright", AssemblyCopyright)
                swInt.WriteLine("' {0,-16} [{1}]", "AssemblyTrademark", AssemblyTrademark)
                swInt.WriteLine("'  ")
                swInt.WriteLine("'  / Eof informe ")
                swInt.WriteLine("'  ")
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

                    campoDisposedValue = True

                    'Release unmanaged and managed resources up to (but excluding) System.Object.
                    If CampoFileVersionInfo IsNot Nothing Then
                        CampoFileVersionInfo = Nothing
                    End If 'CampoFileVersionInfo IsNot Nothing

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

    End Class 'WrapperClaseAssemblyInfo

End Namespace 'Dll_Infraestructura2024.Util.Ensamblado
