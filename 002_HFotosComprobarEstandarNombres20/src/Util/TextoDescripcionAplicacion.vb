' Supplies the tool's description text through shared functions only; the private constructor
' prevents instances. The long text is built on first request and cached in a shared field. The
' short text is a fixed sentence that repeats one line of the long text.
Imports System.IO

Namespace Util
Namespace Menus
''' <summary>
''' De Esta Clase NO pueden Crearse Instancias.
''' Solo Utilizar Sus Metodos/Funciones Miembros "Publicos" Estaticos.
''' </summary>
Public Class TextoDescripcionAplicacion

    ''' <summary>
    ''' Holds the long text for the whole process and stays Nothing until GetDescripcion first
    ''' builds it.
    ''' </summary>
    Private Shared campoTextoDescripcion As String

#Region "=============METODO FACTORIA/CONSTRUCTOR========================"

    ''' <summary>
    ''' Evitar Crear Instancias. Utilizar sus Metodos/Funciones Publicos/Estaticos
    ''' </summary>
    Private Sub New() 'Hacemos Privado el Constructor  
        'No Crear Instancias de esta Clase.
    End Sub

#End Region


    Public Shared Function GetDescripcion() As String
        ' The text is built only while the cache is null, empty or whitespace, so later calls
        ' return the stored string.
        If String.IsNullOrWhiteSpace(campoTextoDescripcion) = True Then
            ' WriteLine ends each line with the environment's newline, so the line breaks follow
            ' the platform. The culture only affects formatting of non-string values.
            Using StringWriter = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                StringWriter.WriteLine("")
                StringWriter.WriteLine("====================================================")
                StringWriter.WriteLine(" Herramienta Fotos Comprobar nombres (Ineitor) 2024")
                StringWriter.WriteLine("====================================================")
                StringWriter.WriteLine("")
                StringWriter.WriteLine("Esta herramienta comprueba que los directorios y los nombres de ficheros de MIS FOTOS, cumplan MIS reglas de nomenclatura")
                StringWriter.WriteLine("")
                StringWriter.WriteLine("Reglas establecidas para los nombres")
                StringWriter.WriteLine("Los Directorios:   [aaaa-mm-dd-Texto diverso]")
                StringWriter.WriteLine("Los Ficheros...:   [aaaa-mm-dd_001_Texto diverso]")
                StringWriter.WriteLine("")
                StringWriter.WriteLine("Una observación importante; Para tu tranquilidad te diré que es una herramienta no tiene (ni hace) ninguna maldad ")
                StringWriter.WriteLine("")
                StringWriter.WriteLine("Una última Observación Esta Herramienta ha sido diseñada para resolver un problema concreto mio, si a ti te sirve de ayuda me alegrare por ello.")
                StringWriter.WriteLine("")
                StringWriter.WriteLine("-----------------------------------")
                StringWriter.WriteLine("Zaragoza 13 de Marzo de 2024")
                StringWriter.WriteLine("/Eof")

                ' The text is read before End Using disposes the writer.
                campoTextoDescripcion = StringWriter.ToString
            End Using
        End If
        Return campoTextoDescripcion
    End Function

    Public Shared Function GetDescripcionSencilla() As String
        Return "Esta herramienta comprueba que los directorios y los nombres de ficheros de MIS FOTOS, cumplan MIS reglas de nomenclatura"
    End Function
End Class
End Namespace
End Namespace
