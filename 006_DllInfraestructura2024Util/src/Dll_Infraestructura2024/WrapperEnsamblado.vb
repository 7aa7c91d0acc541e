' Lazily computes and caches facts about the assembly that contains this class: its file location,
' its directory and its FileVersionInfo. Each getter fills its field on first use and returns the
' cached value afterwards. The version getter obtains the location through the name getter, and
' the directory getter fills the name field itself when that is still blank. Dispose only clears
' the cached fields and sets the disposed flag.
Option Explicit On
Option Infer Off
Option Strict On


Imports Dll_Infraestructura2024.Util
Imports System.IO
Imports System.Diagnostics
Imports System.Reflection


Namespace Global.Dll_Infraestructura2024
''' <summary>
''' Ensambla toda la información de un 'Ensamblado' a un objeto el cuál ayuda al programador a operar con sus propiedades.<br/> 
''' </summary>
''' <remarks>
''' Dos formas de instanciar esta clase: <br/>
''' [1]. Sólo con el constructor por defecto <br/>
'''   Private lWrapperEnsamblado as new WrapperEnsamblado<br/>
''' [2]. Con el patrón [CreateNew]<br/>
'''   lWrapper = WrapperEnamblado.CreateNew() 'patrón [Factory]
''' </remarks>
<Obsolete("Usar WrapperEnsambladoGetNombre")>
Public Class WrapperEnsamblado
  Implements IDisposable

#Region "Campos"
  ''' <summary>
  ''' Cache fields. Blank strings and Nothing mean "not computed yet", which is what the getters
  ''' test for.
  ''' </summary>
  Private CampoEnsambladoEnEjecucionAssembly As Assembly = Nothing
  Private CampoFileVersionInfoAssembly As FileVersionInfo = Nothing
  Private CampoNombreCompletoDelEnsambladoString As String = String.Empty
  Private CampoSoloRutaDelEnsambladoString As String = String.Empty

#End Region

#Region "Métodos"
  ''' <summary>
  ''' GetExecutingAssembly returns the assembly holding this code, so the location is this library's
  ''' file, not the host program's executable. The value is re-read while no directory has been
  ''' cached yet.
  ''' </summary>
  Public Function ObtenerNombreCompletoDelEnsambladoString() As String
    If String.IsNullOrWhiteSpace(Me.CampoSoloRutaDelEnsambladoString) Then
      Me.CampoNombreCompletoDelEnsambladoString = System.Reflection.Assembly.GetExecutingAssembly.Location
    End If
    Return Me.CampoNombreCompletoDelEnsambladoString
  End Function

  ''' <summary>
  ''' Returns the directory part of the location and caches both values; for example, a location of
  ''' C:\App\Lib.dll gives C:\App. Throws FileNotFoundException when the location is blank, as for
  ''' an assembly loaded from bytes, or when Path.GetDirectoryName yields nothing, as for a root
  ''' path.
  ''' </summary>
  Public Function ObtenerRutaDelEnsamblado() As String
    If String.IsNullOrWhiteSpace(Me.CampoSoloRutaDelEnsambladoString) Then
      If String.IsNullOrWhiteSpace(Me.CampoNombreCompletoDelEnsambladoString) Then
        Me.CampoNombreCompletoDelEnsambladoString = System.Reflection.Assembly.GetExecutingAssembly.Location
        If String.IsNullOrWhiteSpace(Me.CampoNombreCompletoDelEnsambladoString) Then
          Throw New System.IO.FileNotFoundException("No he podido cargar el nombre del ensamblado")
        Else
          Me.CampoEnsambladoEnEjecucionAssembly = System.Reflection.Assembly.GetExecutingAssembly
        End If
      End If

      If String.IsNullOrWhiteSpace(Me.CampoSoloRutaDelEnsambladoString) Then
        Me.CampoSoloRutaDelEnsambladoString = System.IO.Path.GetDirectoryName(Me.CampoNombreCompletoDelEnsambladoString)
        If String.IsNullOrWhiteSpace(Me.CampoSoloRutaDelEnsambladoString) Then
          Throw New System.IO.FileNotFoundException("No he podido calcular (extraer) la ruta del ensamblado")
        End If
      End If
    End If

    Return Me.CampoSoloRutaDelEnsambladoString
  End Function

  ''' <summary>
  ''' Obtains the full path through ObtenerNombreCompletoDelEnsambladoString, so neither method
  ''' above needs to run first.
  ''' </summary>
  Public Function ObtenerLaVersionDelEnsamblado() As System.Diagnostics.FileVersionInfo
    ' Cached after the first read, so the file's version resource is read once per instance.
    If Me.CampoFileVersionInfoAssembly Is Nothing Then
      Me.CampoFileVersionInfoAssembly = System.Diagnostics.FileVersionInfo.GetVersionInfo(Me.ObtenerNombreCompletoDelEnsambladoString())
      If Me.CampoFileVersionInfoAssembly Is Nothing Then
        Throw New System.IO.FileNotFoundException("No he podido calcular (extraer) la ruta del ensamblado")
      End If
    End If

    Return Me.CampoFileVersionInfoAssembly
  End Function

#End Region


#Region "Constructor"


  Public Sub New()
    Me.CampoEnsambladoEnEjecucionAssembly = Nothing
    Me.CampoFileVersionInfoAssembly = Nothing
    Me.CampoNombreCompletoDelEnsambladoString = String.Empty
    Me.CampoSoloRutaDelEnsambladoString = String.Empty
  End Sub

  ''' <summary>
  ''' Factory equivalent of New, with no extra setup.
  ''' </summary>
  Public Shared Function CreateNew() As WrapperEnsamblado
    Return New WrapperEnsamblado()
  End Function

#End Region

#Region "Dispose"

  Private campoDisposedValue As Boolean
  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return Me.campoDisposedValue
    End Get
  End Property

  ''' <summary>
  ''' When called with True, sets the flag first and then drops the cached values. A second call
  ''' does nothing because of the flag. The False branch has no work, since only managed references
  ''' are held.
  ''' </summary>
  Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
    If Not Me.campoDisposedValue Then
      If paramQuienMeLLama Then
        Me.campoDisposedValue = True

        'liberar objetos
        If Not Me.CampoEnsambladoEnEjecucionAssembly Is Nothing Then
          Me.CampoEnsambladoEnEjecucionAssembly = Nothing
        End If

        If Not Me.CampoFileVersionInfoAssembly Is Nothing Then
          Me.CampoFileVersionInfoAssembly = Nothing
        End If

        Me.CampoNombreCompletoDelEnsambladoString = String.Empty
        Me.CampoSoloRutaDelEnsambladoString = String.Empty
      Else
        'Libero los objetos no manejados (si los hubiera)
      End If
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Me.Dispose(paramQuienMeLLama:=True)

    GC.SuppressFinalize(Me)
  End Sub

#End Region
End Class
End Namespace
