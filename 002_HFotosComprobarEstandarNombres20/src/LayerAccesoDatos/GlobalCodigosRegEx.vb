Imports System.ComponentModel
Imports System.Windows

Namespace LayerAccesoDatos
Partial Public NotInheritable Class GlobalCodigosRegEx
    Inherits Object
    Implements IDisposable

#Region "Patrones RegEx"

    ''' <summary>
    ''' Unanchored, so a match can start anywhere in the name. After the day comes exactly one
    ''' character from the class. Example: 2024-03-13-Viaje becomes 2024_03_13_Viaje with the
    ''' replacement pattern below.
    ''' </summary>
    Public Shared ReadOnly Property PatronRegExBuscarDirectorioGuiones As String = "(?<anyo>\d{4})-(?<mes>\d{2})-(?<dia>\d{2})[_|-]{1}(?<texto>\w*)"
    ''' <summary>
    ''' No separator after the day, and \w includes the underscore, so for 2024_03_13_Viaje the
    ''' texto group captures _Viaje.
    ''' </summary>
    Public Shared ReadOnly Property PatronRegExBuscarDirectorioSubrayados As String = "(?<anyo>\d{4})_(?<mes>\d{2})_(?<dia>\d{2})(?<texto>\w*)"
    Public Shared ReadOnly Property PatronRegExReemplazarPorDirectorio As String = "${anyo}_${mes}_${dia}_${texto}"

    ''' <summary>
    ''' The number must be 3 or 4 digits, so both _001_ and _0001_ match.
    ''' </summary>
    Public Shared ReadOnly Property PatronRegExBuscarNomficMasNumeroGuiones As String = "(?<anyo>\d{4})-(?<mes>\d{2})-(?<dia>\d{2})[_|-]{1}(?<numero>\d{3,4})[_|-]{1}(?<texto>\w*)"
    Public Shared ReadOnly Property PatronRegExBuscarNomficMasNumeroSubrayados As String = "(?<anyo>\d{4})_(?<mes>\d{2})_(?<dia>\d{2})_(?<numero>\d{3,4})_(?<texto>\w*)"
    Public Shared ReadOnly Property PatronRegExReemplazarPorNomficMasNumero As String = "${anyo}_${mes}_${dia}_${numero}_${texto}"

    ''' <summary>
    ''' The replacement below writes the matched number back between underscores unchanged.
    ''' </summary>
    Public Shared ReadOnly Property PatronRegExBuscarNomficSoloNumero As String = "_(?<numero>\d{3,4})_"
    Public Shared ReadOnly Property PatronRegExReemplazarPorNomficSoloNumero As String = "_${numero}_"

#End Region


    Public Sub New()
    End Sub

#Region "Region Dispossable"

    ''' <summary>
    ''' Para saber si ya ha sido ejecutado el Dispose
    ''' </summary>
    Private m_IsDisposed As Boolean
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            IsDisposed = Me.m_IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Indica si este recurso ha sido liberado
    ''' </summary>
    ''' <returns>En caso de haber sido liberado devuelve TRUE</returns>
    Shadows ReadOnly Property Disposed As Boolean
        Get
            Return m_IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Libera la memoria de los recursos usados en la clase
    ''' </summary>
    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        ' Marks the instance as disposed. A second call does nothing, because Dispose(Boolean)
        ' checks m_IsDisposed first.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Libera la memoria de los recursos usados en la clase
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' Usar siempre TRUE, significa que el desarrador desde 
    ''' el codigo de su aplicación
    ''' </param>
    Shadows Sub Dispose(paramQuienMeLLama As Boolean)

        ' Keeps Dispose idempotent: the flag is set once and never cleared.
        If Not Me.m_IsDisposed Then

            If paramQuienMeLLama Then
                'Libero todos mis objetos
            End If
            Me.m_IsDisposed = True
        End If

    End Sub
#End Region

End Class
End Namespace
