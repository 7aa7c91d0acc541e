' Event data that pairs an arbitrary parameter with the exception, if any, raised while handling
' it; both are fixed at construction, and IsValid is True exactly when the exception passed was
' Nothing.
Namespace Command
Public Class DelegateCommandEjecutadoEventArgs
  Inherits EventArgs

  Private ReadOnly _ex As System.Exception = Nothing
  Public ReadOnly Property Exception As Object
    Get
      Return _ex
    End Get
  End Property

  Private ReadOnly _parameter As Object = Nothing
  Public ReadOnly Property Parameter As Object
    Get
      Return _parameter
    End Get
  End Property

  Public ReadOnly Property IsValid As Boolean
    Get
      If _ex Is Nothing _
      Then Return True _
      Else Return False
    End Get
  End Property

  Public Sub New(parameter As Object, ex As System.Exception)
    MyBase.New()
    _ex = ex
    _parameter = parameter
  End Sub

End Class
End Namespace
