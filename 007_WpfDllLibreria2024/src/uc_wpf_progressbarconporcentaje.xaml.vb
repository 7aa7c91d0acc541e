' User control pairing a progress bar with a text label. Setting Value updates both on the UI
' thread through Dispatcher.Invoke. Minimum, Maximum and the background properties pass straight
' through to the bar, and ZBackground and Background read and write the same brush.
Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' https://www.youtube.com/watch?v=mgUvjCUF4UY
''' </summary>
Public Class UC_Wpf_ProgressBarConPorcentaje

    Private Delegate Sub UpdateProgressBarDelegate( _
         ByVal dp As System.Windows.DependencyProperty, _
         ByVal value As Object)


    Private updatePbDelegate As UpdateProgressBarDelegate

    ''' <summary>
    ''' The bar and the label are both written inside Dispatcher.Invoke, so the value may be set
    ''' from any thread.
    ''' </summary>
    Public Overloads Property Value() As Double
        Get
            ' The read is not marshalled, so the getter has to be called on the UI thread.
            Return ProgressBarBarra.Value
        End Get
        Set(ByVal value As Double)
            'https://www.codeguru.com/csharp/update-ui-from-thread-in-wpf.htm#comments

            'Estas 3 lineas si valen si estoy en un Thread distinto a la Interfaz
            Dispatcher.Invoke(
              Sub()
                  ProgressBarBarra.Value = value
                  ' The label prints Value itself with two decimals and at least two integer
                  ' digits: 7.5 shows as 07.50 % and 100 as 100.00 %. It reads as a true
                  ' percentage only when the range is 0 to 100.
                  TextBlockPorcentaje.Text = String.Format("{0,5:00.00} %", value)
              End Sub)
        End Set
    End Property

    Public Overloads Property Maximum() As Double
        Get
            Return ProgressBarBarra.Maximum
        End Get
        Set(ByVal value As Double)
            ' Changing the limits does not refresh the label, which changes only when Value is
            ' set.
            ProgressBarBarra.Maximum = value
        End Set
    End Property


    Public Overloads Property Minimum() As Double
        Get
            Return ProgressBarBarra.Minimum
        End Get
        Set(ByVal value As Double)
            ProgressBarBarra.Minimum = value
        End Set
    End Property

#Region "XAML Window [Background]"

    Public Property ZBackground() As System.Windows.Media.Brush
        Get
            Return ProgressBarBarra.Background
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            ProgressBarBarra.Background = value
        End Set
    End Property


    Public Overloads Property Background() As System.Windows.Media.Brush
        Get
            Return ProgressBarBarra.Background
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            ProgressBarBarra.Background = value
        End Set
    End Property


#End Region
End Class
