Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Globalization

''' <summary>
''' <para>
''' CLASE QUE IMPLEMENTA LAS INTERFACES - (INotifyPropertyChanged)
''' y lógicamente - (INotifyPropertyChanging).
''' </para>
''' </summary>
''' <remarks>
''' La finalidad de «implementar» la interfaz INotifyPropertyChanged en una clase o Componente,
''' (que no tiene, ni veo que le aporte nada hacerlo), es que informe de un
''' cambio de un atributo o propiedad.
''' </remarks>
<Serializable()> _
Public Class ImplementacionINotifyPropertyChanged
    Implements INotifyPropertyChanged,
               INotifyPropertyChanging,
               IDisposable


#Region "Campos NonSerializables"
    ''' <summary>
    ''' NonSerialized keeps subscribers out of the serialized object graph. In Visual Basic it
    ''' applies to the event's hidden delegate field.
    ''' </summary>
    <NonSerialized()> _
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    <NonSerialized()> _
    Public Event PropertyChanging(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging


#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        GetNamePropertyChanged = String.Empty

    End Sub

#End Region


#Region "Métodos"

    '' EVENTO
    Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        ' A Nothing argument throws ArgumentException rather than ArgumentNullException.
        If e Is Nothing Then
            Throw New ArgumentException("No se admiten valores Nothing")
        End If
        ' llamada al método que requiere el nombre de una propiedad.
        OnPropertyChanged(e.PropertyName)
    End Sub

    '' EVENTO
    Protected Sub OnPropertyChanging(ByVal e As PropertyChangingEventArgs)
        If e Is Nothing Then
            Throw New ArgumentException("No se admiten valores Nothing")
        End If
        ' llamada al método que requiere el nombre de una propiedad.
        OnPropertyChanging(e.PropertyName)
    End Sub

    ''' <summary>
    ''' MÉTODO PARA NOTIFICAR Y LANZAR UN EVENTO. 
    ''' </summary>
    ''' <param name="nombreDeLaPropiedadChanged">Nombre de la propiedad, que ha cambiado de valor.</param>
    ''' <remarks></remarks>
    Protected Sub OnPropertyChanged(<CallerMemberName()> _
                                    Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)

        ' Si nombreDeLaPropiedadChanged NO contiene nada, no hay ninguna propiedad que proporcione un cambio.
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then Return

        ' Blank names return early above. WPF treats an empty name as "all properties
        ' changed", so that event is never raised from here. Called without an argument from a
        ' property, CallerMemberName supplies the property name.
        GetNamePropertyChanged = nombreDeLaPropiedadChanged

        ' Se dispara el evento.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))

    End Sub

    ''' <summary>
    ''' MÉTODO PARA NOTIFICAR Y LANZAR UN EVENTO. 
    ''' </summary>
    ''' <param name="nombreDeLaPropiedadChanging">Nombre de la propiedad, que se esta cambiando de valor.</param>
    ''' <remarks></remarks>
    Protected Sub OnPropertyChanging(<CallerMemberName()> _
                                     Optional ByVal nombreDeLaPropiedadChanging As String = Nothing)

        ' Si nombreDeLaPropiedadChanging NO contiene nada, no hay ninguna propiedad que proporcione un cambio.
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanging) Then Return

        ' The Changing path writes the same property as Changed, so GetNamePropertyChanged
        ' holds whichever notification ran last.
        GetNamePropertyChanged = nombreDeLaPropiedadChanging

        ' Se dispara el evento.
        RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(nombreDeLaPropiedadChanging))

    End Sub

#End Region

#Region "Propiedades"
    ''' <summary>
    ''' This is empty after construction and set only by the two notification methods.
    ''' </summary>
    Public Property GetNamePropertyChanged() As String

    ''' <summary>
    ''' Accessor and special-method prefixes are stripped. For example, "set_Nombre" gives
    ''' "Nombre", ".ctor" gives "", and "Finalize" gives "". Prefixes are tested on the
    ''' upper-case copy but removed from the original, so the result keeps its case. Blank input
    ''' returns an empty string.
    ''' </summary>
    Private Function CorregirNombrePropiedad(ByVal nombreDeLaPropiedadChanged As String) As String
        Dim nombreCorregidoPropiedadChanged As String

        nombreCorregidoPropiedadChanged = String.Empty

        If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then

            nombreCorregidoPropiedadChanged = nombreDeLaPropiedadChanged
            ' mi artilugio de corrección del nombre de la propiedad....
            Dim nombrePropiedadCorregido_UpperStr As String = nombreDeLaPropiedadChanged.ToUpper(CultureInfo.CurrentCulture)


            If nombrePropiedadCorregido_UpperStr.StartsWith("SET_", StringComparison.CurrentCultureIgnoreCase) OrElse nombrePropiedadCorregido_UpperStr.StartsWith("GET_", StringComparison.CurrentCultureIgnoreCase) Then
                nombreCorregidoPropiedadChanged = nombreCorregidoPropiedadChanged.Remove(0, 4)
            End If

            If nombrePropiedadCorregido_UpperStr.StartsWith(".CTOR", StringComparison.CurrentCultureIgnoreCase) Then
                nombreCorregidoPropiedadChanged = nombreCorregidoPropiedadChanged.Remove(0, 5)
            End If

            If nombrePropiedadCorregido_UpperStr.StartsWith(".CCTOR", StringComparison.CurrentCultureIgnoreCase) Then
                nombreCorregidoPropiedadChanged = nombreCorregidoPropiedadChanged.Remove(0, 6)
            End If

            If nombrePropiedadCorregido_UpperStr.StartsWith("FINALIZE", StringComparison.CurrentCultureIgnoreCase) Then
                nombreCorregidoPropiedadChanged = nombreCorregidoPropiedadChanged.Remove(0, 8)
            End If
            ' mi artilugio de corrección del nombre de la propiedad....

        End If

        Return nombreCorregidoPropiedadChanged

    End Function

