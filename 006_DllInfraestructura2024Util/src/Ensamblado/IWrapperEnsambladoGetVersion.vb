' Declares a disposable holder of a Version with three string renderings: four-part, two-part, and
' a four-part form for file paths.
Option Explicit On
Option Strict On


Namespace Ensamblado
Public Interface IWrapperEnsambladoGetVersion
  Inherits IDisposable

#Region "Propiedades"
  ReadOnly Property Version As Version
#End Region
#Region "Métodos"
  Function ToStringVersionCuatroCifras() As String
  Function ToStringVersionDosCifras() As String
  Function ToStringVersionParaRutaFicherosCuatroCifras() As String
#End Region
End Interface
End Namespace
