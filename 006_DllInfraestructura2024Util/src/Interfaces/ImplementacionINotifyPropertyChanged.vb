Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace Interfaces
''' <summary>
''' Clase imprescindible para usar con [INotifyPropertyChanged] y [INotifyPropertyChanging] en los 
''' Bindidigs de formularios WPF entre ejemplo el [DataBoundControls] 
''' y las clases [Business Objects].
''' </summary>
''' <remarks>
''' No existe un método determinado que indique que propiedad ha cambiado,
''' Requiere usar el Set y necesita un literal para indicar que propiedad se debe cambiar<br/>
''' <br/>
''' ¿Cómo se utiliza PropertyChangedEventHandler?<br/>
''' Con un evento puede definir un punto en su código en el que se plantee un evento. 
''' Otro código puede escuchar ese evento al suscribir un controlador de eventos.<br/>
''' Cuando se produce el evento, este llama a los controladores que se han suscrito a él. <br/>
''' Con un objeto que admite el enlace de datos, el enlace de datos se produce cuando el valor de una propiedad ha cambiado. <br/>
''' Como resultado de ello, INotifyPropertyChanged y el controlador de eventos PropertyChangedEventHandler se implementan si su clase debe admitir el enlace de datos. <br/>
''' <br/>
''' La interfaz INotifyPropertyChanging permite a los objetos notificar a los clientes que una propiedad está a punto de cambiar.<br/>
''' Los clientes pueden suscribirse al evento PropertyChanging para recibir un PropertyChangingEventArgs que contiene el nombre de la propiedad que cambia. <br/>
''' <br/>
''' El evento PropertyChanging proporciona notificaciones enriquecidas que contienen el nombre de la propiedad que está cambiando. <br/>
''' </remarks>
<Serializable>
Public Class ImplementacionINotifyPropertyChanged
  Implements INotifyPropertyChanged
  Implements INotifyPropertyChanging
  Implements IDisposable

#Region "Constructores"
  Public Sub New()
    MyBase.New()
    ' Starts empty rather than Nothing, so readers can use the name before any event.
    GetNamePropertyChanged = String.Empty
  End Sub
#End Region

#Region "PropertyChangedEventHandler"
  ''' <summary>
  ''' The class is Serializable. Marking the events NonSerialized keeps their subscribers, often
  ''' bound controls, out of the serialized data.
  ''' </summary>
  <NonSerialized()>
  Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region

#Region "PropertyChangingEventHandler"
  <NonSerialized()>
  Public Event PropertyChanging(sender As Object, e As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
#End Region


#Region "Metodos OnPropertyChanged / OnPropertyChanging"
  ''' <summary>
  ''' Gestiona cuando cambia una propiedad 
  ''' y llama a la función [OnPropertyChanged] que se ocupa de gestionar los eventos
  ''' </summary>
  ''' <param name="e"> propiedad que ha cambiado</param>
  ''' <remarks>
  ''' Llama a la función [OnPropertyChanged]
  ''' </remarks>
  Public Sub OnPropertyChanged(e As System.ComponentModel.PropertyChangedEventArgs)
    ' Nothing throws here. An argument whose PropertyName is blank passes this check, but the
    ' protected overload then drops it.
    If e Is Nothing Then
      Throw New ArgumentException("No se admiten valores Nothing")
    End If
    OnPropertyChanged(e.PropertyName)
  End Sub

  ''' <summary>
  ''' Gestiona cuando una propiedad va a cambiar y llama a la función [OnPropertyChanging]
  ''' </summary>
  ''' <param name="e">propiedad que va a cambiar</param>
  ''' <remarks>
  ''' Llama a la función [OnPropertyChanging]
  ''' </remarks>
  Public Sub OnPropertyChanging(e As System.ComponentModel.PropertyChangingEventArgs)
    If e Is Nothing Then
      Throw New ArgumentException("No se admiten valores Nothing")
    End If
    OnPropertyChanging(e.PropertyName)
  End Sub

  ''' <summary>
  ''' Gestiona los eventos [PropertyChanged] 
  ''' que se ocupa de gestionar los eventos, especificando que propiedad ha cambiado
  ''' </summary>
  ''' <param name="nombreDeLaPropiedadChanged">La propiedad que se ha actualizado</param>
  ''' <remarks>
  ''' <c>[System.Runtime.CompilerServices.CallerMemberName]</c> es una etiqueta que permite determinar automaticamente,
  ''' el miembro que llama al método sin tener que pasarle el nombre de la propiedad a cambiar<br/>
  ''' Se usa cuando se invoca [OnPropertyChanged] en el Set de la propiedad a cambiar
  ''' </remarks>
  Protected Sub OnPropertyChanged(<CallerMemberName()> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
    ' Nothing, empty and whitespace names raise nothing. WPF reads an empty name as "all
    ' properties changed", so that refresh cannot be sent through this method.
    If (String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) = False) Then
      GetNamePropertyChanged = nombreDeLaPropiedadChanged
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
    End If
  End Sub 'OnPropertyChanged

  ''' <summary>
  ''' Gestiona los eventos [PropertyChanging] 
  ''' que se ocupa de gestionar los eventos, especificando que propiedad va a cambiar
  ''' </summary>
  ''' <param name="nombreDeLaPropiedadChanging">La propiedad que se va a actualizar</param>
  Protected Sub OnPropertyChanging(<CallerMemberName()> Optional nombreDeLaPropiedadChanging As String = Nothing)
    If (String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanging) = False) Then
      ' Also writes GetNamePropertyChanged, so that property holds the last name seen by either
      ' event, changing or changed.
      GetNamePropertyChanged = nombreDeLaPropiedadChanging
      RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(nombreDeLaPropiedadChanging))
    End If
  End Sub
#End Region

#Region "Propiedades Privadas Encapsuladas Automaticamente "
  ''' <summary>
  ''' El nombre de la propiedad que ha sido cambiada y ha provocado el evento
  ''' </summary>
  ''' <remarks>
  ''' El nombre de la propiedad que ha sido cambiada y ha provocado el evento 
  ''' desde PropertyChangedEventArgs
  ''' </remarks>
  Public Property GetNamePropertyChanged As String

