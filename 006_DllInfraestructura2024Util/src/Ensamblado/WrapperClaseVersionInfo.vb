Namespace Ensamblado

    <Serializable()>
    Friend Class WrapperClaseVersionInfo

        Implements IDisposable

#Region "Declaraciones Privadas"

        ''' <summary>
        ''' Set once in a constructor and never changed afterwards.
        ''' </summary>
        Private ReadOnly campoVersionInterna As System.Version = Nothing

#End Region 'Declaraciones Privadas

#Region "Propiedades Públicas"

        Public ReadOnly Property Version() As System.Version

            Get
                Return campoVersionInterna
            End Get
        End Property

#End Region 'Propiedades Públicas

#Region "Constructores"

        ''' <summary>
        ''' Negative parts are raised to zero because System.Version rejects negative components
        ''' with ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub New(ByVal major As Int32, ByVal minor As Int32, ByVal build As Int32, ByVal revision As Int32)

            If major < 0 Then
                major = 0
            End If 'major < 0

            If minor < 0 Then
                minor = 0
            End If 'minor < 0

            If build < 0 Then
                build = 0
            End If 'build < 0

            If revision < 0 Then
                revision = 0
            End If 'revision < 0

            campoVersionInterna = New System.Version(major, minor, build, revision)

        End Sub 'New

        ''' <summary>
        ''' version must not be Nothing. A two-part version has Build and Revision of -1, which the
        ''' clamping turns into 0. Example: 1.2 is stored as 1.2.0.0.
        ''' </summary>
        Public Sub New(ByVal version As System.Version)
            MyClass.New(version.Major, version.Minor, version.Build, version.Revision)
        End Sub

        ''' <summary>
        ''' No clamping here. Unparsable text throws. Text 1.2 keeps Build and Revision at -1, so
        ''' ToString gives 1.2.
        ''' </summary>
        Public Sub New(ByVal version As String)
            Try
                campoVersionInterna = New System.Version(version)
            Catch ex As Exception
                Throw
            End Try
        End Sub

#End Region 'Constructores

#Region "Métodos Públicos"

        Public Function ToStringVersionDosCifras() As String
            Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "V.: {0}.{1}", campoVersionInterna.Major, campoVersionInterna.Minor)
        End Function 'ToStringVersionDosCifras

        Public Function ToStringVersionCuatroCifras() As String
            Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "V.: {0}.{1}.{2}.{3}", campoVersionInterna.Major, campoVersionInterna.Minor, campoVersionInterna.Build, campoVersionInterna.Revision)
        End Function 'ToStringVersionCuatroCifras

        ''' <summary>
        ''' Underscores take the place of dots so the result can serve as a single folder name.
        ''' </summary>
        Public Function ToStringVersionParaRutaFicherosCuatroCifras() As String
            Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0}_{1}_{2}_{3}", campoVersionInterna.Major, campoVersionInterna.Minor, campoVersionInterna.Build, campoVersionInterna.Revision)

        End Function 'ToStringVersionParaRutaFicherosCuatroCifras

        Public Overrides Function ToString() As String
            Return campoVersionInterna.ToString
        End Function 'ToString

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

                    ' Only the flag changes, so Version stays readable after Dispose.
                    campoDisposedValue = True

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

    End Class 'WrapperClaseVersionInfo

End Namespace 'Dll_Infraestructura2024.Util.Ensamblado
