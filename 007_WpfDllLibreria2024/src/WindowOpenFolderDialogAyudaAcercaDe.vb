''' <summary>
''' Ventana de ayuda de <see cref="WindowOpenFolderDialog"/> (menú Ayuda).
''' </summary>
Friend Class WindowOpenFolderDialogAyudaAcercaDe
    Inherits Window

    ''' <summary>
    ''' Builds the whole help window in code, with no XAML: a fixed 450 by 250 size, kept out of the
    ''' taskbar, and a single TextBlock as its content.
    ''' </summary>
    Public Sub New()
        Me.Title = "Ayuda - Elegir una carpeta"
        Me.Width = 450
        Me.Height = 250
        Me.ShowInTaskbar = False
        ' Wrap folds the long text to the window's width instead of letting it run past the right
        ' edge, and the two NewLine pairs leave a blank line between the two paragraphs.
        Me.Content = New TextBlock With {
            .Margin = New Thickness(10),
            .TextWrapping = TextWrapping.Wrap,
            .Text = "Elija una carpeta en el árbol de directorios (o escríbala en la caja de texto) y pulse ACEPTAR. " &
                    "CANCELAR cierra la ventana sin elegir ninguna carpeta." & Environment.NewLine & Environment.NewLine &
                    "Con el botón 'Crear Nueva Carpeta' se crea una carpeta dentro de la carpeta seleccionada; " &
                    "el menú Opciones muestra u oculta ese botón."
        }
    End Sub

End Class
