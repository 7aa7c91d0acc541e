Option Explicit On
Option Strict On

Imports System.Collections.Concurrent

Namespace Numeros
''' <summary>
''' Declares IsDisposed and Dispose but does not inherit IDisposable. A variable typed as this
''' interface cannot be used in a Using block without a cast to IDisposable.
''' </summary>
Public Interface IDiccionarioContadores

#Region "Constantes"

  ''' <summary>
  ''' Read-only key names for the three global totals, exposed as properties because an interface
  ''' cannot hold constants. Using them with GetValor or AddOrUpdate keeps callers on the same keys.
  ''' </summary>
  ReadOnly Property CONTADOR_TOTAL_ACEPTADOS As String
  ReadOnly Property CONTADOR_TOTAL_RECHAZADOS As String
  ReadOnly Property CONTADOR_TOTAL_TRATADOS As String

#End Region

#Region "Propiedades"
  ''' <summary>
  ''' Valor que se adscribe a cada uno de los contadores de este utilitario
  ''' </summary>
  ''' <remarks>
  ''' Se necesita utilizar el mismo valor en todos los contadores para que el producto
  ''' final pueda estar ordenado
  ''' </remarks>
  Property ValorEntradaNombreDeEsteContador As String

#End Region

#Region "Métodos declarados en otros ficheros"
  ''' <summary>
  ''' Both members use the concrete DiccionarioContadores type, not this interface, so other
  ''' implementations cannot be cloned through them.
  ''' </summary>
  Sub FromClone(paramObjetoDiccionarioContadores As DiccionarioContadores)
  Function ToClone() As DiccionarioContadores

#End Region

#Region "Sumadores"
  ''' <summary>
  ''' Añade [uno] en la cuenta del Contador asociado a la [clave]
  ''' </summary>
  ''' <param name="paramClave">Clave para buscar en el diccionario</param>
  ''' <returns>Nuevo valor del contador</returns>
  Function SumarUno(paramClave As String) As Integer

  ''' <summary>
  ''' Añade [uno] al contador global del Diccionario (TotalAceptados)
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalAceptados() As Integer

  ''' <summary>
  ''' Añade [uno] al contador global del Diccionario (TotalRechazados)
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalRechazados() As Integer

  ''' <summary>
  ''' Añade [uno] al contador global del Diccionario (TotalTratados)
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalTratados() As Integer

  ''' <summary>
  ''' Añade [uno] al contador específico para [Error.None]
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalEventoNone() As Integer


  ''' <summary>
  ''' Añade [uno] al contador específicop para [EventLogEntryType.Information]
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalEventoInformation() As Integer

  ''' <summary>
  ''' Añade [uno] al contador específicop  para [EventLogEntryType.SuccessAudit]
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalEventoSuccessAudit() As Integer

  ''' <summary>
  ''' Añade [uno] al contador específico para [EventLogEntryType.Error]
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalEventoError() As Integer

  ''' <summary>
  ''' Añade [uno] al contador específico para [EventLogEntryType.Warning]
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalEventoWarning() As Integer

  ''' <summary>
  ''' Añade [uno] al contador específica para [EventLogEntryType.FailureAudit]
  ''' </summary>
  ''' <returns>Valor del contador global después de sumar</returns>
  Function SumarUnoTotalEventoFailureAudit() As Integer
#End Region

#Region "setters"
  ''' <summary>
  ''' Incluye el [nuevo contador] con el valor facilitado. <p>Si ya existe sustituimos </p>
  ''' </summary>
  ''' <param name="paramClave">Clave en base a la cuál viajaremos al contador</param>
  ''' <param name="paramNuevoValor">Valor a introducir</param>
  ''' <returns>Valor del nuevo contador re-iniciado</returns>
  Function AddOrUpdate(paramClave As String, paramNuevoValor As Integer) As Integer


  ''' <summary>
  ''' [DEPRECADO]. Utiliza el método [AddOrUpdate]<br/>
  ''' Incluye el [nuevo contador] con el valor facilitado. <p>Si ya existe sustituimos </p>
  ''' </summary>
  ''' <param name="paramClave">Clave en base a la cuál viajaremos al contador</param>
  ''' <param name="paramNuevoValor">Valor a introducir</param>
  ''' <returns>Valor del nuevo contador re-iniciado</returns>
  <Obsolete("Usar en su lugar [AddOrUpdate]")>
  Function SetValor(paramClave As String, paramNuevoValor As Integer) As Integer

#End Region

#Region "getters"
  ''' <summary>
  ''' Devuelve el valor del [contador] asociado a la clave
  ''' </summary>
  ''' <param name="paramClave">Clave en base a la cuál viajaremos al contador</param>
  ''' <returns>Valor del [contador] asociado a la clave si existe; de lo contrario => 0 (Si no existe)</returns>
  Function GetValor(paramClave As String) As Integer

  ''' <summary>
  ''' Devuelve el valor del [contador del total de elementos tratados]
  ''' </summary>
  ''' <returns>Valor del [contador del total de elementos tratados]</returns>
  Function GetValorTotalAceptados() As Integer

  ''' <summary>
  ''' Devuelve el valor del [contador del total de elementos tratados]
  ''' </summary>
  ''' <returns>Valor del [contador del total de elementos tratados]</returns>
  Function GetValorTotalRechazados() As Integer

  ''' <summary>
  ''' Devuelve el valor del [contador del total de elementos tratados]
  ''' </summary>
  ''' <returns>Valor del [contador del total de elementos tratados]</returns>
  Function GetValorTotalTratados() As Integer

#End Region

#Region "Métodos"

  ''' <summary>
  ''' Clear is separate from Dispose; calling one does not imply the other through this contract.
  ''' </summary>
  Sub Clear()
  Function ToInforme() As String

  ReadOnly Property IsDisposed As Boolean
  ''' <summary>
  ''' Overloads keeps this Dispose apart from any IDisposable.Dispose an implementation also
  ''' declares; the implementation decides whether both do the same work.
  ''' </summary>
  Overloads Sub Dispose()

#End Region
End Interface
End Namespace
