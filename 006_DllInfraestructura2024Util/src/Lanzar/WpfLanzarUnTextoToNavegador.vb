' Writes a caller's text into a temporary HTML page, opens that page in the default browser and
' then deletes it. MostarTextoToNavegador derives a .html file name from a system temp file name,
' builds the page in memory, gives it to FileSaveTxtGalvarel2024 to write and to
' LanzarLinkProcessStartGalvarel to open. Each step is also written to a report StringWriter. The
' Finally block always waits a second and removes the file, and the directory too if it was
' created here. The report comes back in the ValidationResult when CanExecute is False or an
' exception occurs, and is logged only for an exception.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.Log

Namespace Lanzar
'''<summary>
''' Muestra un texto en el navegador por defecto
''' </summary>
Public NotInheritable Class WpfLanzarUnTextoToNavegador

    ''' <summary>
    ''' Constructor Privado de la CLase
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Forwards to WpfLanzarNavegadorPorDefecto; any exception is rethrown unchanged with its
    ''' original stack trace.
    ''' </summary>
    Public Shared Sub TryLanzarNavegadorPorDefecto()
        Try
            WpfLanzarNavegadorPorDefecto.TryLanzarNavegadorPorDefecto()
        Catch ex As Exception
            Throw
        End Try
        '
    End Sub
    '
    Public Shared Function MostarTextoToNavegador(paramTexto As String) As ValidationResult
        '
        'Variables de la Pila
        '
        Using reportError As New StringWriter(CultureInfo.CurrentCulture)
            ' The header lines make the report readable on its own when it is returned as the
            ' ValidationResult text or written to the error log.
            reportError.WriteLine()
            reportError.WriteLine("Clase : [{0}]", MethodInfo.GetCurrentMethod.DeclaringType.Name)
            reportError.WriteLine("Se encarga de mostrar un texto txt en el navegador por defecto")
            reportError.WriteLine()
            '
            'Grabar la Pagina HTML en el Fichero Temporal
            '
            Dim fichero As FileInfo = Nothing
            ' Set only when this method created the directory, so that Finally never removes a
            ' directory that existed before the call.
            Dim bHayQueBorrarDirectorioTemporal As Boolean = False
            Dim dt As DirectoryInfo = Nothing
            '
            Dim fueOcasionado As Boolean = False
            '
            Try
                Dim nombreFicheroTemporalCompleto As String
                Dim rutaApp As String
                Dim nombreFicheroSinExtension As String
                '
                Dim ObjetoHTML As String
                '
                reportError.WriteLine("Fichero Temporal - Obtención del nombre")
                ' GetTempFileName creates a zero-byte .tmp file and returns its unique name; only
                ' its folder and base name are kept, so a name such as tmp1234.tmp becomes
                ' tmp1234.html in the same folder.
                nombreFicheroTemporalCompleto = Path.GetTempFileName()
                reportError.WriteLine("Fichero Temporal - Obtengo la ruta de la aplicacion")
                rutaApp = Path.GetDirectoryName(nombreFicheroTemporalCompleto)
                reportError.WriteLine("Fichero Temporal - Obtención del nombre (sin extension)")
                nombreFicheroSinExtension = Path.GetFileNameWithoutExtension(nombreFicheroTemporalCompleto)
                ' The placeholder .tmp file is deleted right away because only its name is reused.
                File.Delete(nombreFicheroTemporalCompleto)
                reportError.WriteLine("Fichero Temporal - Montando nombre completo")
                fichero = New FileInfo(Path.Combine(rutaApp, nombreFicheroSinExtension & ".html"))
                reportError.WriteLine("Fichero Temporal - [{0}] ", fichero.FullName)
                '
                reportError.WriteLine("Fichero Temporal - Comprobación de existencia de la ruta")
                ' Refresh re-reads the disk so the Exists checks below reflect the current state
                ' and not data cached when the FileInfo was built.
                fichero.Refresh()
                dt = fichero.Directory
                ' The temp folder normally exists because GetTempFileName just wrote to it;
                ' creation only happens if it is missing, and the flag arms the cleanup in
                ' Finally.
                If dt.Exists = False Then
                    dt.Create()
                    bHayQueBorrarDirectorioTemporal = True
                End If
                '
                reportError.WriteLine("Fichero Temporal - Si el fichero existe borrarlo")
                ' A leftover file with the same .html name is removed so the page is written
                ' fresh.
                If fichero.Exists = True Then
                    fichero.Delete()
                End If
                '
                reportError.WriteLine("Montar una pagina HTML y escribir en ella el texto")
                ' ChrW(34) is the double quote, passed as {0} so attribute values can be quoted
                ' inside the format strings.
                Dim lComillas As String = ChrW(34)
                Using taggingHTML As New StringWriter()
                    taggingHTML.WriteLine("")
                    taggingHTML.WriteLine("<!DOCTYPE html> ")
                    taggingHTML.WriteLine("<html lang = {0}spa{0} xml:lang = {0}spa{0}>", lComillas)
                    taggingHTML.WriteLine("<head>")
                    taggingHTML.WriteLine("<meta  charset = {0}utf-8{0} />", lComillas)
                    taggingHTML.WriteLine("<title> Muestra un texto en una pagina web </title> ")
                    taggingHTML.WriteLine("<meta name = {0}viewport{0} content = {0}width=device-width, initial-scale=1.0{0} />", lComillas)
                    taggingHTML.WriteLine("<meta name = {0}description{0} content={0}Muestra un texto en una pagina web{0}>", lComillas)
                    taggingHTML.WriteLine(" <style> ")
                    taggingHTML.WriteLine("     html { ")
                    taggingHTML.WriteLine("         min-height:100%; ")
                    taggingHTML.WriteLine("         position:relative; ")
                    taggingHTML.WriteLine("     } ")
                    taggingHTML.WriteLine("")
                    taggingHTML.WriteLine("     body {margin:0; ")
                    taggingHTML.WriteLine("          background-Color:White; ")
                    taggingHTML.WriteLine("     } ")
                    taggingHTML.WriteLine()
                    taggingHTML.WriteLine("     footer { ")
                    taggingHTML.WriteLine("            background-Color:lightblue; ")
                    taggingHTML.WriteLine("            position:absolute; ")
                    taggingHTML.WriteLine("            bottom:0; ")
                    taggingHTML.WriteLine("            width:100%; ")
                    taggingHTML.WriteLine("            height:40px; ")
                    taggingHTML.WriteLine("            color:black; ")
                    taggingHTML.WriteLine("     } ")
                    taggingHTML.WriteLine(" ")
                    taggingHTML.WriteLine("     .text-center { ")
                    taggingHTML.WriteLine("         Text-align:center; ")
                    taggingHTML.WriteLine("     } ")
                    taggingHTML.WriteLine("    </style> ")
                    taggingHTML.WriteLine("</head>")
                    taggingHTML.WriteLine("<body>")
                    taggingHTML.WriteLine("")
                    taggingHTML.WriteLine("<hr />")
                    taggingHTML.WriteLine(" <!-- Inicio etiqueta PRE (C&#243;digo Coloreado con etiquetas span) --> ")
                    taggingHTML.WriteLine("<pre Class={0}Pre_Class{0}>", lComillas)
                    taggingHTML.WriteLine("")
                    '
                    If paramTexto Is Nothing Then
                        taggingHTML.WriteLine("Texto con valor Nothing")
                    Else
                        ' The text goes into the pre element as-is, with no entity conversion, so
                        ' line breaks and spacing are kept and any markup in it is interpreted by
                        ' the browser.
                        taggingHTML.WriteLine(paramTexto)
                    End If
                    '
                    taggingHTML.WriteLine("")
                    taggingHTML.WriteLine("</pre>")
                    taggingHTML.WriteLine("  <!-- /Eof etiqueta PRE --> ")
                    taggingHTML.WriteLine("")
                    taggingHTML.WriteLine("<hr />")
                    taggingHTML.WriteLine("")
                    taggingHTML.WriteLine("")
                    taggingHTML.WriteLine("<footer>")
                    ' The closing year in the footer is taken from the local clock each time the
                    ' page is built.
                    taggingHTML.WriteLine("  <p Class={0}text-center{0}>  &#169; 1997 - {1} - Ejemplo Web</p> ", lComillas, Date.Now.Year)
                    taggingHTML.WriteLine("</footer>")
                    taggingHTML.WriteLine("</body>")
                    taggingHTML.WriteLine("</html>")
                    taggingHTML.Flush()
                    ObjetoHTML = taggingHTML.ToString()
                End Using
                '
                reportError.WriteLine("Montar una pagina HTML y escribir en ella el texto - Terminado")
                '
                reportError.WriteLine("Grabar pagina HTML en el fichero temporal")
                ' The writer receives the target FileInfo and the finished HTML string, then
                ' ExecuteTrabajo performs the write; Using disposes it even if the write throws.
                Using graba As New FileSaveTxtGalvarel2024
                    graba.ValorEntradaNombreFicheroFI = fichero
                    graba.ValorEntradaTextoQueSeGraba = ObjetoHTML
                    '
                    graba.ExecuteTrabajo()
                    '
                End Using
                reportError.WriteLine("Grabar pagina HTML en el fichero temporal - Terminado")
                '
                reportError.WriteLine("Lanzar el navegador con la pagina Web")
                ' Refreshed again so the launcher is built from the file as it now is on disk.
                fichero.Refresh()
                Using vuelca As New LanzarLinkProcessStartGalvarel(fichero.FullName)
                    reportError.WriteLine("Lanzar el navegador con la pagina Web - CanExecute [{0}]", vuelca.CanExecute)
                    ' When CanExecute is False nothing is opened, and the method returns a result
                    ' marked not valid.
                    If vuelca.CanExecute Then
                        vuelca.Execute()
                        fueOcasionado = True
                        reportError.WriteLine("Lanzar el navegador con la pagina Web - Hecho")
                    Else
                        reportError.WriteLine("Lanzar el navegador con la pagina Web - PROBLEMA - No se ha hecho")
                        ' Returning here still runs Finally, so the file is deleted, but the code
                        ' after End Try is skipped, so nothing is logged.
                        Return New ValidationResult(False, reportError.ToString())
                    End If
                End Using
                '
                Threading.Thread.Sleep(1000)
                '
                ' ********* RETURN *********
                Return New ValidationResult(True, String.Empty)
                ' ********* RETURN *********
                '
            Catch ex As Exception
                ' The report names the module, class and method via reflection, so the log entry
                ' identifies its source without hard-coded names.
                reportError.WriteLine("ERROR EN: >" & MethodInfo.GetCurrentMethod.Module.Name & ">" & MethodInfo.GetCurrentMethod.DeclaringType.Name & ">" & MethodInfo.GetCurrentMethod.Name)
                reportError.WriteLine("FECHA (UTC)  : " & DateTime.Now.ToUniversalTime.ToString(CultureInfo.CurrentCulture))
                reportError.WriteLine("DESCRIPCION  : ")
                reportError.WriteLine("Proceso de lanzar un texto en el navegador por defecto")
                ' fichero is still Nothing if the failure happened before the file name was built,
                ' so an empty name is reported in that case.
                reportError.WriteLine("Problemas al cargar la página [{0}] ", If(fichero Is Nothing, String.Empty, fichero.FullName))
                reportError.WriteLine("MENSAJE DEL SISTEMA : ")
                reportError.WriteLine(ex.Message)
                reportError.Flush()
                'Este error se ocasiono dentro del trabajo
                fueOcasionado = True
            Finally
                ' Runs on every exit path, including both Return statements, which is why the
                ' temporary page is always cleaned up.
                reportError.WriteLine("Entrando en Finally ")
                Threading.Thread.Sleep(1000)
                reportError.WriteLine("Borrando fichero temporal del disco ")
                ' The file may already be gone if writing failed, so it is deleted only when it
                ' exists.
                If fichero IsNot Nothing Then
                    fichero.Refresh()
                    If fichero.Exists Then
                        fichero.Delete()
                        fichero = Nothing
                    End If
                End If
                ' The directory is removed only if this call created it and it is now empty;
                ' Delete(False) is non-recursive, so any other files keep it in place.
                reportError.WriteLine("Borrando directorio (solo) si fue creado")
                If bHayQueBorrarDirectorioTemporal Then
                    dt.Refresh()
                    If dt IsNot Nothing Then
                        If dt.Exists Then
                            If dt.GetFiles.Length = 0 Then
                                dt.Delete(False)
                            Else
                                'Si hay ficheros no lo borramos
                            End If
                        End If
                    End If
                End If
                '
            End Try
            ' Reached only after an exception, because both success and CanExecute False return
            ' from inside the Try.
            reportError.WriteLine("/Eof")
            reportError.Flush()
            Dim Salida As String = reportError.ToString
            '
            If fueOcasionado Then
                ' The complete report, timestamp and system message included, goes to the
                ' application log under this class's name.
                Using log As New LogAplicacion2020(MethodInfo.GetCurrentMethod.DeclaringType.Name)
                    log.WriteEntryError(Salida)
                End Using
            End If
            '
            Return New ValidationResult(Not fueOcasionado, Salida)
            '
        End Using
        '
    End Function


End Class
End Namespace
