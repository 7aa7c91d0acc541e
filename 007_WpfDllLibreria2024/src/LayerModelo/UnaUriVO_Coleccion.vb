Namespace LayerModelo
''' <summary>
''' Lista de objetos UnaUriVO
''' </summary>
<Serializable>
Public Class UnaUriVO_Coleccion
    Inherits List(Of UnaUriVO)
    Implements IDisposable

#Region "Propiedades_de_la_clase"

    Public Property ZDireccionSalida As String = String.Empty

#End Region

#Region "Capa_de_compatibilidad"

    'Capa de compatibilidad
    Protected Friend Sub New()
    End Sub

    ''' <summary>
    ''' The constructor is Protected Friend, so code outside this assembly that does not derive from
    ''' the class gets new instances through these factories.
    ''' </summary>
    Public Shared Function CreateNew() As UnaUriVO_Coleccion
        Return New UnaUriVO_Coleccion()

    End Function

    ''' <summary>
    ''' <para>
    ''' CreateNew
    ''' Create an instance of this class from AUriVO.
    ''' Rutina necesaria para poder crear una colección de elementos de este tipo
    ''' </para>
    ''' </summary>
    ''' <param name="paramUnaUriVo"></param>
    ''' <returns>Coleccion de elemento de tipo UnaUriVO</returns>
    ''' <remarks>Creado 07/12/2018 Modificado 07/12/2018</remarks>
    Public Shared Function CreateNew(ByVal paramUnaUriVo As UnaUriVO) As UnaUriVO_Coleccion
        ' The initializer calls Add directly, so the item goes in even when it is empty or
        ' Nothing. No IsEmpty or duplicate check runs here.
        Return New UnaUriVO_Coleccion From {
            paramUnaUriVo
        }

    End Function

#End Region

#Region "Conversiones_a_clase_vo"

    Public Function ZToVo() As UnaUriVO_Coleccion
        Return ZToUnaUriVOColeccionVo()
    End Function

    ''' <summary>
    ''' UnaUriVO_Coleccion
    ''' </summary>
    Public Function ZToUnaUriVOColeccionVo() As UnaUriVO_Coleccion

        ' Returns a new list holding the same item references, minus the empty ones, and leaves Me
        ' unchanged. Disposing either list therefore disposes the items both lists share.
        Dim objListaUnaUriVO As UnaUriVO_Coleccion
        objListaUnaUriVO = New UnaUriVO_Coleccion
        For Each objUnaUriVO As UnaUriVO In Me
            If objUnaUriVO.IsEmpty = False Then
                objListaUnaUriVO.Add(objUnaUriVO)
            End If
        Next
        Return objListaUnaUriVO

    End Function

    Public Sub ZFromVo(paramColeccionUri As UnaUriVO_Coleccion)
        ZFromUnaUriVOColeccionVo(paramColeccionUri)
    End Sub

    Public Sub ZFromUnaUriVOColeccionVo(paramColeccionUri As UnaUriVO_Coleccion)
        ' Nothing leaves the list as it is, and an empty collection clears it. Otherwise the list
        ' is replaced by the non-empty items of the argument.
        If paramColeccionUri IsNot Nothing Then
            If paramColeccionUri.Count = 0 Then
                Clear()
            Else
                Clear()
                For Each objUnaUri As UnaUriVO In paramColeccionUri
                    If objUnaUri.IsEmpty = False Then
                        Add(objUnaUri)
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the item was added and False when an equal one was already present. The
    ''' scan is linear and, unlike ZFromVo, does not reject empty items.
    ''' </summary>
    Public Function AddSinRepetidos(ByVal paramUriVo As UnaUriVO) As Boolean
        Dim BoolYaExistia = False
        For Each objUriVo As UnaUriVO In Me
            'Utilizo el igual personalizado que me he creado para comparar ambos objetos
            '************************************************************
            If UnaUriVO.Equals(objUriVo, paramUriVo) = True Then
                BoolYaExistia = True
                Exit For
            End If
        Next
        If BoolYaExistia = False Then
            Add(paramUriVo)
        End If

        Return (Not BoolYaExistia)
    End Function

#End Region

#Region "Implements_IDisposable"

    ''' <summary>
    ''' Returns if this class is already disposed
    ''' Devuelve si esta clase ya ha sido liberada de memoria
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Creado 22/01/2024 Modificado 22/01/2024</remarks>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' <para>
    ''' Este método Dispose lo creo yo, no es de la interface
    ''' Las clases derivadas pueden sobrescribirlo
    ''' </para>
    ''' </summary>
    ''' <remarks>
    ''' Creado 06/06/2018 Modificado 06/06/2018
    ''' </remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Check to see if Dispose has already been called.
        If Not Me.campoDisposedValue Then
            ' Suppress later calls.
            Me.campoDisposedValue = True
            ' If paramQuienMeLLama is true, a call is made from  [Dispose()] to release all resources.
            ' Managed and unmanaged resources can be disposed.
            If paramQuienMeLLama Then
                ' Dispose the managed resources (each one).
                For Each objVo As UnaUriVO In Me
                    ' Nothing entries and items whose IsDisposed is already True are skipped. This
                    ' matters when another list, such as one from ZToVo, holds the same items.
                    If Not IsNothing(objVo) AndAlso Not objVo.IsDisposed Then
                        objVo.Dispose()
                    End If
                Next
            End If
            ' These two steps run whatever the argument is. After disposal the list is empty and
            ' ZDireccionSalida is Nothing, not String.Empty.
            Me.Clear()
            Me.ZDireccionSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Interface IDisposable
    ''' </summary>
    ''' <remarks>Creado 08/04/2019 Modificado 08/08/2019</remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region

End Class
End Namespace