#End Region


#Region "Métodos Privados"
  ''' <summary>
  ''' Corrige el nombre de la propiedad <br/>
  ''' Elimina Set_, GET_, .CTOR, .CCTOR, FINALIZE, ya que son usados por WPF<br/>
  ''' Devuelve el nombre de la propiedad
  ''' </summary>
  ''' <param name="nombreDeLaPropiedadChanged">Nombre de la propiedad a corregir</param>
  ''' <returns>El nombre de la propiedad corregido</returns>
  Private Function CorregirNombrePropiedad(nombreDeLaPropiedadChanged As String) As String
    ' Returns empty for blank input. Prefixes are matched without regard to case and cut by their
    ' length: "set_Nombre" gives "Nombre", and "Finalize" gives an empty string. ".cctor" does not
    ' start with ".CTOR", so exactly six characters are removed for it.
    Dim resultado As String = String.Empty
    If (String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) = False) Then
      resultado = nombreDeLaPropiedadChanged
      Dim nombreCorregido As String = nombreDeLaPropiedadChanged.ToUpper(CultureInfo.CurrentCulture)
      If (nombreCorregido.StartsWith("SET_", StringComparison.CurrentCultureIgnoreCase) OrElse nombreCorregido.StartsWith("GET_", StringComparison.CurrentCultureIgnoreCase)) Then
        resultado = resultado.Remove(0, 4)
      End If
      If (nombreCorregido.StartsWith(".CTOR", StringComparison.CurrentCultureIgnoreCase)) Then
        resultado = resultado.Remove(0, 5)
      End If
      If (nombreCorregido.StartsWith(".CCTOR", StringComparison.CurrentCultureIgnoreCase)) Then
        resultado = resultado.Remove(0, 6)
      End If
      If (nombreCorregido.StartsWith("FINALIZE", StringComparison.CurrentCultureIgnoreCase)) Then
        resultado = resultado.Remove(0, 8)
      End If
    End If
    Return resultado
  End Function


  ''' <summary>
  ''' [DEBUG]<br/>
  ''' Comprueba si la propiedad que se ha llamado existe dentro de la clase.<br/>
  ''' Esto ocurre cuando se cambia el nombre de una propiedad, 
  ''' y los literales con el nombre de la propiedad usados en llamadas no han sido actualizados<br/>
  ''' </summary>
  ''' <param name="nombreDeLaPropiedadChanged">Nombre de la propiedad que se ha actualizado o esta llamando</param>
  ''' <remarks>
  ''' [Conditional("DEBUG")]<br/>
  ''' [DebuggerStepThrough()<br/>]
  ''' </remarks>
  <Diagnostics.Conditional("DEBUG")>
  <Diagnostics.DebuggerStepThrough()>
  Private Sub AuxVerificarNombrePropiedad(nombreDeLaPropiedadChanged As String)
    ' Verifique que la propiedad realmente existe.
    Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me)
    ' Conditional("DEBUG") removes every call to this method from non-DEBUG builds, so nothing
    ' that release code relies on may happen here.
    If properties IsNot Nothing Then
      If properties(nombreDeLaPropiedadChanged) Is Nothing Then
        Dim nombreDeLaClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Dim nombreDeLaClaseDeLaInstancia As String = TypeDescriptor.GetClassName(Me)
        Dim listapropiedades As New List(Of String)
        For Each nombrePropiedad As String In properties
          listapropiedades.Add(nombrePropiedad)
        Next
      End If
    End If
  End Sub

  ''' <summary>
  ''' Devuelve la lista de propiedades de una clase
  ''' </summary>
  ''' <param name="unaClase">una instancia de la clase que quiere conocer sus propiedades</param>
  ''' <returns>Una lista de cadenas, con el nombre de cada propiedad de la clase</returns>
  Private Shared Function ListaPropiedadesDeLaClase(unaClase As Object) As List(Of String)
    ' Never returns Nothing. A Nothing instance gives an empty list.
    Dim resultado As New List(Of String)
    If (Not (unaClase Is Nothing)) Then
      Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(unaClase)
      If properties Is Nothing = False Then
        For Each propiedad As PropertyDescriptor In properties
          resultado.Add(propiedad.Name)
        Next
      End If
    End If

    Return resultado
  End Function
#End Region

#Region "IDisposable Support"
  Private _disposedValue As Boolean
  ReadOnly Property IsDisposed As Boolean
    Get
      Return _disposedValue
    End Get
  End Property
  Protected Overridable Sub Dispose(quienMeLLama As Boolean)
    ' Disposal only sets the flag. Subscribers stay attached, and events can still be raised
    ' afterwards.
    If Not Me._disposedValue Then
      _disposedValue = True
      If quienMeLLama Then
      End If
    End If
  End Sub
  ' Visual Basic agrega este código para implementar correctamente el modelo descartable.
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
End Namespace
