Namespace Ensamblado

    ''' <inheritdoc cref="IWrapperEnsambladoGetNombre"/>
    Public Class WrapperEnsambladoGetNombre

        Implements IWrapperEnsambladoGetNombre

#Region "Campos privados"

        ''' <summary>
        ''' Empty, blank or Nothing all count as not yet read. Dispose sets Nothing, so a later read
        ''' fetches Location again.
        ''' </summary>
        Private CampoNombreCompletoDelEnsambladoString As String = String.Empty

#End Region 'Campos privados

#Region "Propiedades públicas"

        Public ReadOnly Property NombreCompletoDelEnsambladoString As String Implements IWrapperEnsambladoGetNombre.NombreCompletoDelEnsambladoString
            Get
                If String.IsNullOrWhiteSpace(CampoNombreCompletoDelEnsambladoString) Then
                    ' GetExecutingAssembly is the assembly holding this code, which is this
                    ' library's DLL. Location is empty for an assembly loaded from bytes or from a
                    ' single-file bundle, and then FileNotFoundException is thrown.
                    CampoNombreCompletoDelEnsambladoString = System.Reflection.Assembly.GetExecutingAssembly().Location
                    If String.IsNullOrWhiteSpace(CampoNombreCompletoDelEnsambladoString) Then Throw New System.IO.FileNotFoundException("No he podido cargar el nombre del ensamblado")
                End If
                Return CampoNombreCompletoDelEnsambladoString
            End Get

        End Property 'NombreCompletoDelEnsambladoString

        Public ReadOnly Property NombreCompletoDelEnsambladoFI As System.IO.FileInfo Implements IWrapperEnsambladoGetNombre.NombreCompletoDelEnsambladoFI
            Get
                Dim nombreC As String

                nombreC = NombreCompletoDelEnsambladoString

                Try
                    Dim FI As System.IO.FileInfo = Nothing

                    If Not String.IsNullOrWhiteSpace(nombreC) Then
                        FI = New System.IO.FileInfo(nombreC)
                    End If 'Not String.IsNullOrWhiteSpace(nombreC)

                    Return FI

                Catch ex As Exception
                    Throw
                End Try
            End Get
        End Property 'NombreCompletoDelEnsambladoFI

        Public ReadOnly Property SoloNombreSinExtensionEnsambladoString As String Implements IWrapperEnsambladoGetNombre.SoloNombreSinExtensionEnsambladoString
            Get
                Dim tmp As String

                tmp = NombreCompletoDelEnsambladoString

                ' Example: C:\App\Lib.dll gives Lib.
                Return System.IO.Path.GetFileNameWithoutExtension(tmp)

            End Get
        End Property 'SoloNombreSinExtensionEnsambladoString

        Public ReadOnly Property SoloRutaDelEnsamblado As String Implements IWrapperEnsambladoGetNombre.SoloRutaDelEnsamblado
            Get
                Dim tmp As String = NombreCompletoDelEnsambladoString
                ' GetDirectoryName returns the folder without a trailing separator, so one is
                ' added below. Example: C:\App\Lib.dll gives C:\App\.
                Dim final As String = System.IO.Path.GetDirectoryName(tmp)

                If (Not final.EndsWith(System.IO.Path.DirectorySeparatorChar)) AndAlso
                   (Not final.EndsWith(System.IO.Path.AltDirectorySeparatorChar)) Then
                    final &= System.IO.Path.DirectorySeparatorChar
                End If 'Not final.EndsWith(Path.DirectorySeparatorChar)

                Return final

            End Get
        End Property 'SoloRutaDelEnsamblado

#End Region 'Propiedades públicas

#Region "Constructores"

        Public Sub New()
            ' Reading the name here makes construction itself throw FileNotFoundException when the
            ' assembly has no location, instead of on first use.
            Dim tmp As String = NombreCompletoDelEnsambladoString
        End Sub

#End Region 'Constructores

#Region "Funciones públicas"


        Public Shared Function CreateNew() As WrapperEnsambladoGetNombre

            Return New WrapperEnsambladoGetNombre

        End Function 'CreateNew

#End Region 'Funciones públicas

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
                    CampoNombreCompletoDelEnsambladoString = Nothing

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

    End Class 'WrapperEnsambladoGetNombre

End Namespace 'Dll_Infraestructura2024.Util.Ensamblado
