' Runs a manual, disk-based check of FileCopyGalvarel2021 and returns the whole report as text
' instead of asserting. Test refuses to run if any of its five file names already exists.
' Otherwise it creates the source file through CrearFicheroEnElDisco and copies it four times with
' one FileCopyGalvarel2021 instance. It then deletes whichever of the five files exists, and the
' folder too when this run created it. The field semaforoDirectorioCreado is the state the two
' methods share, and each Test call resets it.
Imports System.IO
Imports Dll_Infraestructura2024.Util.IO.Varios
Imports Dll_Infraestructura2024.Util.NomFic


Namespace IO.Test
Friend Class FileCopyGalvarel2021Test


    ''' <summary>
    ''' CrearFicheroEnElDisco sets this only when it had to create the test folder, so Test's
    ''' cleanup never removes a folder that was there before the run.
    ''' </summary>
    Private semaforoDirectorioCreado As Boolean

    Public Sub New()
    End Sub

    Public Function Test() As String


        ' Reset here so that a folder created by an earlier call does not make this call delete
        ' one that was already present.
        semaforoDirectorioCreado = False

        Using writerResultado As New StringWriter
            writerResultado.WriteLine("---")
            writerResultado.WriteLine("Test del proceso Copia de ficheros, con generación de nombres  (para copias) imitando Windows")

            writerResultado.WriteLine("---")
            writerResultado.WriteLine("Control de directorios y ficheros")

            ' The test folder need not exist, since CrearFicheroEnElDisco creates it on demand.
            ' The names follow the Windows copy pattern: base name, then " - copia", " - copia
            ' (2)" and " - copia (3)".
            Dim directorio As String = "E:\Borrar\PruebasCopy\"
            Dim nuevoFichero0Original As NombreDeFichero2020 = New NombreDeFichero2020(directorio & "uno.txt")
            Dim nuevoFichero1Copia As NombreDeFichero2020 = New NombreDeFichero2020(directorio & "LaCopia.txt")
            Dim nuevoFichero2Copia As NombreDeFichero2020 = New NombreDeFichero2020(directorio & "LaCopia - copia.txt")
            Dim nuevoFichero3Copia As NombreDeFichero2020 = New NombreDeFichero2020(directorio & "LaCopia - copia (2).txt")
            Dim nuevoFichero4Copia As NombreDeFichero2020 = New NombreDeFichero2020(directorio & "LaCopia - copia (3).txt")
            ' All five names are checked before deciding, so the report lists every conflict and
            ' not only the first.
            Dim existeAlgunFichero As Boolean = False

            If nuevoFichero0Original.Exists Then
                writerResultado.WriteLine("PROBLEMAS -> EXISTE el fichero de pruebas [{0}]", nuevoFichero0Original.FullName)
                existeAlgunFichero = True
            End If

            If nuevoFichero1Copia.Exists Then
                writerResultado.WriteLine("PROBLEMAS -> EXISTE el fichero de pruebas [{0}]", nuevoFichero1Copia.FullName)
                existeAlgunFichero = True
            End If

            If nuevoFichero2Copia.Exists Then
                writerResultado.WriteLine("PROBLEMAS -> EXISTE el fichero de pruebas [{0}]", nuevoFichero2Copia.FullName)
                existeAlgunFichero = True
            End If


            If nuevoFichero3Copia.Exists Then
                writerResultado.WriteLine("PROBLEMAS -> EXISTE el fichero de pruebas [{0}]", nuevoFichero3Copia.FullName)
                existeAlgunFichero = True
            End If

            If nuevoFichero4Copia.Exists Then
                writerResultado.WriteLine("PROBLEMAS -> EXISTE el fichero de pruebas [{0}]", nuevoFichero4Copia.FullName)
                existeAlgunFichero = True
            End If


            ' Stopping here keeps the cleanup below from deleting files that were present before
            ' the run.
            If existeAlgunFichero Then
                writerResultado.WriteLine("No se continua la ejecución del Test")
                writerResultado.Flush()
                Return writerResultado.ToString
            End If

            writerResultado.WriteLine("/Eof Control de directorios y ficheros")


            '-----------------------------------------------------
            writerResultado.WriteLine("---")
            writerResultado.WriteLine("Ejecución de las pruebas ")

            ' Creates the source file the copies read and logs what was done, or logs a problem
            ' line if the file exists.
            writerResultado.WriteLine(CrearFicheroEnElDisco(nuevoFichero0Original))

            ' Built with BorrarYCrearNuevo, so each ExecuteTrabajo deletes an existing destination
            ' before copying. Leaving the Using block disposes the instance and clears its names.
            Using instanciaCopy As FileCopyGalvarel2021 = New FileCopyGalvarel2021(nuevoFichero0Original, nuevoFichero1Copia, FileCopyGalvarel2021.AccionesSiExisteFicheroDestinoE.BorrarYCrearNuevo)
                instanciaCopy.ExecuteTrabajo()
                ' ErrorContent holds either the success message or the error report that
                ' ProcesoCopy stored; copy-loop failures reach the report this way rather than as
                ' exceptions.
                writerResultado.WriteLine(instanciaCopy.ResultadoValidacion.ErrorContent.ToString)

                '''' Cambio el nombre para que genere el número porque ya existe
                instanciaCopy.NombreFicheroDestino = nuevoFichero1Copia
                ' ExecuteTrabajo resets the stored result on each call, so each written line
                ' reflects only that run.
                instanciaCopy.ExecuteTrabajo()
                writerResultado.WriteLine(instanciaCopy.ResultadoValidacion.ErrorContent.ToString)

                '''' Cambio el nombre para que genere el número porque ya existe
                instanciaCopy.NombreFicheroDestino = nuevoFichero1Copia
                instanciaCopy.ExecuteTrabajo()
                writerResultado.WriteLine(instanciaCopy.ResultadoValidacion.ErrorContent.ToString)

                '''' Cambio el nombre para que genere el número porque ya existe
                instanciaCopy.NombreFicheroDestino = nuevoFichero1Copia
                instanciaCopy.ExecuteTrabajo()
                writerResultado.WriteLine(instanciaCopy.ResultadoValidacion.ErrorContent.ToString)

                '''' Cambio el nombre para que genere el número porque ya existe
                instanciaCopy.NombreFicheroDestino = nuevoFichero1Copia

            End Using

            writerResultado.WriteLine("/Eof Ejecución de las pruebas ")


            '-------------------------------------------------------------------------------------------------
            writerResultado.WriteLine("---")
            writerResultado.WriteLine("Borrado de ficheros de pruebas ")

            If nuevoFichero0Original.Exists Then
                nuevoFichero0Original.NombreFicheroFileInfo.Delete()
                writerResultado.WriteLine("Borrado el fichero de pruebas [{0}]", nuevoFichero0Original.FullName)
            End If

            If nuevoFichero1Copia.Exists Then
                nuevoFichero1Copia.NombreFicheroFileInfo.Delete()
                writerResultado.WriteLine("Borrado el fichero de pruebas [{0}]", nuevoFichero1Copia.FullName)
            End If

            If nuevoFichero2Copia.Exists Then
                nuevoFichero2Copia.NombreFicheroFileInfo.Delete()
                writerResultado.WriteLine("Borrado el fichero de pruebas [{0}]", nuevoFichero2Copia.FullName)
            End If


            If nuevoFichero3Copia.Exists Then
                nuevoFichero3Copia.NombreFicheroFileInfo.Delete()
                writerResultado.WriteLine("Borrado el fichero de pruebas [{0}]", nuevoFichero3Copia.FullName)
            End If

            If nuevoFichero4Copia.Exists Then
                nuevoFichero4Copia.NombreFicheroFileInfo.Delete()
                writerResultado.WriteLine("Borrado el fichero de pruebas [{0}]", nuevoFichero4Copia.FullName)
            End If

            ' Runs after the file deletions because DirectoryInfo.Delete with no argument only
            ' removes an empty directory. The flag limits this to a folder this run created.
            If Me.semaforoDirectorioCreado Then
                If nuevoFichero0Original.NombreFicheroFileInfo.Directory.Exists Then
                    '''' Existe el directorio creado para las pruebas
                    nuevoFichero0Original.NombreFicheroFileInfo.Directory.Delete()
                    writerResultado.WriteLine("Borrado el DIRECTORIO de pruebas [{0}]", nuevoFichero0Original.Ruta)
                End If
            End If

            writerResultado.WriteLine("/Eof Borrado de ficheros de pruebas ")


            writerResultado.WriteLine("/Eof Test")
            writerResultado.Flush()
            Return writerResultado.ToString

        End Using
    End Function


    ''' <summary>
    ''' Creates the given file with four lines of text and returns a log of what it did. When the
    ''' file already exists, nothing is written to disk and only the problem is logged. A missing
    ''' parent folder is created first and recorded in semaforoDirectorioCreado so that Test can
    ''' remove it later.
    ''' </summary>
    Private Function CrearFicheroEnElDisco(paramNuevoFichero As NombreDeFichero2020) As String


        Using writerResultado As New StringWriter
            If paramNuevoFichero.Exists = False Then
                If Not paramNuevoFichero.NombreFicheroFileInfo.Directory.Exists Then
                    paramNuevoFichero.NombreFicheroFileInfo.Directory.Create()
                    writerResultado.WriteLine("CREANDO el DIRECTORIO  {0}", paramNuevoFichero.Ruta)

                    Me.semaforoDirectorioCreado = True
                End If

                writerResultado.WriteLine("Creando en disco el fichero {0}", paramNuevoFichero.FullName)

                ' Append mode is used, but the Exists check above means the file is new at this
                ' point, so it ends up with just these lines.
                Using esc As New StreamWriter(paramNuevoFichero.FullName, True)
                    esc.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                    esc.WriteLine("Pruebas del generador de nombres, para copiar ficheros, imitando Windows")
                    esc.WriteLine("Puedes borrarlo sin problemas")
                    esc.WriteLine("Hola caracola")
                End Using

            Else
                writerResultado.WriteLine("PROBLEMA - El fichero EXISTE. No se crea uno nuevo ==> [{0}]", paramNuevoFichero.FullName)
            End If


            writerResultado.Flush()
            Return writerResultado.ToString
        End Using

    End Function

End Class
End Namespace
