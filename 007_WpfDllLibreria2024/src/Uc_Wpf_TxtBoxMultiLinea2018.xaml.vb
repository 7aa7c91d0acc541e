Imports System.Windows.Controls.Primitives
Imports System.Windows

''' <summary>
''' Control de Textbox MultiLinea
''' </summary>
Public Class Uc_Wpf_TxtBoxMultiLinea2018

    ''' <summary>
    ''' InitializeComponent builds the XAML content. This panel adds no behaviour of its own.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
