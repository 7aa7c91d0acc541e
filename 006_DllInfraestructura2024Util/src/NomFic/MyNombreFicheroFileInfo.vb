' Holds one file path as a FileInfo and raises NombreFicheroChanged whenever a different full path
' is assigned. Both the getter and the setter build new FileInfo objects from FullName, so callers
' never hold the stored instance. Disposing only sets a flag and drops the stored FileInfo.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.IO

Namespace NomFic

Public Class MyNombreFicheroFileInfo
    Implements IDisposable

    Public Event NombreFicheroChanged As EventHandler(Of EventArgs)

    Private campoNombreFicheroFI As FileInfo

    Protected Sub OnNombreFicheroChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent NombreFicheroChanged(sender, e)
    End Sub

    Protected Sub OnNombreFicheroChanged()
        RaiseEvent NombreFicheroChanged(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Nombre de fichero; solo se dispara el evento si el nombre completo cambia
    ''' </summary>
    Public Property ValorEntradaNombreFicheroFI() As FileInfo
        Get
            If campoNombreFicheroFI Is Nothing Then
                Return Nothing
            Else
                ' A fresh FileInfo is returned on each read, so changes a caller makes to it
                ' cannot reach the stored instance.
                Return New FileInfo(campoNombreFicheroFI.FullName)
            End If
        End Get
        Set(value As FileInfo)
            If value Is Nothing Then
                ' Clearing to Nothing raises no event, even when a path was held before.
                campoNombreFicheroFI = value
            Else
                If campoNombreFicheroFI Is Nothing Then
                    campoNombreFicheroFI = New FileInfo(value.FullName)
                    OnNombreFicheroChanged()
                Else
                    ' The comparison is ordinal and case-sensitive, so "C:\a.txt" replaced by
                    ' "C:\A.TXT" counts as a change and raises the event.
                    If Not String.Equals(campoNombreFicheroFI.FullName, value.FullName) Then
                        campoNombreFicheroFI = New FileInfo(value.FullName)
                        OnNombreFicheroChanged()
                    End If
                End If
            End If
        End Set
    End Property

    Protected Sub New()
        Me.ValorEntradaNombreFicheroFI = Nothing
    End Sub

    Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
        Me.New()
        ' The event fires here during construction, before any handler can be attached, so
        ' subscribers never see the initial path.
        Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
    End Sub

    Public Shared Function CreateNew() As MyNombreFicheroFileInfo
        Return New MyNombreFicheroFileInfo()
    End Function

    Public Shared Function Create(ByVal paramNombreFicheroFileInfo As FileInfo) As MyNombreFicheroFileInfo
        ' The With initializer runs before the object is returned, so, as with the constructor, no
        ' handler sees this first assignment.
        Return New MyNombreFicheroFileInfo() With {.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo}
    End Function

#Region " IDISPOSABLE "
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
#Region " IDisposable Support "
    Private campoDisposedValue As Boolean        ' Para detectar llamadas redundantes.

    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Llamada a recursos libres y compartidos
        If Not campoDisposedValue Then
            ' A call with False does nothing and leaves IsDisposed false; only Dispose() sets the
            ' flag, and a repeat call does nothing.
            If paramQuienMeLLama Then
                campoDisposedValue = True
                If Not campoNombreFicheroFI Is Nothing Then
                    campoNombreFicheroFI = Nothing
                End If
            Else
                ' Nada
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Llama a Dispose(disposing As Boolean)
        ' para que libere los recursos gestionados y no gestionados
        Dispose(True)
        ' Evita que Garbage Collector llame otra vez al destructor Finalize
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
End Namespace
