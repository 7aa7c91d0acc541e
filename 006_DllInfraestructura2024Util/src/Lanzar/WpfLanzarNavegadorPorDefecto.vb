Option Explicit On
Option Strict On
Option Infer Off

Imports System.Environment
Imports System.Globalization
Imports System.IO

Namespace Lanzar
    ''' <summary>
    ''' Clase(utilidades) (sellada) con métodos Shared (de clase) 
    ''' para Lanzar la carga de una página en el navegador por
    ''' defecto de nuestro sistema operativo
    ''' </summary>
    ''' <remarks> 
    ''' < /remarks> 
    Public NotInheritable Class WpfLanzarNavegadorPorDefecto

#Region "Constructor"

        ''' <summary>
        ''' Clase(utilidades) (sellada) con métodos Shared (de clase) 
        ''' para que Lanza el navegador por
        ''' defecto de nuestro sistema operativo
        ''' </summary>
        ''' <remarks>
        ''' Esta clase usa constructor privado 
        ''' ya que no admite NINGUNA instancia.
        ''' Sólo contendrá miembros {Shared} y nada más
        ''' Esta clase tampoco implementa la técnica de {Singleton}
        ''' </remarks>
        Private Sub New()

        End Sub
#End Region

#Region "Publics Shared Sub  TryLanzarNavegadorPorDefecto()"

        ''' <summary>
        ''' Lanza el navegador por {defecto en blanco} lo que muestra la página:
        ''' {http://www.about.blank}
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub TryLanzarNavegadorPorDefecto()

            ' This is a fixed http address, so the system's handler for http opens it. The Sub
            ' returns nothing, and failure is reported only by the exception below.
            Try

                Using lInternetProcessStartUrl As Util.Command.InternetProcessStartUrlCommnad = New Util.Command.InternetProcessStartUrlCommnad()

                    Call lInternetProcessStartUrl.Execute _
                        ("http://www.about.blank")

                End Using

            Catch errorStart As Exception

                Dim m As String

                Using lwMensaje As New StringWriter(CultureInfo.CurrentCulture)

                    lwMensaje.WriteLine _
                    (
                        "ERROR EN: >" &
                        Reflection.MethodInfo.GetCurrentMethod().Module.Name & ">" &
                        Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & ">" &
                        Reflection.MethodInfo.GetCurrentMethod().Name
                    )

                    ' Local time is converted to UTC and then formatted with the current culture.
                    lwMensaje.WriteLine _
                    ("FECHA (UTC)" & "  : " & Date.Now.ToUniversalTime.ToString(Globalization.CultureInfo.CurrentCulture))

                    lwMensaje.WriteLine _
                    ("DESCRIPCION " & " : ")

                    lwMensaje.WriteLine("Problemas al cargar la página http://www.about.blank")

                    lwMensaje.WriteLine _
                    ("MENSAJE DEL SISTEMA " & ": ")

                    lwMensaje.WriteLine(errorStart.Message)

                    lwMensaje.Flush()

                    m = lwMensaje.ToString()

                End Using

                ' The log source here is the declaring type name, while the PowerShell launcher
                ' uses the module name.
                Using miLog As New Util.Log.LogAplicacion2020(Reflection.MethodInfo. _
                                                              GetCurrentMethod(). _
                                                              DeclaringType.Name)


                    miLog.WriteEntryError(m,
                                          "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_08_Opciones\WpfLanzarNavegadorPorDefecto.vb")

                End Using

                ' The entry is logged before the throw, and the original exception is kept as
                ' InnerException.
                Throw New InvalidOperationException(m, errorStart)

            End Try

        End Sub
#End Region

    End Class
End Namespace
