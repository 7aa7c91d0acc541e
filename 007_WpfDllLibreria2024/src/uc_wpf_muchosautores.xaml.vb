' Manages a list of authors shown in a list box user control. Its add and modify events open the
' author entry dialog modally and store the accepted result back in the list. ZToVO and ZFromVO
' convert between the list contents and a MuchosAutoresVO collection, and ZReset clears the list.
Imports System.Windows

Imports Wpf_Dll_Libreria_2024.LayerModelo



Public Class Uc_Wpf_MuchosAutores

#Region "CONSTRUCTOR"

    Public Sub New()
        InitializeComponent()

    End Sub

#End Region


#Region "PROPIEDADES PUBLICAS EXPUESTAS"

    ''' <summary>
    ''' Besides being shown as the list title, this text decides which author type a newly added
    ''' entry gets.
    ''' </summary>
    Public Property ZTituloMensaje As String
        Get
            Return Me.UcListBoxDatos.ZTituloMensaje
        End Get
        Set(value As String)
            Me.UcListBoxDatos.ZTituloMensaje = value
        End Set
    End Property


    Public Property ZTituloVisible As Visibility
        Get
            Return Me.UcListBoxDatos.ZTituloVisible
        End Get
        Set(value As Visibility)
            Me.UcListBoxDatos.ZTituloVisible = value
        End Set
    End Property


#End Region


#Region "MANEJO DE EVENTOS"

    Private Sub UcListBoxDatos_ZEventoBotonAyudaPulsado(sender As Object, e As EventArgs) Handles UcListBoxDatos.ZEventoBotonAyudaPulsado

    End Sub

    Private Sub UcListBoxDatos_ZEventoDarDeAlta(sender As Object, e As EventArgs) Handles UcListBoxDatos.ZEventoDarDeAlta

        ' A new dialog is created for each addition, centred and kept on top.
        Dim pFrm As New Uc_Wpf_Autor_WinEntradaDatosDialog() With {
            .ShowInTaskbar = True,
            .WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen,
            .Topmost = True
         }


        ' The checks run in order and a later match overrides an earlier one. A title "Autores y
        ' colaboradores" contains both "Autor" and "Colaborador", so Colaborador wins. If nothing
        ' matches, the dialog keeps its default type.
        Dim pTexto = Me.ZTituloMensaje.ToLower.Trim

        If pTexto.IndexOf(EnumTipoAutor.Autor.ToString, StringComparison.CurrentCultureIgnoreCase) >= 0 Then pFrm.ZTipoDeAutor = EnumTipoAutor.Autor
        If pTexto.IndexOf(EnumTipoAutor.Colaborador.ToString, StringComparison.CurrentCultureIgnoreCase) >= 0 Then pFrm.ZTipoDeAutor = EnumTipoAutor.Colaborador
        If pTexto.IndexOf(EnumTipoAutor.Publicador.ToString, StringComparison.CurrentCultureIgnoreCase) >= 0 Then pFrm.ZTipoDeAutor = EnumTipoAutor.Publicador
        ' This ordinal check works only because the text was lowercased above; "Editores" becomes
        ' "editores" and maps to Publicador.
        If pTexto.IndexOf("editor") >= 0 Then pFrm.ZTipoDeAutor = EnumTipoAutor.Publicador


        ' ShowDialog returns a nullable Boolean, and only True adds the entry; False or Nothing
        ' leaves the list unchanged.
        Dim pResultadoDialog = pFrm.ShowDialog
        If pResultadoDialog Then

            Dim pObjVO = pFrm.ZToVO
            Me.UcListBoxDatos.ZAdd(pObjVO)

        End If


    End Sub

    Private Sub UcListBoxDatos_ZEventoModificar(sender As Object, e As Uc_Wpf_listboxEventArgs) Handles UcListBoxDatos.ZEventoModificar
        ' The selected item must be an UnAutorVO; any other type makes this cast throw.
        Dim pObVO = CType(e.ZObjeto, UnAutorVO)
        ' On modify, the type comes from the existing author, not from the list title.
        Dim pFrm As New Uc_Wpf_Autor_WinEntradaDatosDialog() With {
            .ZTipoDeAutor = pObVO.TipoDeAutor,
            .ShowInTaskbar = True,
            .WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen,
            .Topmost = True
            }

        pFrm.ZFromVO(pObVO)


        Dim pResultadoDialog = pFrm.ShowDialog
        If pResultadoDialog Then
            Dim pObjNew = pFrm.ZToVO
            ' The original object is replaced by the newly built one; cancelling leaves the
            ' original in place.
            Me.UcListBoxDatos.ZReemplazar(pObVO, pObjNew)
        End If

    End Sub

#End Region


#Region "MÉTODOS PUBLICOS EXPUESTOS"

    ''' <summary>
    ''' Returns Nothing rather than an empty collection when the list has no items, and each item
    ''' must be an UnAutorVO.
    ''' </summary>
    Public Function ZToVO() As MuchosAutoresVO

        Dim pRetorno As MuchosAutoresVO = Nothing
        Try
            If Me.UcListBoxDatos.ZCount > 0 Then
                pRetorno = MuchosAutoresVO.CreateNew
                Dim indice As Integer = 0
                For indice = 0 To Me.UcListBoxDatos.ZCount - 1
                    pRetorno.Add(CType(Me.UcListBoxDatos.ZItem(indice), UnAutorVO))
                Next

            End If

        Catch ex As Exception
            Throw

        End Try
        Return pRetorno
    End Function

    Public Sub ZFromVO(paramMuchosAutoresVO As MuchosAutoresVO)


        Try
            ' Nothing or an empty collection leaves the current list untouched. Otherwise the list
            ' is cleared and refilled in the collection's order.
            If Not paramMuchosAutoresVO Is Nothing AndAlso paramMuchosAutoresVO.Count > 0 Then

                Me.UcListBoxDatos.ZClear()
                Dim indice As Integer
                For indice = 0 To paramMuchosAutoresVO.Count - 1
                    Me.UcListBoxDatos.ZAdd(paramMuchosAutoresVO(indice))
                Next
            End If

        Catch ex As Exception
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' The null check keeps the reset harmless if the list control does not exist yet.
    ''' </summary>
    Public Sub ZReset()
        If Not Me.UcListBoxDatos Is Nothing Then Me.UcListBoxDatos.ZClear()
    End Sub
#End Region


End Class
