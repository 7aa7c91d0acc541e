' Declares a disposable path builder. It exposes four read-only folder paths, a factory that picks
' a path by GeneradorRutaTipoDeRutaE, and a trailing-separator helper.
Option Explicit On
Option Strict On

Namespace Ensamblado
Public Interface IGeneradorRutaFichero2024
  Inherits IDisposable

#Region "Propiedades"
  ReadOnly Property GetRutaEnCarpetaAplicacion As String
  ReadOnly Property GetRutaEnCarpetaAplicacionDatosPrograma As String
  ReadOnly Property GetRutaEnCarpetaAplicacionDatosProgramaVersion As String
  ReadOnly Property GetRutaEnCaretaTemporal As String

#End Region

#Region "Métodos"
  Function FabricaRutas(paramTipoDeRutaE As GeneradorRutaTipoDeRutaE) As String
  Function PonerSeparadorFinalRuta(paramRuta As String) As String
#End Region

End Interface
End Namespace
