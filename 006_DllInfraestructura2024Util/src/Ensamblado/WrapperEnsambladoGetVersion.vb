' Reads a file's version once, caches it and formats it through a helper. The Version property
' gets a path from WrapperEnsambladoGetNombre, reads that file's FileVersionInfo and parses its
' FileVersion string into a System.Version held in CampoVersion. The constructor reads the
' property, so the file is read when the object is created. Dispose clears the cache and sets the
' disposed flag.
Imports Interface_Dll_Pruebas
Imports Interface_Microsoft_Logging

Namespace Ensamblado
    Public Class WrapperEnsambladoGetVersion
        Implements IDisposable
        Implements IWrapperEnsambladoGetVersion


        ''' <summary>
        ''' Cache filled on the first read of Version; Nothing means not read yet or cleared by
        ''' Dispose.
        ''' </summary>
        Private CampoVersion As Version = Nothing

        Public ReadOnly Property Version As Version Implements IWrapperEnsambladoGetVersion.Version
            Get
                ' Only the first access, or the first one after Dispose, reads the file; later
                ' calls return the cached object.
                If (CampoVersion Is Nothing) Then
                    Using InstanciaWrapper As WrapperEnsambladoGetNombre = New WrapperEnsambladoGetNombre()
                        Dim RutaEnsamblado As String = InstanciaWrapper.NombreCompletoDelEnsambladoString
                        Dim SaveVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(RutaEnsamblado)
                        ' A missing or non-numeric FileVersion makes the Version constructor
                        ' throw, so the cache stays Nothing and the next access tries again.
                        CampoVersion = New Version(SaveVersionInfo.FileVersion)
                    End Using
                End If
                Return CampoVersion
            End Get
        End Property

        Public Sub New()
            ' Reading the property here makes a bad path or version fail inside New rather than on
            ' first use.
            Dim Esto As Version = Me.Version
        End Sub

        Public Shared Function CreateNew() As WrapperEnsambladoGetVersion
            Return New WrapperEnsambladoGetVersion()
        End Function

        Public Function ToStringVersionDosCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionDosCifras
            Dim WrapperVersioninfo As String
            ' Each formatting call wraps the cached Version in a new WrapperClaseVersionInfo that
            ' is disposed right away; the other two methods follow the same pattern.
            Using InstanciaWrapper As WrapperClaseVersionInfo = New WrapperClaseVersionInfo(Me.Version)
                WrapperVersioninfo = InstanciaWrapper.ToStringVersionDosCifras()
            End Using
            Return WrapperVersioninfo
        End Function

        Public Function ToStringVersionCuatroCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionCuatroCifras
            Dim WrapperVersioninfo As String
            Using InstanciaWrapper As WrapperClaseVersionInfo = New WrapperClaseVersionInfo(Me.Version)
                WrapperVersioninfo = InstanciaWrapper.ToStringVersionCuatroCifras()
            End Using
            Return WrapperVersioninfo
        End Function

        Public Function ToStringVersionParaRutaFicherosCuatroCifras() As String Implements IWrapperEnsambladoGetVersion.ToStringVersionParaRutaFicherosCuatroCifras
            Dim WrapperVersioninfo As String
            Using InstanciaWrapper As WrapperClaseVersionInfo = New WrapperClaseVersionInfo(Me.Version)
                WrapperVersioninfo = InstanciaWrapper.ToStringVersionParaRutaFicherosCuatroCifras()
            End Using
            Return WrapperVersioninfo
        End Function

#Region "Patrón IDisposable"
        ' Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If (Not campoDisposedValue) Then
                'Si soy llamada por mí misma, libero recursos
                If (paramQuienMeLLama) Then
                    ' The flag is set only when called with True; a call with False leaves the
                    ' object usable.
                    campoDisposedValue = True
                    If (CampoVersion IsNot Nothing) Then
                        CampoVersion = Nothing
                    End If
                Else
                    'Si soy llamada por el GC libero recursos no gestionados
                End If
            End If
        End Sub

        ' Visual Basic agregó este código para implementar correctamente el patrón descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
