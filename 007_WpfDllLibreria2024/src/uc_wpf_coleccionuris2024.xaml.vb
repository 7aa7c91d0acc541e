' Code-behind for a WPF user control that keeps a list of UnaUriVO entries in UcListBoxDatos. The
' list's add and modify events open a WindowEntraUriDialog. An accepted dialog either adds a new
' entry through ZAddSinRepetidos or replaces the selected one. ZFromVO loads the list from a
' UnaUriVO_Coleccion and ZToVO reads it back, both skipping empty entries, while the title
' properties forward to the list box.
Imports System.Windows
Imports Wpf_Dll_Libreria_2024.LayerModelo

Partial Public Class Uc_Wpf_ColeccionUris2024

    ''' <summary>
    ''' Set before InitializeComponent, so the add dialog reads an empty string rather than Nothing
    ''' if no address was assigned.
    ''' </summary>
    Sub New()
        Me.ZDireccionSalida = String.Empty
        ' Llamada necesaria para diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub

    Public Sub ZReset()
        ' UcListBoxDatos is Nothing until InitializeComponent has run. The title properties below
        ' guard the same way and fall back to an empty title and Visible.
        If Me.UcListBoxDatos IsNot Nothing Then
            Me.UcListBoxDatos.ZClear()
        End If
    End Sub

    Private _ZDireccionSalida As String
    Public Property ZDireccionSalida As String
        Get
            Return _ZDireccionSalida
        End Get
        Set(value As String)
            _ZDireccionSalida = value
        End Set
    End Property

    Private Sub UcListBoxDatos_ZEventoBotonAyudaPulsado(sender As Object, e As EventArgs) Handles UcListBoxDatos.ZEventoBotonAyudaPulsado

    End Sub

    Private Sub UcListBoxDatos_ZEventoDarDeAlta(sender As Object, e As EventArgs) Handles UcListBoxDatos.ZEventoDarDeAlta
        Dim dialogoEntraUri As New WindowEntraUriDialog
        ' New entries are always requested as ETipoDireccion.Relativa, and the dialog receives the
        ' control's ZDireccionSalida.
        dialogoEntraUri.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner
        dialogoEntraUri.ZTipoDireccionQueSeGenera = Wpf_Dll_Libreria_2024.LayerModelo.ETipoDireccion.Relativa
        dialogoEntraUri.ZDireccionSalida = Me.ZDireccionSalida
        dialogoEntraUri.Topmost = False
        Dim resultadoDialog As Boolean? = dialogoEntraUri.ShowDialog()
        ' ShowDialog returns a nullable Boolean. Only an accepted dialog satisfies the comparison
        ' with True, so False or Nothing adds nothing.
        If resultadoDialog = True Then
            Dim nuevaNombreYservidorUri As UnaUriVO = dialogoEntraUri.ZToUnaUriVO
            Me.UcListBoxDatos.ZAddSinRepetidos(nuevaNombreYservidorUri)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the add handler, this one sets neither the address type, ZDireccionSalida nor the
    ''' centred placement. The dialog is filled from the selected entry, and on acceptance
    ''' ZReemplazar swaps that entry for the edited one.
    ''' </summary>
    Private Sub UcListBoxDatos_ZEventoModificar(sender As Object, e As Uc_Wpf_listboxEventArgs) Handles UcListBoxDatos.ZEventoModificar
        Dim objetoSeleccionadoEnListBox As UnaUriVO = e.ZObjeto
        Dim dialogoEntraUri As New WindowEntraUriDialog
        dialogoEntraUri.ZFromUnaUriVO(objetoSeleccionadoEnListBox)

        Dim resultadoDialog As Boolean? = dialogoEntraUri.ShowDialog()
        If resultadoDialog = True Then
            Dim direccionNuevaUriNueva As UnaUriVO = dialogoEntraUri.ZToUnaUriVO
            Me.UcListBoxDatos.ZReemplazar(objetoSeleccionadoEnListBox, direccionNuevaUriNueva)
        End If
    End Sub



    Public Property ZTituloMensaje As String
        Get
            If Me.UcListBoxDatos Is Nothing Then
                Return String.Empty
            End If
            Return Me.UcListBoxDatos.ZTituloMensaje
        End Get
        Set(value As String)
            If Me.UcListBoxDatos Is Nothing Then
                Exit Property
            End If
            Me.UcListBoxDatos.ZTituloMensaje = value
        End Set
    End Property

    Public Property ZTituloVisible As Visibility
        Get
            If Me.UcListBoxDatos Is Nothing Then
                Return Visibility.Visible
            End If
            Return Me.UcListBoxDatos.ZTituloVisible
        End Get
        Set(value As Visibility)
            If Me.UcListBoxDatos Is Nothing Then
                Exit Property
            End If
            Me.UcListBoxDatos.ZTituloVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Devuelve una colección de objetos que han sido dados de alta en el componente.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZToVO() As UnaUriVO_Coleccion
        Dim coleccionRetorno As UnaUriVO_Coleccion = Nothing
        Try
            ' An empty list returns Nothing rather than an empty collection, and entries whose
            ' IsEmpty is True are left out.
            If (Me.UcListBoxDatos.ZCount > 0) Then
                coleccionRetorno = UnaUriVO_Coleccion.CreateNew
                Dim indice As Integer = 0
                For indice = 0 To Me.UcListBoxDatos.ZCount - 1
                    Dim unObjeto As UnaUriVO = Me.UcListBoxDatos(indice)
                    If Not unObjeto.IsEmpty Then
                        coleccionRetorno.Add(unObjeto)
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
        Return coleccionRetorno
    End Function

    ''' <summary>
    ''' Se están dando de alta los objetos que componen la colección dada como entrada.
    ''' </summary>
    ''' <param name="paramUnaUriVO_Coleccion"></param>
    ''' <remarks></remarks>
    Public Sub ZFromVO(ByVal paramUnaUriVO_Coleccion As UnaUriVO_Coleccion)
        Try
            ' A Nothing or empty collection leaves the current entries in place. Otherwise the
            ' list is cleared first, and each non-empty entry is added with ZAdd rather than the
            ' ZAddSinRepetidos the add handler uses.
            If Not paramUnaUriVO_Coleccion Is Nothing AndAlso paramUnaUriVO_Coleccion.Count > 0 Then
                Me.UcListBoxDatos.ZClear()
                For Each unObjeto As UnaUriVO In paramUnaUriVO_Coleccion
                    If Not unObjeto.IsEmpty Then
                        Me.UcListBoxDatos.ZAdd(unObjeto)
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
