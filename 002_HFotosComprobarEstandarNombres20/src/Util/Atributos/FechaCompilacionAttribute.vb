Imports System

Namespace Util.Atributos
    ''' <summary>
    ''' Atributo Para Indicar la Fecha de Compilacion.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Assembly)>
    Public Class FechaCompilacionAttribute
        Inherits System.Attribute

        Public Property FechaDeCompilacion As Date

        Public Sub New(paramFechaCompilacionString As String)
            ' Date.Parse uses the current culture; a string it cannot parse throws when the
            ' attribute is read.
            FechaDeCompilacion = Date.Parse(paramFechaCompilacionString)
        End Sub

    End Class
End Namespace
