' Keeps a list of validation messages for each property in a dictionary, exposes it through
' INotifyDataErrorInfo, and raises ErrorsChanged whenever a property's list changes. Derived
' classes add or remove single messages, or replace a property's whole list. CallerMemberName
' supplies the property name when these are called from inside a property. A flattened view joins
' each property's messages into one string. Assigning that view clears every entry and then adds
' the new ones back. Only the mutating methods take the private lock; GetErrors, HasErrors and the
' flattening getter read the dictionary without it.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Linq

Namespace Interfaces
Public Class ImplementacionINotifyDataErrorInfo
    Inherits ImplementacionINotifyPropertyChanged
    Implements System.ComponentModel.INotifyDataErrorInfo

    ''' <summary>
    ''' The key is the property name. A Nothing key makes the dictionary methods throw, so an
    ''' explicit Nothing name is not accepted.
    ''' </summary>
    Private _diccionarioErrores As Dictionary(Of String, List(Of String))
    Private ReadOnly _lockDiccionarioErrores As Object

    Public Sub New()
        MyBase.New()
        _diccionarioErrores = New Dictionary(Of String, List(Of String))()
        _lockDiccionarioErrores = New Object()
    End Sub

#Region "Funciones para añadir los datos y levantar eventos"

    ''' <summary>
    ''' This stores the list object the caller passes in. Remove comes before Add so that an
    ''' existing key does not throw, and the event fires even when nothing changed.
    ''' </summary>
    Protected Sub NotifyDataErrorInfoAddTodosLosErrores(listaDeErrores As List(Of String), <CallerMemberName> Optional propertyName As String = Nothing)
        SyncLock (_lockDiccionarioErrores)
            _diccionarioErrores.Remove(propertyName)
            _diccionarioErrores.Add(propertyName, listaDeErrores)
            OnErrorsChanged(propertyName)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The event fires even when the property had no entry.
    ''' </summary>
    Protected Sub NotifyDataErrorInfoRemoveTodosLosErrores(<CallerMemberName> Optional propertyName As String = Nothing)
        SyncLock (_lockDiccionarioErrores)
            _diccionarioErrores.Remove(propertyName)
            OnErrorsChanged(propertyName)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The list is created on the first message. A duplicate message is ignored and raises no
    ''' event.
    ''' </summary>
    Public Sub NotifyDataErrorInfoAddUnError(unError As String, <CallerMemberName> Optional propertyName As String = Nothing)
        SyncLock (_lockDiccionarioErrores)
            If (_diccionarioErrores.ContainsKey(propertyName) = False) Then
                _diccionarioErrores.Add(propertyName, New List(Of String))
            End If

            If (_diccionarioErrores(propertyName).Contains(unError) = False) Then
                _diccionarioErrores(propertyName).Add(unError)
                OnErrorsChanged(propertyName)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' The key is dropped once its list is empty, so HasErrors turns False when the last message
    ''' goes. The event fires only if a message was really removed.
    ''' </summary>
    Protected Sub NotifyDataErrorInfoRemoveUnError(unError As String, <CallerMemberName> Optional propertyName As String = Nothing)
        SyncLock (_lockDiccionarioErrores)
            If (_diccionarioErrores.ContainsKey(propertyName) = True AndAlso _diccionarioErrores(propertyName).Contains(unError) = True) Then
                _diccionarioErrores(propertyName).Remove(unError)

                If (_diccionarioErrores(propertyName).Count = 0) Then
                    _diccionarioErrores.Remove(propertyName)
                End If

                OnErrorsChanged(propertyName)
            End If
        End SyncLock
    End Sub

    Public Property NotifyDataErrorInfoToListaErrores As Dictionary(Of String, String)
        Get
            Return NotifyDataErrorInfoGetListaErrores()
        End Get
        Set(value As Dictionary(Of String, String))
            NotifyDataErrorInfoSetListaErrores(value)
        End Set
    End Property

    ''' <summary>
    ''' For example, Nombre with messages "a" and "b" becomes one entry, "a" &amp; NewLine &amp;
    ''' "b".
    ''' </summary>
    Private Function NotifyDataErrorInfoGetListaErrores() As Dictionary(Of String, String)
        Dim lista As Dictionary(Of String, String) = New Dictionary(Of String, String)()

        If (_diccionarioErrores Is Nothing OrElse _diccionarioErrores.Count = 0) Then
            Return lista
        End If

        For Each kvpListaErrores In _diccionarioErrores
            Dim clave As String = kvpListaErrores.Key

            For Each item In kvpListaErrores.Value
                If (lista.ContainsKey(clave) = True) Then
                    lista(clave) = lista(clave) & Environment.NewLine & item
                Else
                    lista.Add(clave, item)
                End If
            Next
        Next

        Return lista
    End Function

    Private Sub NotifyDataErrorInfoSetListaErrores(listaErrores As Dictionary(Of String, String))
        ' Clearing raises ErrorsChanged for each property that had errors. Properties present in
        ' the new set then get an event, one per entry.
        SyncLock (_lockDiccionarioErrores)
            Dim clavesAnteriores As New List(Of String)(_diccionarioErrores.Keys)
            _diccionarioErrores.Clear()

            For Each claveAnterior In clavesAnteriores
                OnErrorsChanged(claveAnterior)
            Next

            If (listaErrores Is Nothing OrElse listaErrores.Count = 0) Then
                Return
            End If

            For Each kvpErrores In listaErrores
                ' Each joined value goes back in as a single message. A read-then-assign round
                ' trip therefore turns "a" and "b" into one two-line message. The nested lock on
                ' the same object is allowed because Monitor is reentrant on the same thread.
                NotifyDataErrorInfoAddUnError(kvpErrores.Value, kvpErrores.Key)
            Next
        End SyncLock
    End Sub

#End Region

#Region "Funciones de INotifyDataErrorInfo"

    Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

    Protected Sub OnErrorsChanged(e As DataErrorsChangedEventArgs)
        RaiseEvent ErrorsChanged(Me, e)
    End Sub

    Protected Sub OnErrorsChanged(propertyName As String)
        Dim e As New DataErrorsChangedEventArgs(propertyName)
        OnErrorsChanged(e)
    End Sub

    Public Function GetErrors(propertyName As String) As System.Collections.IEnumerable Implements INotifyDataErrorInfo.GetErrors
        If (String.IsNullOrEmpty(propertyName) = True) Then
            ' A null or empty name asks for errors of the whole object. This returns the
            ' individual messages of every property.
            Return _diccionarioErrores.Values.SelectMany(Function(l) l).ToList()
        Else
            If (_diccionarioErrores.ContainsKey(propertyName) = True) Then
                ' Returns the stored list itself, so later additions show up through it.
                Return _diccionarioErrores(propertyName)
            Else
                ' An unknown property gives Nothing rather than an empty sequence.
                Return Nothing
            End If
        End If 'If (String.IsNullOrEmpty(propertyName) = True)
    End Function

    Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
        Get
            ' A key with an empty list, stored through NotifyDataErrorInfoAddTodosLosErrores,
            ' still counts as an error.
            Return (_diccionarioErrores.Count > 0)
        End Get
    End Property

    Private _disposedValue As Boolean

    ''' <summary>
    ''' The guard makes this run once. The class releases nothing of its own, then hands off to the
    ''' base Dispose.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If (_disposedValue) Then
            Return
        End If 'If (_disposedValue)

        _disposedValue = True

        If (disposing) Then

        End If 'If (disposing)


        MyBase.Dispose(True)

    End Sub

#End Region

End Class
End Namespace
