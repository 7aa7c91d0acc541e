Imports Dll_Infraestructura2024.Util.Command

Namespace Lanzar

    ''' <summary>
    ''' Holds one URL so callers can run the base link command without passing a parameter.
    ''' </summary>
    Public Class LanzarLinkProcessStartGalvarel : Inherits InternetProcessStartUrlCommnad

        ''' <summary>
        ''' Leaves the URL unset; only derived classes can start from here.
        ''' </summary>
        Protected Sub New()
        End Sub


        Public Sub New(paramDireccionUrlQueSeMuestra As String)
            Me.New()
            Me.SetDireccionUrlQueSeMuestra = paramDireccionUrlQueSeMuestra

        End Sub

        Public Shared Function Create(paramDireccionUrlQueSeMuestra As String) As LanzarLinkProcessStartGalvarel
            Return New LanzarLinkProcessStartGalvarel(paramDireccionUrlQueSeMuestra)
        End Function


        ''' <summary>
        ''' Both overloads hand the stored URL to the base versions that take a parameter.
        ''' </summary>
        Public Overloads Function CanExecute() As Boolean
            Return MyBase.CanExecute(Me.DireccionUrlQueSeMuestra)
        End Function
        Public Overloads Sub Execute()
            MyBase.Execute(Me.DireccionUrlQueSeMuestra)
        End Sub
#Region "IDispose Support"

        Protected Overloads Sub Dispose(paramQuienMeLLama As Boolean)
            ' Once disposed, further calls do nothing.
            If Me.IsDisposed Then Return
            If paramQuienMeLLama Then
                MyBase.Dispose(True)
            Else
                ' Código que libera los recursos gestionados.
            End If
        End Sub
#End Region

    End Class


End Namespace
