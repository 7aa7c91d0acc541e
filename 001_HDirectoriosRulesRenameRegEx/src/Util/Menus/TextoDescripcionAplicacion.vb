' Supplies the program's help text as plain strings through shared functions on a class that
' cannot be instantiated. The long description is built line by line into a StringWriter on first
' request and kept in a shared field, so later calls return the same cached string. The short
' description is a fixed one-sentence string rebuilt on each call.
Imports System.IO

Namespace Util.Menus
    Public Class TextoDescripcionAplicacion
        ''' <summary>
        ''' Holds the long description for the life of the process; Nothing until GetDescripcion
        ''' first runs.
        ''' </summary>
        Private Shared campoTextoDescripcion As String
        ''' <summary>
        ''' The private constructor leaves the shared members as the only way in.
        ''' </summary>
        Private Sub New()
        End Sub


        Public Shared Function GetDescripcion() As String
            ' Rebuilt only while the cache is Nothing, empty or whitespace; once filled it is
            ' never rebuilt.
            If String.IsNullOrWhiteSpace(campoTextoDescripcion) Then
                ' CurrentCulture only sets the writer's format provider; every line here is
                ' literal text, so the output does not vary with culture. Each WriteLine appends
                ' Environment.NewLine, so the text starts with a blank line and ends with a
                ' newline after the last marker.
                Using SW = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                    SW.WriteLine("")
                    SW.WriteLine("==================================================")
                    SW.WriteLine("Herramienta renombrar directorios (Ineitor) 2024 ")
                    SW.WriteLine("==================================================")
                    SW.WriteLine("")
                    SW.WriteLine("Esta herramienta imita la forma de trabajar de la función Rename(textoViejo, textoNuevo) ")
                    SW.WriteLine("")
                    SW.WriteLine("Es decir, en los nombres de directorio, realiza búsquedas de textos. Busca en todo el nombre el que exista una cadena determinada (el texto a buscar), y posteriormente, reemplaza esa cadena por el texto [Reemplazar Por].")
                    SW.WriteLine("")
                    SW.WriteLine("Las busquedas y sustituciones las hace usando expresiones regulares")
                    SW.WriteLine("")
                    SW.WriteLine("En el menú [Opciones] se dispone de la posibilidad de lanzar un formulario que analiza los nombres de los ficheros y de los directorios para ver si cumplen con las reglas de negocio de los nombres")
                    SW.WriteLine("")
                    SW.WriteLine("Reglas establecidas para los nombres")
                    ' The naming patterns shown to the user: directories put the date before a
                    ' hyphen, and files add an underscore-separated three-digit sequence.
                    SW.WriteLine("Los Directorios:   [aaaa-mm-dd-Texto diverso]")
                    SW.WriteLine("Los Ficheros...:   [aaaa-mm-dd_001_Texto diverso]")
                    SW.WriteLine("")
                    SW.WriteLine("Si se hace doble clic sobre uno de los ficheros de las ventanas, se lanza el programa que lo abre para ver su contenido. Y funciona con cualquier tipo de fichero")
                    SW.WriteLine("")
                    SW.WriteLine("Antes de cambiar los nombres se comprueba que no existan colisiones de nombres")
                    SW.WriteLine("")
                    SW.WriteLine("Aunque este programa empece escribiéndolo para cambiar un montón de nombres de fotos, (y funciona como estaba previsto), al final lo escribí de forma que fuera un programa genérico, que funcionase con cualquier tipo de fichero (fuera de imágenes o no)")
                    SW.WriteLine("")
                    SW.WriteLine("")
                    SW.WriteLine("Una observación importante; Para tu tranquilidad te diré que es una herramienta no tiene (ni hace) ninguna maldad ")
                    SW.WriteLine("")
                    SW.WriteLine("Una última Observación Esta Herramienta ha sido diseñada para resolver un problema concreto mio, si a ti te sirve de ayuda me alegrare por ello.")
                    SW.WriteLine("")
                    SW.WriteLine("-----------------------------------")
                    SW.WriteLine("Zaragoza 30 de Marzo de 2024")
                    SW.WriteLine("/Eof")
                    ' A StringWriter has nothing pending to flush, but this keeps the order write,
                    ' flush, read before the buffer is captured.
                    SW.Flush()
                    campoTextoDescripcion = SW.ToString
                End Using
            End If

            ' Assigning to the function name sets the return value, here the cached text.
            GetDescripcion = campoTextoDescripcion
        End Function


        Public Shared Function GetDescripcionSencilla() As String
            ' The $ prefix has no placeholders, so this is a constant sentence.
            GetDescripcionSencilla = $"Esta herramienta imita la forma de trabajar de la función Rename(textoViejo, textoNuevo) sobre los nombres de los DIRECTORIOS."
        End Function

    End Class
End Namespace
