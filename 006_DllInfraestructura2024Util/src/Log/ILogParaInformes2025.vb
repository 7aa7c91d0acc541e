Option Explicit On
Option Strict On

Imports System.IO
Imports Dll_Infraestructura2024.Util.Numeros

Namespace Log
''' <summary>
''' Las clases que implemente esta interface permiten escribir [Logs] parra insertart en [Informes y documentos]
''' </summary>
Public Interface ILogParaInformes2025
  Inherits IDisposable

#Region "Propiedades"
  ''' <summary>
  ''' Each write kind (Error, Warning, Information, SuccessAudit, FailureAudit) has a matching
  ''' SumarUnoTotalEvento adder in IDiccionarioContadores, so counts can be kept per kind. Overload
  ''' rule for every Write method below: a call with a single String binds to the non-ParamArray
  ''' overload, so braces in that text are not read as format items. With one or more extra
  ''' arguments, the text goes through String.Format, and a literal brace must be doubled, e.g.
  ''' "{{0}}". Each Async method returns a Task, so the caller can await it or observe its failure;
  ''' the matching Sub gives no such handle.
  ''' </summary>
  ReadOnly Property Contadores As IDiccionarioContadores
  ''' <summary>
  ''' Indica si este objeto ya ha sido dispuesto (liberado de memoria)
  ''' </summary>
  ReadOnly Property IsDisposed As Boolean

  ''' <summary>
  ''' Read-only through this contract: callers cannot set the header via an ILogParaInformes2025
  ''' reference.
  ''' </summary>
  ReadOnly Property TextoEncabezadoDelInfome As String
  ''' <summary>
  '''  Nombre del fichero de LOG en curso
  ''' </summary>
  ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo


  ''' <summary>
  '''  Nombre del fichero primario de LOG (sin los defectuosos x_x)
  ''' </summary>
  ''' <remarks>
  ''' por ejemplo:
  ''' <p>[Cliente1.log](es el primario) pero si elimino el fichero primario, borrarà estos </p>
  ''' <p>[ex_Cliente1.log], [ex_ex_Cliente1.log], XxX_ex_Cliente1.log, min_Cliente1.LoG</p>
  ''' </remarks>
  ReadOnly Property NombreCompletoFicheroBackString As String
#End Region

#Region "WriteError"
  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [error]
  ''' </summary>
  ''' <param name="paramTexto"></param>
  Sub WriteEntryError(paramTexto As String)

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [error]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> tipo de error que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Sub WriteEntryError(paramFormato As String, ParamArray ParamArgs() As Object)

#End Region

#Region "WriteEntryFailureAudit"
  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [error]
  ''' </summary>
  ''' <param name="paramTexto"></param>
  Sub WriteEntryFailureAudit(paramTexto As String)

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [error]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Sub WriteEntryFailureAudit(paramFormato As String, ParamArray ParamArgs() As Object)

#End Region

#Region "WriteEntryInformation"
  ''' <summary>
  ''' Escribe una [línea] de texto que contiene una [simple alerta]
  ''' </summary>
  ''' <param name="paramTexto">Texto que queremos registrar</param>
  Sub WriteEntryInfo(paramTexto As String)

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene una [simple alerta]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> Texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Sub WriteEntryInfo(paramFormato As String, ParamArray ParamArgs() As Object)

#End Region

#Region "WriteEntrySuccessAudit"
  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [aviso de seguridad]
  ''' </summary>
  ''' <param name="paramTexto"></param>
  Sub WriteEntrySuccessAudit(paramTexto As String)

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene una [aviso de seguridad]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Sub WriteEntrySuccessAudit(paramFormato As String, ParamArray ParamArgs() As Object)

#End Region

#Region "WriteEntryWarning"
  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [aviso si errores]
  ''' </summary>
  ''' <param name="paramTexto"></param>
  Sub WriteEntryWarning(paramTexto As String)

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene una [aviso si errores]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Sub WriteEntryWarning(paramFormato As String, ParamArray ParamArgs() As Object)

