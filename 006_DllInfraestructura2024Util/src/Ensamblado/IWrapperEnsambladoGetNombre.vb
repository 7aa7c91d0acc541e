' Declares a disposable source of an assembly file's identity: a FileInfo, a full path, a bare
' name without extension, and a directory.
Option Explicit On
Option Strict On

Imports System.IO

Namespace Ensamblado
Public Interface IWrapperEnsambladoGetNombre
  Inherits IDisposable

#Region "Propiedades"
  ReadOnly Property NombreCompletoDelEnsambladoFI As FileInfo
  ReadOnly Property NombreCompletoDelEnsambladoString As String
  ReadOnly Property SoloNombreSinExtensionEnsambladoString As String
  ReadOnly Property SoloRutaDelEnsamblado As String

#End Region
End Interface
End Namespace
