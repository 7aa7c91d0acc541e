Option Explicit On
Option Strict On

Imports System.ComponentModel

Namespace Numeros
''' <summary>
''' Indica el porcentaje realizado a través del valor fragmentos facilitados por el programador (un valor real y otro <br/>
''' parcial que vamos actualizando para generar el porcentaje del valor máximo cuyo valor colocamos en 100%)
''' </summary>
Public Interface IPorcentajeRealizado
  ''' <summary>
  ''' Se utiliza para piezas cuando estoy en el desarrollo y 
  ''' necesito distinguir una pieza de otra para ver en que pieza falla, etc  
  ''' </summary>
  ''' <value>Cadena de caracteres que voy a asignar de identificador</value>
  ''' <returns>Identificador de la clase asignada</returns>
  Property Identificador As String

  ''' <summary>
  ''' Valor en modo decimal
  ''' </summary>
  ''' <returns>(ValorParcialNoRealizado / Valor100Por100 * 100)</returns>
  ReadOnly Property ProcentajeTareaNoRealizada As Decimal

  ''' <summary>
  ''' Valor en modo decimal
  ''' </summary>
  ''' <returns>ValorParcial / Valor100Por100 * 100</returns>
  ReadOnly Property ProcentajeRealizado As Decimal

  ''' <summary>
  ''' Porcentaje Realizado que se utiliza como mecanismo de entrada en elementos gráficos 
  ''' </summary>
  ReadOnly Property ProcentajeRealizadoValorInt32 As Integer

  ''' <summary>
  ''' Todo el trabajo => 100%
  ''' </summary>
  ''' <returns><c>Valor100Por100</c></returns>
  Property Valor100Por100 As Long

  ''' <summary>
  ''' [Número en curso]
  ''' </summary>
  ''' <returns>Valor actual en curso</returns>
  Property ValorParcial As Long

  ''' <summary>
  ''' Indica el valor de lo que nos queda por hacer
  ''' </summary>
  ReadOnly Property ValorParcialNoRealizado As Long

End Interface

''' <summary>
''' Time reporting that pairs with IPorcentajeRealizado. Per that contract's formulas,
''' Valor100Por100 = 200 and ValorParcial = 50 give ProcentajeRealizado 25, ValorParcialNoRealizado
''' 150 and ProcentajeTareaNoRealizada 75.
''' </summary>
Public Interface IPorcentajeRealizadoTiemposString
  ''' <summary>
  ''' Permite tener el tiempo de proceso del actúa mecanismo
  ''' </summary>
  ''' <returns>TimeSpan de la ejecución (-1), cuando no existe tiempo de ejecución o Tiempo en Ticks</returns>
  Function TiempoInvertidoToString() As String

  ''' <summary>
  ''' Tiempo (en milisegundos), queda para la finalización del mecanismo
  ''' </summary>
  ''' <returns>Tiempo en milisegundos (-1) cuando no existe tiempo previo para poderlo hacer</returns>
  Function TiempoRestanteParaAcabarToString() As String

  Function TiempoEstimadoDuracionProcesoToString() As String
End Interface

''' <summary>
''' TimeSpan counterpart of IPorcentajeRealizadoTiemposString, with one method for each of its
''' methods.
''' </summary>
Public Interface IPorcentajeRealizadoTiemposTimeSpan

  ''' <summary>
  ''' Permite tener el tiempo en [TimeSpan] desde que se ha ejecutado el mecanismo
  ''' </summary>
  ''' <returns>[TimeSpan] de la ejecución (-1), cuando no existe tiempo de ejecución o Tiempo en Ticks</returns>
  Function TiempoInvertidoToTimeSpan() As TimeSpan

  ''' <summary>
  ''' Tiempo (en milisegundos), queda para la finalización del mecanismo
  ''' </summary>
  ''' <returns>Tiempo en milisegundos (-1) cuando no existe tiempo previo para poderlo hacer</returns>
  Function TiempoRestanteParaAcabarToTimeSpan() As TimeSpan

  Function TiempoEstimadoDuracionProcesoToTimeSpan() As TimeSpan

End Interface
End Namespace
