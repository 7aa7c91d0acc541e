' Exercises GeneradorNombreFicheroParaCopias against a real folder and returns a text report. It
' makes sure a seed file exists, then repeatedly asks the generator for a copy name and reads the
' result from NombreCompletoFicheroGeneradoFileInfo. Each name is compared with the expected one
' and a file is written at that path, so every later request meets one more existing copy. A
' second phase starts from an existing copy, then from the newest generated copy, to check how
' names grow. Files the test created, and the folder if it made it, are deleted at the end.
Imports Dll_Infraestructura2024.Util.IO.Generadores
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading

Namespace IO.Generadores
Public Class GeneradorNombreFicheroParaCopiasTest

  ''' <summary>
  ''' Mismatches are only written to the report, never thrown, so the caller must look for
  ''' "Problema" blocks; an I/O exception ends the run before the cleanup below.
  ''' </summary>
  Public Shared Function Test() As String
    ' Pause in milliseconds taken after file writes and after every delete.
    Dim MilisegundosEspera As Integer = 100

    ' One generator instance serves every request below; it and the report writer are disposed
    ' when the function returns.
    Using Generador As New GeneradorNombreFicheroParaCopias
      Using Salida As New StringWriter(CultureInfo.CurrentCulture)
        Dim Lista As New List(Of FileInfo)
        Dim NvoFicheroFI As FileInfo
        Salida.WriteLine("Iniciando el test de la clase {0}", MethodBase.GetCurrentMethod.DeclaringType.Name)
        Salida.WriteLine("Fecha y hora                  {0}", Date.Now.ToString("u", CultureInfo.CurrentCulture))
        Salida.WriteLine("--------------------------------------------------")
        ' Fixed path; its folder is created when missing, but the drive itself must exist and be
        ' writable.
        Dim ficheroInicial As New FileInfo("F:\Borrar\Pruebas\borrar.jms")
        Dim dirInicial As DirectoryInfo = ficheroInicial.Directory
        ' True only when this run created the folder, so only then is it removed at the end.
        Dim b_Borrardirectorio As Boolean = False 'Esta sera una variable de control para saber si tenemos que borrar el directorio
        ' A seed file that already exists is neither rewritten nor added to Lista, so the cleanup
        ' leaves it in place.
        If (ficheroInicial.Exists = False) Then
          If (dirInicial.Exists = False) Then
            dirInicial.Create()
            Salida.WriteLine("Creando el directorio {0}", dirInicial.FullName)
            b_Borrardirectorio = True
          End If
          ' Append mode creates the file when absent, so writing is what makes each name exist on
          ' disk.
          Using Esc As StreamWriter = New StreamWriter(ficheroInicial.FullName, True)
            Esc.Write("Hola caracola")
          End Using
          Lista.Add(ficheroInicial)
        End If
        ' The generator only computes the name; the test writes the file itself further down.
        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)
        ' First request with no copies present: "borrar.jms" is expected to give "borrar -
        ' copia.jms".
        If NvoFicheroFI.Name <> "borrar - copia.jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia.jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        ' Now "borrar - copia.jms" exists, so the expected name moves to the numbered form
        ' starting at (2); each later request expects the next number.
        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (2).jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (2).jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (3).jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (3).jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (4).jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (4).jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (5).jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (5).jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        '2022.02.14

        ficheroInicial = New FileInfo("F:\Borrar\Pruebas\borrar - copia (3).jms")
        ' With the source set to the existing "borrar - copia (3).jms", the expected result
        ' appends " - copia" to its whole base name.
        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (3) - copia.jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (3) - copia.jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        ' Same source again: because "borrar - copia (3) - copia.jms" now exists, the expected
        ' name raises the bracketed counter to (4) instead of adding a new one.
        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (4) - copia.jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (4) - copia.jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (5) - copia.jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (5) - copia.jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        ' From here the newest generated copy becomes the source, so each step is expected to add
        ' one more " - copia".
        ficheroInicial = NvoFicheroFI
        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (5) - copia - copia.jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (5) - copia - copia.jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        ficheroInicial = NvoFicheroFI
        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (5) - copia - copia - copia.jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (5) - copia - copia - copia.jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        ' Source kept and its copy already written, so again the bracketed counter is expected to
        ' rise, from (5) to (6).
        Generador.GenerarNombreFicheroParaCopia(ficheroInicial)
        NvoFicheroFI = Generador.NombreCompletoFicheroGeneradoFileInfo
        If NvoFicheroFI.Name <> "borrar - copia (6) - copia - copia - copia.jms" Then
          Salida.WriteLine("-------- Problema --------")
          Salida.WriteLine("Nombre Inicial        {0}", ficheroInicial.Name)
          Salida.WriteLine("Nombre Esperado       {0}", "borrar - copia (6) - copia - copia - copia.jms")
          Salida.WriteLine("Nombre Generado       {0}", NvoFicheroFI.Name)
        End If
        Thread.Sleep(MilisegundosEspera)
        Using Esc As StreamWriter = New StreamWriter(NvoFicheroFI.FullName, True)
          Esc.Write("Hola caracola")
        End Using
        Lista.Add(NvoFicheroFI)

        'Para terminar me voy a quitar las copias
        For Each Fichero As FileInfo In Lista
          If System.IO.File.Exists(Fichero.FullName) Then
            System.IO.File.Delete(Fichero.FullName)
            Thread.Sleep(MilisegundosEspera)
          End If
        Next

        'Me voy a quitar /borrar el directorio
        If b_Borrardirectorio = True Then
          Salida.WriteLine("Eliminado directorio  {0}", dirInicial.FullName)
          ' DirectoryInfo.Delete without recursion succeeds only if the loop above left the folder
          ' empty.
          dirInicial.Delete()
        End If

        Salida.WriteLine("Terminado")
        Salida.Flush()
        ' Returns the whole report: header, any "Problema" blocks, a folder-removal line when
        ' applicable, and "Terminado".
        Return Salida.ToString
      End Using
    End Using
  End Function
End Class
End Namespace
