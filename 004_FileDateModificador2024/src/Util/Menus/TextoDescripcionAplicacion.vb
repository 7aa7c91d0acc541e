Imports System.IO
Imports System.Globalization

Namespace Util.Menus

    ''' <summary>
    ''' La finalidad de esta clase de manera sencilla, 
    ''' es servir un texto, para que sea usado en la pestaña "Descripción", de la ventana "acerca de".
    ''' </summary>
    Public Class TextoDescripcionAplicacion

        ' Cuando se lea la información del ensamblado, me refiero, 'EntryAssembly.
        ' solo se hará una sola vez, ya que campoTextoDescripcion volverá a tener texto de contenido mientras dure el soft en memoria.
        Private Shared campoTextoDescripcion As String

        ''' <summary>
        ''' The constructor is private, so the class is used only through its Shared functions.
        ''' </summary>
        Private Sub New()

        End Sub

        ' No hace falta una propiedad pública, sobreentendiendo que 
        ' cuando no pida una instancia entenderá que el resultado sera un texto
        ' con la descripción de la aplicación.
        Public Shared Function GetDescripcion() As String

            ' The text is built on the first call and cached for the life of the process.
            ' Concurrent first calls may each build it, but they write identical text.
            If String.IsNullOrWhiteSpace(campoTextoDescripcion) Then

                ' Only literals are written, so the culture does not change the output.
                Using escritor As New StringWriter(CultureInfo.CurrentCulture)
                    With escritor
                        .WriteLine("")
                        .WriteLine("==============================================")
                        .WriteLine(" Herramienta cambia fechas de un fichero 2024 ")
                        .WriteLine("==============================================")
                        .WriteLine("")
                        .WriteLine("")

                        .WriteLine("Esta herramienta cambia las fechas de [creación ], [última modificación ], y [último acceso ], de un fichero, o de un directorio.")
                        .WriteLine("")
                        .WriteLine("Si cambiamos alguna de las fechas de un directorio, se cambian (de forma recursiva) todas las fechas de los directorios hijos y de los ficheros que contengan esos directorios. es decir, se cambia al fecha de TODO.")
                        .WriteLine("")
                        .WriteLine("Podemos cambiar la fecha de ultimo acceso, pero, cuándo accedemos al fichero para comprobarlo, el sistema cambia automáticamente la fecha del ultimo acceso, (que lo sepas).")
                        .WriteLine("")
                        .WriteLine("Una observación importante; Para tu tranquilidad te diré que es una herramienta no tiene (ni hace) ninguna maldad.")
                        .WriteLine("")
                        .WriteLine("Una última Observación Esta Herramienta ha sido diseñada para resolver un problema concreto mío, si a ti te sirve de ayuda me alegrare por ello.")
                        .WriteLine("")
                        .WriteLine("")

                        .WriteLine("-----------------------------------")
                        .WriteLine("Zaragoza 30 de Marzo de 2024.")


                        .Flush()

                        ' Each WriteLine adds Environment.NewLine, so the text starts with an
                        ' empty line.
                        campoTextoDescripcion = .ToString

                    End With
                End Using

            End If


            Return campoTextoDescripcion

        End Function


        ''' <summary>
        ''' This is a short one-line form. It is not cached and has no line breaks.
        ''' </summary>
        Public Shared Function GetDescripcionSencilla() As String
            Return "Esta herramienta cambia las fechas de [creación ], [última modificación ], y [último acceso ], de un fichero, o de un directorio.."
        End Function

    End Class

End Namespace
