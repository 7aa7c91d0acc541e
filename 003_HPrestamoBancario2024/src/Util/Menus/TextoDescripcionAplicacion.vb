' Builds the application's long description text on first request, keeps it in a shared field and
' returns that same cached string on every later call. A separate function returns a fixed
' one-line summary. The class cannot be created, so both functions are called through the type.
Imports System.IO
Imports System.Globalization

Namespace Util.Menus
''' <summary>
''' Clase que contiene información sobre la descripción general de la Aplicación
''' </summary>
Public Class TextoDescripcionAplicacion

    ''' <summary>
    ''' Shared cache for the long text; stays Nothing until the first GetDescripcion call fills it.
    ''' </summary>
    Private Shared campoTextoDescripcion As String

    ''' <summary>
    ''' Private constructor blocks instances; only the shared functions are used.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function GetDescripcion() As String

        ' The text is built only while the cache is null, empty or whitespace; once filled, the
        ' writer is skipped.
        If String.IsNullOrWhiteSpace(campoTextoDescripcion) Then
            ' Every line written is a literal, so the culture given to the writer does not change
            ' the result. Each WriteLine adds the environment newline, so the text opens with a
            ' blank line.
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("")
                sw.WriteLine("============================================")
                sw.WriteLine(" Herramienta Prestamos Bancarios - 2024 ")
                sw.WriteLine("============================================")
                sw.WriteLine("")
                sw.WriteLine("Esta herramienta fue escrita hace muchos años como ejercicio (examen) de un curso que hice de programación en la UNED.")
                sw.WriteLine("")
                sw.WriteLine("Con el tiempo la he empleado varias veces, y ahora que estoy haciendo limpieza, la he recuperado y actualizado a WPF Net 8.0")
                sw.WriteLine("")
                sw.WriteLine("La herramienta unicamente calcula los datos de un préstamo bancario con cuota fija.")
                sw.WriteLine("")
                sw.WriteLine("Se pueden cambiar los datos del préstamo e incluso los meses y la forma de amortización.")
                sw.WriteLine("")
                sw.WriteLine("Los gastos del préstamo se estiman en función de los últimos gastos e impuestos que hay en el año 2024, pero pueden ponerse de forma manual.")
                sw.WriteLine("")
                sw.WriteLine("El resultado se muestra en la pantalla o bien se puede mostrar el cuadro de amortización en el [Blok de Notas] ")
                sw.WriteLine("")
                sw.WriteLine("")
                sw.WriteLine("-----------------------------------")
                sw.WriteLine("Una observación importante; Para tu tranquilidad te dire que es una herramienta no tiene (ni hace) ninguna maldad ")
                sw.WriteLine("")
                sw.WriteLine("Una última Observación Esta Herramienta ha sido diseñada para resolver un problema concreto mio, si a ti te sirve de ayuda me alegrare por ello.")
                sw.WriteLine("")
                sw.WriteLine("-----------------------------------")
                sw.WriteLine("Zaragoza 28 de Diciembre de 2023")

                sw.Flush()
                ' Captured inside the Using, before the writer is disposed.
                campoTextoDescripcion = sw.ToString()
            End Using
        End If

        Return campoTextoDescripcion
    End Function

    ''' <summary>
    ''' Fixed text, neither cached nor derived from the long description.
    ''' </summary>
    Public Shared Function GetDescripcionSencilla() As String
        Return "Esta herramienta calcula los datos de un préstamo bancario con cuota fija."
    End Function

End Class

End Namespace
