Imports System

''' <summary>
''' Fecha de la última compilación
''' </summary>
<AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=False)>
Public Class FechaCompilacionAttribute
    Inherits System.Attribute

    ''' <summary>
    ''' Fecha de Compilacion
    ''' </summary>
    Public Property FechaDeCompilacion As Date


    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="paramFechaCompilacion">Fecha de compilacion</param>
    Public Sub New(paramFechaCompilacion As String)
        ' Date.Parse reads the text in the current culture. The attribute is built when it is read
        ' through reflection, so a text that cannot be parsed fails at that point.
        FechaDeCompilacion = Date.Parse(paramFechaCompilacion)
    End Sub

End Class
