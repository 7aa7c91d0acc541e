Imports System.Runtime.CompilerServices
Imports System.Windows

''' <summary>
''' Interaction logic for App.xaml
''' </summary>
Partial Public Class App
    Inherits Application


End Class
