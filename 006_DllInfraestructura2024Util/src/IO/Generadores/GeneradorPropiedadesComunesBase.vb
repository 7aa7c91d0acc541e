' Holds the state shared by file-name generators: the generated full path as a string and,
' optionally, the FileInfo it came from. Callers or derived classes set the path through either
' generation method. NombreCompletoFicheroGeneradoFileInfo converts the stored string back to a
' FileInfo on each read. Dispose clears the stored values, after which the generated-name property
' returns Nothing.
Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.Extension
Imports Dll_Infraestructura2024.Util.Converter.NombreFichero
Imports System.IO

Namespace IO.Generadores
Public MustInherit Class GeneradorPropiedadesComunesBase
  Implements IDisposable

  ''' <summary>
  ''' Empty or Nothing means no name has been generated yet; protected so derived generators can
  ''' write it directly.
  ''' </summary>
  Protected campoFicheroGeneradoString As String = String.Empty
  Protected campoNombreDeFicheroOriginalFI As FileInfo = Nothing

  Public ReadOnly Property NombreCompletoFicheroGeneradoFileInfo As FileInfo
    Get
      If (String.IsNullOrWhiteSpace(campoFicheroGeneradoString)) Then
        Return Nothing
      Else
        ' Converted on every read, so changes to the stored string show up at the next access.
        Return StringToFileInfoConverter.Convert(campoFicheroGeneradoString)
      End If
    End Get
  End Property

  Public ReadOnly Property NombreCompletoFicheroOriginalFileInfo As FileInfo
    Get
      Return campoNombreDeFicheroOriginalFI
    End Get
  End Property

  Protected Sub New()
    MyBase.New
  End Sub

  ''' <summary>
  ''' All three parts must be non-blank; the name goes through Path.GetFileNameWithoutExtension, so
  ''' "informe.txt" or "a\informe.txt" both give "informe". The original FileInfo is left unchanged.
  ''' </summary>
  Public Sub GenerarNombreFicheroConRutaMasNombreMasExtension(paramRuta As String, paramSoloNombreSinExtension As String, paramExtension As String)
    If (String.IsNullOrWhiteSpace(paramRuta) = True) _
    Then Throw New ArgumentException("Ruta no válida. Es [Null], [Empty ], o [WhiteSpace]", "paramRuta")
    If (String.IsNullOrWhiteSpace(paramSoloNombreSinExtension) = True) _
    Then Throw New ArgumentException("El nombre, sin extensión no válido. Es [Null], [Empty ], o [WhiteSpace]", "paramSoloNombreSinExtension")
    If (String.IsNullOrWhiteSpace(paramExtension) = True) _
    Then Throw New ArgumentException("La extensión no es válida. Es [Null], [Empty ], o [WhiteSpace]", "paramExtension")

    paramRuta = AñadirAlFinalDeLaRutaElCaracterDirectorySeparatorChar(paramRuta)
    paramSoloNombreSinExtension = Path.GetFileNameWithoutExtension(paramSoloNombreSinExtension)
    paramExtension = AñadirElPuntoInicialExtension(paramExtension)
    campoFicheroGeneradoString = Path.Combine(paramRuta, $"{paramSoloNombreSinExtension }{paramExtension}")
  End Sub

  Public Sub GenerarNombreFicheroConUnFileInfo(NombreCompletoFicheroDeseadoFileInfo As FileInfo)
    If (NombreCompletoFicheroDeseadoFileInfo Is Nothing) _
    Then Throw New ArgumentNullException("NombreCompletoFicheroDeseadoFileInfo", "El objeto FileInfo tiene un valor [Null]")
    ' Here the original and generated names are the same path until a derived class changes the
    ' string.
    campoNombreDeFicheroOriginalFI = NombreCompletoFicheroDeseadoFileInfo
    campoFicheroGeneradoString = NombreCompletoFicheroDeseadoFileInfo.FullName
  End Sub

  ''' <summary>
  ''' Shared wrappers give derived generators access to the directory and extension helpers through
  ''' the base class.
  ''' </summary>
  Protected Friend Shared Function AñadirAlFinalDeLaRutaElCaracterDirectorySeparatorChar(paramUnaRuta As String) As String
    Return UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramUnaRuta)
  End Function

  Protected Friend Shared Function QuitarElPuntoInicialExtension(paramUnaExtension As String) As String
    Return UtilExtension.ExtensionQuitarElPuntoInicial(paramUnaExtension)
  End Function

  Protected Friend Shared Function AñadirElPuntoInicialExtension(paramUnaExtension As String) As String
    Return UtilExtension.ExtensionAñadirElPuntoInicial(paramUnaExtension)
  End Function

  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return campoDisposedValue
    End Get
  End Property

  Private campoDisposedValue As Boolean
  Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
    If campoDisposedValue = False Then
      ' Flag set before cleanup, so later calls return at once; the path string is cleared on both
      ' branches, the FileInfo only when called from Dispose().
      campoDisposedValue = True
      If (paramQuienMeLLama = True) Then
        'liberar recursos gestionados explícitamente
        If campoNombreDeFicheroOriginalFI IsNot Nothing _
        Then campoNombreDeFicheroOriginalFI = Nothing
      End If

      campoFicheroGeneradoString = Nothing
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' No cambie este código. Coloque el código de limpieza en el método "Dispose(disposing As Boolean)".
    Dispose(paramQuienMeLLama:=True)
    GC.SuppressFinalize(Me)
  End Sub

End Class
End Namespace
