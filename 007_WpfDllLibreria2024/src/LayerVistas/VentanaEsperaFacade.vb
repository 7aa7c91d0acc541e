Imports System
Imports Wpf_Dll_Infraestructura2024

Namespace LayerVistas

''' <summary>
''' Holds at most one wait window at a time. Showing it again replaces the current window, and
''' Dispose closes whatever window is still open.
''' </summary>
Public Class VentanaEsperaFacade : Implements IDisposable

    Private objEspera As WindowEspera
    Private campoDisposedValue As Boolean

    Public Sub New()
        objEspera = Nothing
        Return
    End Sub
    ''' <summary>
    ''' --------------------------------------------------------------------------------
    ''' ' si resulta que objEspera tiene un valor en su memoria
    ''' ' es porque ya hay una ventana anterior abierta o no cerrada
    ''' ' la cerramos == CIERRE FORZOSO ==
    ''' ' la ponemos a nothing;
    ''' --------------------------------------------------------------------------------
    ''' </summary>
    Public Sub VentanaEsperaShow()
        ' A second Show without a Close would otherwise lose the only reference to the first
        ' window and leave it on screen.
        If objEspera IsNot Nothing Then
            VentanaEsperaClose() ' SI HUBIESE UNA VENTANA ABIERTA LA CERRAMOS POR COMPLETO
        End If
        ' Topmost keeps the wait window above the caller's windows while it is shown.
        objEspera = New WindowEspera With {
            .Topmost = True
        }
        objEspera.Show()
        Return
    End Sub
    ''' <summary>
    ''' --------------------------------------------------------------------------------
    ''' '' buena practica (es redundante) == CIERRE SUAVE ==
    ''' --------------------------------------------------------------------------------
    ''' </summary>
    Public Sub VentanaEsperaClose()
        If objEspera IsNot Nothing Then
            objEspera.Hide()
            objEspera.Close()
            objEspera.Dispose() ' liberamos los controles
            ' Clearing the field makes Close idempotent, so later calls from Show or Dispose do
            ' nothing.
            objEspera = Nothing ' Forzamos liberemos memoria.
        End If
        Return
    End Sub

    ' ESTRUCTURA INTERNA NECESARIA PARA DISPOSE-able object
    ' Please do not change or add any Dispose method overloads.
    ' Do not create a Finalize method.
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            ' The flag is set before closing, so a repeated Dispose never closes twice.
            campoDisposedValue = True
            ' The window is closed only on the Dispose() path. Dispose(False) just marks the
            ' object as disposed.
            If paramQuienMeLLama Then
                ' CAMBIAMOS EL OBJETO ESPERA PARA QUE SE CIERRE ORDENADAMENTE.
                VentanaEsperaClose()
            End If
        End If
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean) anterior.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
