' Code-behind for a user control whose button handlers drive the embedded country combo: one
' reselects the first entry, and the other two reload the combo with the full or minimal
' collection, show a notice, then select the first entry again.
Imports System.Windows
Imports System.Windows.Controls

Public Class Uc_Wpf_UnPais2024

#Region "Constructor"

    Public Sub New()

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

    End Sub

#End Region

#Region "Eventos handler. controles de usuario"

    Private Sub ButtonValorPorDefecto_Click(sender As Object, e As Windows.RoutedEventArgs)
        Me.ComboBoxUnPaisColeccion.ZPaisPorDefecto()
    End Sub

    Private Sub ButtonCargaCompleta_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' recargar la coleccion
        Me.ComboBoxUnPaisColeccion.ZCargaColeccionTodaLa()

        MessageBox.Show("Se ha cargado la colección COMPLETA de idiomas", "Información", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
        ' Reloading clears the items and leaves nothing selected, so index 0 restores a current
        ' entry; this runs only after the message box is closed.
        Me.ComboBoxUnPaisColeccion.SelectedIndex = 0
    End Sub

    Private Sub ButtonCargaRestringida_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' recargar la coleccion
        Me.ComboBoxUnPaisColeccion.ZCargaColeccionMinima()

        MessageBox.Show("Se ha cargado la colección MINIMA de idiomas", "Información", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
        Me.ComboBoxUnPaisColeccion.SelectedIndex = 0
    End Sub

#End Region

End Class
