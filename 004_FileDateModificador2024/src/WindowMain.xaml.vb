''' <summary>
'''     Aqui se muestra la ventana principal de la aplicación.
''' </summary>
''' <remarks>
'''     Se compone de la parte visible WindowMain.xaml y la parte funcional WindowMain.xaml.vb
'''</remarks>
Public Class WindowMain

    ''' <summary>
    ''' Loads the XAML and wires its handlers; must run before any control is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()   'Necesario para que se lancen los manejadores de eventos
    End Sub

End Class
