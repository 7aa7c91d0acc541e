Option Explicit On
Option Infer Off
Option Strict On

Imports Dll_Infraestructura2024.Util
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection

Imports Dll_Infraestructura2024.Util.Ensamblado
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Net

Namespace Global.Dll_Infraestructura2024
''' <summary>
'''  Resumen de RegistroEventos2024:
'''  Herramientas para hacer trazas en el Registro (Event Viewer de Windows);<br/>
'''  Contiene dos métodos de escritura:<br/>
'''  [1]. A través de Event Viewer (logs) de Windows <br/>
'''  [2]. O en su caso (si no tenemos permisos en el Sistema Operativo)<br/>
'''  generaremos una traza en el log del aplicativo
''' </summary>
Public Class RegistroEventos2024

#Region "Constructor"
  ''' <summary>
  ''' The private constructor stops instantiation, so only the Shared members are usable.
  ''' </summary>
  Private Sub New()
    'evitar que se me pueda instanciar esta clase
    'porque, no son necesarias instancias de ella
    'ya que, la única forma de utilizarla es con propiedades de nivel de clase
    '(es decir propiedades de Clase)
  End Sub


#End Region

#Region "Métodos"
  ''' <summary>
  ''' Escribe una entrada en el registro del sistemas de aplicación utilizando la constante 
  ''' <ul>
  ''' <li>Entrada permitidas utilizará las constantes de ~.Constantes.Application(EventLogEntryType.<Cte.SubDirectorio>)</li>
  ''' </ul>
  ''' </summary>
  ''' <param name="paramMensaje">Mensaje que se copiará en el Registro</param>
  ''' <param name="paramEventLogEntryType">Valor que indica si el mensaje es un error, una advertenica o información</param>
  ''' <remarks>
  ''' Resumen de comportamiento: 
  ''' <p>Primero intento utilizar el [Registro de eventos de Windows]</p>
  ''' <p>Si falla por falta de permisos por defecto</p>
  ''' Escribe la información requerida en el Log del aplicativo; Si falla por algún motivo, escribe excepción 
  ''' </remarks>
  Public Overloads Shared Sub WriteEntry(paramMensaje As String, paramEventLogEntryType As System.Diagnostics.EventLogEntryType)
    ' Creating an event source needs administrator rights. The check chooses between the system
    ' event log and the application's own log file.
    Dim lNombreOrigen As String

    'Si estoy ejecutando con estos permisos
    If IsAdministrador.IsRunningAsLocalAdmin Then
      'Obtener el nombre del ensamblado (este mecanismo es el más óptimo)
      Using lWrapperEnsamblado As New WrapperEnsambladoGetNombre
        lNombreOrigen = lWrapperEnsamblado.SoloNombreSinExtensionEnsambladoString
      End Using

      ' On first use the source is registered under the "Application" log. Later calls find it and
      ' skip creation.
      If EventLog.SourceExists(lNombreOrigen) = False Then
        EventLog.CreateEventSource(lNombreOrigen, "Application")
      End If

      Using lEventLog1 As New EventLog()
        lEventLog1.Source = lNombreOrigen
        ' The event ID and category are always 0.
        lEventLog1.WriteEntry(paramMensaje, paramEventLogEntryType, 0, 0)
      End Using
    Else
      ' Without administrator rights the message is wrapped with a header and the requested entry
      ' type. It is always written with WriteEntryError, whatever paramEventLogEntryType says.
      Dim lMyTextoDeLaExcepcion As String
      Using lMyExcepTexto As New System.IO.StringWriter
        lMyExcepTexto.WriteLine("")
        lMyExcepTexto.WriteLine("PROBLEMA")
        lMyExcepTexto.WriteLine("Ha fallado un intento de escribir en el [Registro de eventos]")
        lMyExcepTexto.WriteLine("Porque no se tienen permisos de administrador")
        lMyExcepTexto.WriteLine("Información")
        lMyExcepTexto.WriteLine("El parámetro [EventLog] tiene el valor [{0}]", paramEventLogEntryType.ToString())
        lMyExcepTexto.WriteLine("/Inicio del mensaje")
        lMyExcepTexto.WriteLine(paramMensaje)
        lMyExcepTexto.WriteLine("/Eof mensaje")
        lMyExcepTexto.WriteLine("/Eof problema")
        lMyExcepTexto.WriteLine("")
        lMyExcepTexto.Flush()
        lMyTextoDeLaExcepcion = lMyExcepTexto.ToString()
      End Using

      'la ruta de un fichero de LOG
      Using lLogAplicacion2020 As New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod.Module.Name)
        lLogAplicacion2020.WriteEntryError(lMyTextoDeLaExcepcion)
      End Using
    End If
  End Sub

#End Region
End Class
End Namespace
