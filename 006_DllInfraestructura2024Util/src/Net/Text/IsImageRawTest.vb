' Runs fixed cases through IsImageRaw.IsRaw and builds a text report with one OK or Error line per
' case; the shared Test method writes into a StringWriter and returns its text.
Namespace Net.Text
  Public Class IsImageRawTest

    Public Shared Function Test() As String

      Dim resultadoCadena As String

      Using salida As New System.IO.StringWriter()
        salida.WriteLine("Test de la clase [IsImageRaw]")

        ' IsRaw returns False for Nothing instead of throwing, so this case expects False.
        If (False = Dll_Infraestructura2024.Util.Net.IsImageRaw.IsRaw(Nothing)) Then
          salida.WriteLine("(1) Prueba Nothing  ...... OK")
        Else
          salida.WriteLine("(1) Prueba Nothing  ...... Error")
        End If

        ' The file need not exist, because IsRaw reads only the Extension of the FileInfo.
        Dim nombre1 = New System.IO.FileInfo("uno.uno")

        If (False = Dll_Infraestructura2024.Util.Net.IsImageRaw.IsRaw(nombre1)) Then
          salida.WriteLine("(2) Prueba no es Raw  .... OK")
        Else
          salida.WriteLine("(2) Prueba no es Raw  .... Error")
        End If

        ' Lowercase ".raw" still matches because IsRaw upper-cases the extension before comparing.
        Dim nombre2 = New System.IO.FileInfo("dos.raw")

        If Dll_Infraestructura2024.Util.Net.IsImageRaw.IsRaw(nombre2) Then
          salida.WriteLine("(3) Prueba si es raw  .... OK")
        Else
          salida.WriteLine("(3) Prueba si es raw  .... Error")
        End If

        Dim nombre3 = New System.IO.FileInfo("tres.arw")

        If Dll_Infraestructura2024.Util.Net.IsImageRaw.IsRaw(nombre3) Then
          salida.WriteLine("(4) Prueba si es arw  .... OK")
        Else
          salida.WriteLine("(4) Prueba si es arw  .... Error")
        End If

        ' ".cr2" is handled in the same Case branch as ".RAW" inside IsRaw.
        Dim nombre4 = New System.IO.FileInfo("tres.cr2")

        If Dll_Infraestructura2024.Util.Net.IsImageRaw.IsRaw(nombre4) Then
          salida.WriteLine("(4) Prueba si es cr2  .... OK")
        Else
          salida.WriteLine("(4) Prueba si es cr2  .... Error")
        End If

        salida.Flush()
        ' The report is read before End Using disposes the writer.
        resultadoCadena = salida.ToString
      End Using

      Return resultadoCadena
    End Function
  End Class

End Namespace
