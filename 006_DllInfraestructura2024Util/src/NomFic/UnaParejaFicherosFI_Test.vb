' Builds a UnaParejaFicherosFI from two file paths, validates it and records its report, then
' clones it and records the clone's report, returning the collected text.
Imports System.IO
Namespace NomFic
Public Class UnaParejaFicherosFI_Test

  Public Function Test() As String
    Dim Salida As String
    Using Sw As New StringWriter
      Sw.WriteLine("Inicio")

      ' Constructing a FileInfo does not touch the disk, so these paths need not exist.
      Dim FichUno As String = "D:/uno/dos/tres.txt"
      Dim FichDos As String = "D:/cuatro/cinco/seis.txt"
      Sw.WriteLine("File01 [{0}]", FichUno)
      Sw.WriteLine("File02 [{0}]", FichDos)

      Dim Par As New UnaParejaFicherosFI
      Par.FicheroViejoFI = New FileInfo(FichUno)
      Par.FicheroNuevoFI = New FileInfo(FichDos)
      Par.Validate()
      Sw.WriteLine(Par.ToInforme)
      Sw.WriteLine("----------------------------------")

      Sw.WriteLine("Inicio proceso Copy")
      Dim Par2 As New UnaParejaFicherosFI
      Par2 = Par.Clone
      Sw.WriteLine(Par2.ToInforme)
      Sw.WriteLine("----------------------------------")

      Sw.Flush()
      Salida = Sw.ToString
    End Using
    Return Salida
  End Function

End Class
End Namespace
