Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows

''' <summary>
''' - [BootStrap_Icon]
''' 		- https://icons.getbootstrap.com/#developers
''' 
''' - BUG, UC_Wpf_StatusBar2024 la ponemos otra vez para que al cargar
''' se vean sus valores por defecto
''' 
'''  <local:UC_Wpf_StatusBar2024 
''' 	Height="40" 
''' 	VerticalAlignment="Bottom"
''' 	ZAñoCreacion="2022"
''' 	/>
''' </summary>
Public Class UC_Wpf_StatusBar2024

    ''' <summary>
    ''' The constructor applies this to every instance, replacing the registered default.
    ''' </summary>
    Private Const AÑO_VALOR_POR_DEFECTO As Int32 = 2022

    Public Sub New()
        MyBase.New()

        ' InitializeComponent must run before the year is assigned, because the change callback
        ' fills StatusBarTextoCopyright, which exists only after the XAML has loaded.
        Call Me.InitializeComponent()

        'Valores_Por_Defecto
        'https://msdn.microsoft.com/en-us/library/system.windows.dependencyproperty.register(v=vs.110).aspx
        Me.ZAñoCreacion = CType(AÑO_VALOR_POR_DEFECTO, String)


    End Sub

    Public Overloads Property Background() As System.Windows.Media.Brush
        Get
            ' Hides the inherited Background, so the brush goes to the inner status bar rather
            ' than to the control itself.
            Return StatusBarQuadedex.Background
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            StatusBarQuadedex.Background = value
        End Set
    End Property






#Region "DependencyProperty"
    ''' <summary>
    ''' Este es el Año caracterizado
    ''' </summary>
    Public Shared ReadOnly ZAñoCreacionProperty As DependencyProperty
    '
    Shared Sub New()
        ' The registered default is the year of an empty Date, formatted to four digits as 0001.
        ' The change callback fires only when a set actually changes the value.
        ZAñoCreacionProperty = DependencyProperty.Register(
            "ZAñoCreacion",
            GetType(String),
            GetType(UC_Wpf_StatusBar2024),
            New PropertyMetadata(
                    String.Format("{0,4:0000}", New Date().Year),
                    New PropertyChangedCallback(AddressOf OnSomeTextPropertyChanged)
                    )
            )
    End Sub

    Public Property ZAñoCreacion As String
        Get
            Return Convert.ToString(GetValue(ZAñoCreacionProperty))
        End Get
        Set(value As String)
            SetValue(ZAñoCreacionProperty, value)
        End Set
    End Property
    '
    Private Shared Sub OnSomeTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        TryCast(target, UC_Wpf_StatusBar2024).ZAñoCreacion = CType(e.NewValue, String)
        TryCast(target, UC_Wpf_StatusBar2024).HacerTrabajo()
    End Sub
#End Region
    '
#Region "Controles Input"

    Private Sub UC_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Pins the control to the bottom and stretches it across the full width.
        Me.VerticalAlignment = VerticalAlignment.Bottom
        Me.VerticalContentAlignment = VerticalAlignment.Bottom
        Me.HorizontalAlignment = HorizontalAlignment.Stretch
        Me.HorizontalContentAlignment = HorizontalAlignment.Stretch


    End Sub


#End Region
    '
#Region "Evento Control Input"
    Private Sub UC_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Call HacerTrabajo()
    End Sub
#End Region
    '
#Region "Privadas"

    Private Sub HacerTrabajo()

        StatusBarTextoCopyright.Text = String.Empty
        ' The year string must parse as an integer: a non-numeric value makes Convert.ToInt32
        ' throw, while Nothing becomes 0.
        Dim UnBuenAño As Int32 = Convert.ToInt32(ZAñoCreacion)
        Dim PalabraFinalAño As String = String.Empty

        ' Only a creation year earlier than the current year produces a range. With 2022 in a
        ' current year of 2024, the line ends 2022 - 2024. An equal or later year shows the
        ' current year alone.
        If Now.Year < UnBuenAño Then
            PalabraFinalAño = String.Format(" Copyright © Desde [1997] - Pablo ('dev77') Ortega Ruiz - {0:0000}", Now.Year)
        End If
        If Now.Year = UnBuenAño Then
            PalabraFinalAño = String.Format(" Copyright © Desde [1997] - Pablo ('dev77') Ortega Ruiz - {0:0000}", Now.Year)
        End If
        If Now.Year > UnBuenAño Then
            PalabraFinalAño = String.Format(" Copyright © Desde [1997] - Pablo ('dev77') Ortega Ruiz - {0:0000} - {1:0000}",
                                            UnBuenAño, Now.Year)
        End If
        StatusBarTextoCopyright.Text = PalabraFinalAño
    End Sub
#End Region
    '
#Region "Madyar a Bandera de Espana"
    Private Sub StatusBarImagen_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim UnaVentana As New WindowMuestraBanderaEspaña()

        UnaVentana.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen
        UnaVentana.Topmost = True
        ' ShowDialog blocks until the flag window is closed, and that window's own Closing handler
        ' saves its geometry.
        UnaVentana.ShowDialog()

        'Modal hasta que sea cerrada
        UnaVentana.Close()

    End Sub

#End Region
End Class
