Imports System.ComponentModel
Imports System.Reflection

Namespace Enumeraciones

    Public NotInheritable Class UtilEnumHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' One text per member of the enumeration of paramEnumeracion, in declaration order: its
        ''' [Description] when it has one, otherwise the member name.
        ''' </summary>
        Public Shared Function GetDescriptionAttributes(ByVal paramEnumeracion As [Enum]) As String()
            Dim campos As FieldInfo() = paramEnumeracion.GetType().GetFields(BindingFlags.Public Or BindingFlags.Static)
            Dim textos As New List(Of String)
            For Each campo As FieldInfo In campos
                Dim descripcion As DescriptionAttribute = campo.GetCustomAttribute(Of DescriptionAttribute)()
                textos.Add(If(descripcion Is Nothing, campo.Name, descripcion.Description))
            Next
            Return textos.ToArray()
        End Function

    End Class

End Namespace
