' Shadows ProgressBar.Value so that a write goes through the control's Dispatcher and any thread
' can set progress. Reads still go straight to the base value.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows.Controls

Public Class MyWpfProgressBar
    Inherits ProgressBar

    Private ReadOnly updatePbDelegate As New UpdateProgressBarDelegate(AddressOf Me.SetValue)


    Private Delegate Sub UpdateProgressBarDelegate( _
         ByVal dp As System.Windows.DependencyProperty, _
         ByVal value As Object)


    Public Overloads Property Value() As Double
        Get
            Return MyBase.Value
        End Get
        Set(ByVal value As Double)
            ' Invoke waits until the UI thread runs SetValue at Background priority.
            MyBase.Dispatcher.Invoke(updatePbDelegate, _
                                     System.Windows.Threading.DispatcherPriority.Background, _
                                     New Object() {ProgressBar.ValueProperty, value})
        End Set
    End Property

End Class
