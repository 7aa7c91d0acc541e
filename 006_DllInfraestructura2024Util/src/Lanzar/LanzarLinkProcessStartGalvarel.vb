Imports Dll_Infraestructura2024.Util.Command
Imports System.Runtime.CompilerServices

Namespace Lanzar
''' <summary>
''' lanzar una dirección [Url en Internet] para que se muestre en el navegador
''' </summary>
Public Class LanzarLinkProcessStartGalvarel : Inherits InternetProcessStartUrlCommnad

    ''' <summary>
    ''' Protected, so outside code has to supply a URL through the public constructor or Create.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal paramDireccionUrlQueSeMuestra As String)
        Me.New()

        ' The URL is stored here; the parameterless CanExecute and Execute always use it.
        Me.SetDireccionUrlQueSeMuestra = paramDireccionUrlQueSeMuestra

    End Sub

    ''' <summary>
    ''' da una dirección [Url en Internet] crea un [comando LanzarLinkProcessStartGalvarel]
    ''' </summary>
    ''' <param name="paramDireccionUrlQueSeMuestra">Dirección [Url en Internet] para que se muestre en el navegador</param>
    Public Shared Function Create(ByVal paramDireccionUrlQueSeMuestra As String) As LanzarLinkProcessStartGalvarel
        Return New LanzarLinkProcessStartGalvarel(paramDireccionUrlQueSeMuestra)
    End Function

    ''' <summary>
    ''' Pregunta si puede ejecutar el comando 
    ''' </summary>
    ''' <returns>True|False</returns>
    Public Overloads Function CanExecute() As Boolean
        ' Passes the stored URL as the parameter, so callers do not supply one.
        Return DirectCast(Me, DelegateCommand).CanExecute(DireccionUrlQueSeMuestra)
    End Function

    ''' <summary>
    ''' lanza a ejecutar el comando 
    ''' </summary>
    Public Overloads Sub Execute()
        ' Runs the base command with the stored URL as its parameter.
        DirectCast(Me, DelegateCommand).Execute(DireccionUrlQueSeMuestra)
    End Sub


    ''' <summary>
    ''' Only a call with True reaches the base Dispose; a call with False does nothing.
    ''' </summary>
    Protected Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            If paramQuienMeLLama Then
                MyBase.Dispose(True)
            Else
            End If
        End If
    End Sub

End Class
End Namespace