#End Region

#Region "WriteEntry"
  ''' <summary>
  ''' Escribe una [línea] de texto (sin procesar)
  ''' </summary>
  ''' <param name="paramTexto">El texto que queremos registrar</param>
  Sub WriteEntry(paramTexto As String)

  ''' <summary>
  ''' Escribe una [línea] de texto (sin procesar)
  ''' </summary>
  ''' <param name="paramEntryType">Indica el [tipo] de evento que registraremos en el Log</param>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="paramArgs"> Valores del parámetro <![CDATA[paramFormato]]> </param>
  Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object)

  ''' <summary>
  ''' Escribe una [línea] de texto (sin procesar)
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Sub WriteEntry(paramFormato As String, ParamArray ParamArgs() As Object)

#End Region

#Region "ASYNC"
  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [error]
  ''' </summary>
  ''' <param name="paramTexto"></param>
  Function WriteErrorAsync(paramTexto As String) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [error]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> tipo de error que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Function WriteErrorAsync(paramFormato As String, ParamArray ParamArgs() As Object) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [error]
  ''' </summary>
  ''' <param name="paramTexto"></param>
  Function WriteEntryFailureAuditAsync(paramTexto As String) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [error]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Function WriteEntryFailureAuditAsync(paramFormato As String, ParamArray ParamArgs() As Object) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene una [simple alerta]
  ''' </summary>
  ''' <param name="paramTexto">Texto que queremos registrar</param>
  Function WriteEntryInformationAsync(paramTexto As String) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene una [simple alerta]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> Texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Function WriteEntryInformationAsync(paramFormato As String, ParamArray ParamArgs() As Object) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [aviso de seguridad]
  ''' </summary>
  ''' <param name="paramTexto"></param>
  Function WriteEntrySuccessAuditAsync(paramTexto As String) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene una [aviso de seguridad]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Function WriteEntrySuccessAuditAsync(paramFormato As String, ParamArray ParamArgs() As Object) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene un [aviso si errores]
  ''' </summary>
  ''' <param name="paramTexto"></param>
  Function WriteEntryWarningAsync(paramTexto As String) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto que contiene una [aviso si errores]
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Function WriteEntryWarningAsync(paramFormato As String, ParamArray ParamArgs() As Object) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto (sin procesar)
  ''' </summary>
  ''' <param name="paramTexto">El texto que queremos registrar</param>
  Function WriteEntryAsync(paramTexto As String) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto (sin procesar)
  ''' </summary>
  ''' <param name="paramEntryType">Indica el [tipo] de evento que registraremos en el Log</param>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="paramArgs"> Valores del parámetro <![CDATA[paramFormato]]> </param>
  Function WriteEntryAsync(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object) As Threading.Tasks.Task

  ''' <summary>
  ''' Escribe una [línea] de texto (sin procesar)
  ''' </summary>
  ''' <param name="paramFormato">Formato String.Format de <![CDATA[paramFormato]]> con el texto que queremos registrar</param>
  ''' <param name="ParamArgs"> Valores del parámetro <![CDATA[ParamArgs]]> </param>
  Function WriteEntryAsync(paramFormato As String, ParamArray ParamArgs() As Object) As Threading.Tasks.Task

#End Region

#Region "Métodos"
  ''' <summary>
  ''' Declared on the interface, so calls through an ILogParaInformes2025 reference reach the
  ''' implementing member. Object.ToString stays a separate member unless the implementation maps
  ''' one to the other.
  ''' </summary>
  Overloads Function ToString() As String

  Sub Flush()

  Sub Reset()

  Sub Save()

  ''' <summary>
  ''' Overload taking the target file; the parameterless Save takes no file, so its destination is
  ''' up to the implementation.
  ''' </summary>
  Sub Save(paramNombreFicheroFileInfo As FileInfo)

#End Region
End Interface
End Namespace
