' A non-editable WPF combo box whose items are the strings UtilEnumHelper.GetDescriptionAttributes
' returns for an ETipoDireccion value, with the first item preselected. ZValorEnumeracion reads
' the choice back by parsing the selected text as an ETipoDireccion name, and writes it by setting
' Text to the enum name.
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Enumeraciones
Imports Wpf_Dll_Libreria_2024.LayerModelo


Class ComboBoxAbsolutaRelativa
    Inherits ComboBox

    Private ReadOnly campoEnumeracionType As ETipoDireccion

    Public Sub New()
        MyBase.New()
        InicializarElComponente()
    End Sub

    Protected Sub New(ByVal paramEnumeracionType As ETipoDireccion)
        MyBase.New()
        Me.campoEnumeracionType = paramEnumeracionType
        Me.InicializarElComponente()
    End Sub

    Private Sub InicializarElComponente()
        MyBase.Items.Clear()
        Dim arrEnumeraciones() As String = UtilEnumHelper.GetDescriptionAttributes(campoEnumeracionType)
        For Each uneEnumeracion As String In arrEnumeraciones
            Me.AddText(uneEnumeracion)
        Next
        MyBase.SelectedIndex = 0
        MyBase.IsEditable = False
    End Sub

    Public Property ZValorEnumeracion() As ETipoDireccion
        Get
            ' With no item selected, SelectedItem is Nothing and the getter returns
            ' ETipoDireccion.Absoluta without parsing anything.
            Dim miCadena As String = CType(MyBase.SelectedItem, String)
            If miCadena Is Nothing Then
                Return ETipoDireccion.Absoluta
            End If
            Dim retorno As ETipoDireccion
            retorno = System.Enum.Parse(retorno.GetType, miCadena)
            Return retorno
        End Get
        Set(ByVal value As ETipoDireccion)
            MyBase.Text = value.ToString
        End Set
    End Property


End Class
