' Names the kinds of folder a generated file path can target.
Namespace Ensamblado
Public Enum GeneradorRutaTipoDeRutaE
  None = 0
  EnCarpetaEjecutable = 1
  EnCarpetaDatosPrograma = 2
  EnCarpetaVersion = 3
  EnCarpetaTemporal = 4
End Enum
End Namespace
