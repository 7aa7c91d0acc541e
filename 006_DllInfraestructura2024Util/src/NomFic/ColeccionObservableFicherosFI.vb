Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace NomFic
''' <summary>
''' Observable list of FileInfo for binding. Instances come from CreateNew, Empty, Create or the
''' copying constructor.
''' </summary>
Public Class ColeccionObservableFicherosFI
  Inherits ObservableCollection(Of FileInfo)
  Implements IDisposable

#Region "Constructores"
  Protected Sub New()
    MyBase.New()
  End Sub

  Public Shared Function CreateNew() As ColeccionObservableFicherosFI
    Return New ColeccionObservableFicherosFI
  End Function

  Public Shared Function Create(paramColeccion As ObservableCollection(Of FileInfo)) As ColeccionObservableFicherosFI
    Return New ColeccionObservableFicherosFI(paramColeccion)
  End Function

  ''' <summary>
  ''' Copies the element references into a new list, so later changes to paramColeccion are not
  ''' reflected here. Nothing or an empty collection gives an empty list.
  ''' </summary>
  Public Sub New(paramColeccion As ObservableCollection(Of FileInfo))
    Me.New
    MyBase.Clear()
    If paramColeccion Is Nothing OrElse paramColeccion.Count = 0 Then Exit Sub
    For Each Elemento As FileInfo In paramColeccion
      Me.Add(Elemento)
    Next
  End Sub
#End Region

  ''' <summary>
  ''' Returns a new instance on every call, so disposing one never empties another.
  ''' </summary>
  Public Shared Function Empty() As ColeccionObservableFicherosFI
    Return CreateNew()
  End Function

  Public Function IsEmpty() As Boolean
    Return (Me.Count = 0)
  End Function

  ''' <summary>
  ''' Lists one FullName per line, followed by the count.
  ''' </summary>
  Friend Function ToInforme() As String
    Dim Salida As String
    Using S As New StringWriter(CultureInfo.CurrentCulture)
      S.WriteLine("----")
      S.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
      S.WriteLine("Datos de esta clase")
      For Each Fichero As FileInfo In Me
        S.WriteLine(Fichero.FullName)
      Next
      S.WriteLine(" - Ficheros Listados : [{0}]", Me.Count)
      S.Flush()
      Salida = S.ToString
    End Using
    Return Salida
  End Function

  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return campoDisposedValue
    End Get
  End Property

  Private campoDisposedValue As Boolean
  ''' <summary>
  ''' Only an explicit Dispose marks the object disposed and clears it. Clear raises a Reset
  ''' notification for bound views, and the list can still be filled afterwards.
  ''' </summary>
  Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

    ' ---------- Dispose temprano, si es necesario ----------
    If campoDisposedValue = True Then Exit Sub
    ' Si estamos aquí es que no hay disposed

    ' ---------- Liberar recursos administrados explícitamente ----------
    If paramQuienMeLLama = True Then
      'marcamos el objeto como desechado, ya que estamos liberando los recursos explicitamente
      campoDisposedValue = True

      'se libera los objetos gestionados
      MyBase.Clear()
    End If

  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' No cambie este código. Coloque el código de limpieza en el método "Dispose(disposing As Boolean)".
    Dispose(paramQuienMeLLama:=True)
    GC.SuppressFinalize(Me)
  End Sub

End Class
End Namespace
