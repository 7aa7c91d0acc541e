Imports System.Windows.Controls

Namespace LayerModelo

    ''' <summary>
    ''' ComboBox de los tipos de autor (<see cref="EnumTipoAutor"/>), como <see cref="ComboBoxAbsolutaRelativa"/>.
    ''' Sus elementos, los nombres de la enumeración, los pone <see cref="Uc_Wpf_UnAutor"/>.
    ''' </summary>
    Public Class ComboBoxTipoDeAutor
        Inherits ComboBox

        Public Property ZValorEnumeracion() As EnumTipoAutor
            Get
                ' Sin selección devuelve None.
                Dim miCadena As String = CType(MyBase.SelectedItem, String)
                If miCadena Is Nothing Then
                    Return EnumTipoAutor.None
                End If
                Return CType(System.Enum.Parse(GetType(EnumTipoAutor), miCadena), EnumTipoAutor)
            End Get
            Set(ByVal value As EnumTipoAutor)
                MyBase.Text = value.ToString
            End Set
        End Property

    End Class

End Namespace
