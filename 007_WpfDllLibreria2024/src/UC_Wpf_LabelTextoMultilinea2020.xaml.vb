' Wraps a label and a text box in a user control and exposes them as plain properties: the label
' caption, the box text and whether the user may edit it. Changes in the inner box are re-raised
' as the control's own TextChanged event. A delete command clears the box and is enabled only
' while the box holds text. Most accessors test the named parts for Nothing and return an empty
' string or False instead of failing.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input


Partial Public Class UC_Wpf_LabelTextoMultilinea2020

    'REGLA-102-Eventos-Ok
    Public Shadows Event TextChanged As System.Windows.Controls.TextChangedEventHandler

    ''' <summary>
    ''' The forwarded sender is the inner text box, not this control, so handlers that inspect
    ''' sender see the box.
    ''' </summary>
    Private Sub TextBoxEntraDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxEntraFichero.TextChanged
        RaiseEvent TextChanged(sender, e)
    End Sub

    Public Property ZLabelContent As String
        Get
            If Me.labelDescripcion Is Nothing Then
                Return String.Empty
            Else
                Return CStr(labelDescripcion.Content)
            End If

        End Get
        Set(value As String)
            If Me.labelDescripcion IsNot Nothing Then
                labelDescripcion.Content = value
            End If
        End Set
    End Property

    'REGLA-103-Propiedades-Explicitas
    Public Overloads Property Text As String
        Get
            If Me.TextBoxEntraFichero Is Nothing Then
                Return String.Empty
            Else
                Return Me.TextBoxEntraFichero.Text
            End If
        End Get
        Set(value As String)
            Me.TextBoxEntraFichero.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Inverts the box's IsReadOnly, so True here means editable; with no box the getter reports
    ''' False and the setter does nothing.
    ''' </summary>
    Public Property ZPermitirModificacionesDelTexto() As Boolean

        Get
            If Me.TextBoxEntraFichero Is Nothing Then
                Return False
            Else
                Return Not Me.TextBoxEntraFichero.IsReadOnly
            End If
        End Get

        Set(value As Boolean)
            If Me.TextBoxEntraFichero IsNot Nothing Then
                Me.TextBoxEntraFichero.IsReadOnly = Not value
            End If
        End Set
    End Property

    Private Sub DeleteCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        TextBoxEntraFichero.Clear()
    End Sub
    Private Sub DeleteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Clearing an empty box would change nothing, so the command is offered only when the text
        ' length is above zero.
        e.CanExecute = AuxValidacionElTextBoxTieneTexto()
    End Sub
    Private Function AuxValidacionElTextBoxTieneTexto() As Boolean

        Dim miauxRetorno As Boolean = False

        If TextBoxEntraFichero IsNot Nothing Then
            If TextBoxEntraFichero.Text.Length > 0 Then
                miauxRetorno = True
            End If
        End If
        Return miauxRetorno
    End Function


End Class 'NO MAS LINEAS DESPUES DE ESTA