#Region "Código Basura Abandonado"


    ''' <summary>
    ''' Calls to this method are compiled out unless DEBUG is defined.
    ''' </summary>
    <Conditional("DEBUG")> _
    <DebuggerStepThrough()> _
    Private Sub auxVerificarNombrePropiedad(ByVal nombreDeLaPropiedadChanged As String)
        ' Verificamos que existe la propiedad que ha cambiando sino produciremos un error, 
        ' para localizar esta equivocación.
        Dim colec As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me)

        ' comprabando que la propiedad existe....
        If colec IsNot Nothing Then

            '' Verificamos si existe la propiedad. Caso de no existir lanzamos una excepción.
            If colec(nombreDeLaPropiedadChanged) Is Nothing Then

                Dim className As String
                className = MethodBase.GetCurrentMethod().DeclaringType.Name

                Dim classDescriptorName As String
                classDescriptorName = TypeDescriptor.GetClassName(Me)


                Dim miListaAux_New As New List(Of String)
                For Each _print As String In colec
                    miListaAux_New.Add(_print)
                Next

            End If

            colec = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Método auxiliar que devuelve un listado de las propiedades
    ''' de la clases que se le manden.
    ''' </summary>
    ''' <param name="unaClase"></param>
    ''' <remarks>Su uso principal será en fases de desarrolllo, la finalidad
    ''' es que se lanze la depuración.
    ''' 
    ''' </remarks>
    Private Shared Function ListaPropiedadesDeLaClase(ByVal unaClase As Object) As List(Of String)

        ' A Nothing argument returns an empty list, never Nothing.
        Dim listaAux As New List(Of String)

        If unaClase IsNot Nothing Then

            Dim colecPropiedadesDeLaClase As PropertyDescriptorCollection

            '' localizamos las propiedades que posee la clase
            colecPropiedadesDeLaClase = TypeDescriptor.GetProperties(unaClase)

            If colecPropiedadesDeLaClase IsNot Nothing Then

                For Each _prop As PropertyDescriptor In colecPropiedadesDeLaClase
                    ' Names are added in the order TypeDescriptor returns them.
                    listaAux.Add(_prop.Name)
                Next

            End If

        End If

        Return listaAux

    End Function

#End Region

#End Region


#Region "Implementación de la Interface IDisposable"
    Private _disposedValue As Boolean = False        ' Para detectar llamadas redundantes

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal quienMeLLama As Boolean)
        ' Dispose only sets the flag, so IsDisposed can be checked by derived classes.
        If Not Me._disposedValue Then
            Me._disposedValue = True
        End If
    End Sub

    ''' <summary>
    ''' Esta variable, es para usar fuera de clase,
    ''' y es necesaria cuándo es accedida desde una clase que herede de esta.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' Visual Basic agrega este código para implementar correctamente el modelo Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
