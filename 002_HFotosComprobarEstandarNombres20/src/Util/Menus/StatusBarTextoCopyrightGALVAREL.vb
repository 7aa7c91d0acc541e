Namespace Util.Menus
Public Class StatusBarTextoCopyrightGALVAREL
    Implements Dll_Infraestructura2024.Util.Interfaces.ICommandSencilla, IDisposable

    Private Const AÑO_INICIO As Integer = 2024
    ''' <summary>
    ''' Empty until ExecuteTrabajo runs, and Nothing after Dispose.
    ''' </summary>
    Public ReadOnly Property GetTextoCopyright As String

    Public Sub New()
        _GetTextoCopyright = String.Empty
    End Sub

    Public Shared Function CreateNew() As StatusBarTextoCopyrightGALVAREL
        Return New StatusBarTextoCopyrightGALVAREL()
    End Function

    ''' <summary>
    ''' Years up to AÑO_INICIO show a single year. Later years show a range, so 2027 gives "2024 -
    ''' 2027".
    ''' </summary>
    Private Function GenerarTextoCopyright() As String
        Dim elTexto As String = String.Empty
        If Date.Now.Year < AÑO_INICIO Then
            elTexto = String.Format(" Copyright © Desde [1997] - Pedro ('pgl01') Gómez López - {0:0000}", Date.Now.Year)
        End If
        If Date.Now.Year = AÑO_INICIO Then
            elTexto = String.Format(" Copyright © Desde [1997] - Pedro ('pgl01') Gómez López - {0:0000}", Date.Now.Year)
        End If
        If Date.Now.Year > AÑO_INICIO Then
            elTexto = String.Format(" Copyright © Desde [1997] - Pedro ('pgl01') Gómez López - {0:0000} - {1:0000}", AÑO_INICIO, Date.Now.Year)
        End If
        _GetTextoCopyright = elTexto
        Return elTexto
    End Function

    '===Cuando es este Tipo de Comando "Sencillo" el método CanExecute Siempre Devuelve un True por eso lo programo así ========
    Public Event CanExecuteChanged As EventHandler Implements Dll_Infraestructura2024.Util.Interfaces.ICommandSencilla.CanExecuteChanged
    ''' <summary>
    ''' Always True. CanExecuteChanged is never raised in this class.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements Dll_Infraestructura2024.Util.Interfaces.ICommandSencilla.CanExecute
        Return True
    End Function

    '=====Este es el codigo que daria Trabajo real ======

    Public Sub ExecuteTrabajo() Implements Dll_Infraestructura2024.Util.Interfaces.ICommandSencilla.ExecuteTrabajo
        'Aqui Iria La logica del Comando
        GenerarTextoCopyright()

    End Sub

#Region "IDisposable Support"

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes
    ''' <summary>
    ''' Only a call with True sets the flag. A call with False leaves the object usable and not
    ''' marked disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                campoDisposedValue = True
                _GetTextoCopyright = Nothing
            Else
                'Llamada Invocada Desde El Runtime. No Touch Managed Resources
                'Los recursos administrados se han visto afectados por la recolección
                'de elementos no utilizados
            End If
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        'No cambie este código. Ponga el código de limpieza en el método Dispose(disposing As Boolean).
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class
End Namespace
