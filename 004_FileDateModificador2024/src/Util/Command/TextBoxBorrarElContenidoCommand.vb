' Clears a WPF TextBox passed as the command parameter. The constructor fills the base class's
' protected delegate fields with this class's execute and can-execute methods and sets Ctrl+D as
' the gesture. It leaves the start and completed events off, so base Execute invokes the action
' directly. Because a predicate is set, the base CanExecuteChanged ties subscribers to
' CommandManager.RequerySuggested.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input


Namespace Util.Command
''' <summary>
''' <para>
'''     Command para borrar el contenido de un control System.Windows.Controls.TextBox
''' </para>
''' <para>
'''     <see cref="UcForm"/>
''' </para>
''' </summary>
Public Class TextBoxBorrarElContenidoCommand
    Inherits DelegateCommand


    ''' <summary>
    ''' <para>
    '''      Constructor
    ''' </para>
    ''' <para>
    '''     Completamos el componente padre con las funcionalidades especificas que necesitemos
    ''' </para>
    ''' </summary>
    Public Sub New()
        Dim lvActionCasted As Action(Of Object) = New Action(Of Object)(AddressOf CmdExecute)
        Dim lvPredicateCasted As Predicate(Of Object) = New Predicate(Of Object)(AddressOf CmdCanExecute)
        Dim lvKeyGesture As KeyGesture = New System.Windows.Input.KeyGesture(System.Windows.Input.Key.D, ModifierKeys.Control, "Borrar [Ctrl+D]")

        ' Inside the constructor, the declaring type is this class, so the name becomes
        ' "TextBoxBorrarElContenidoCommand".
        Dim lvComandoNombre As String = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
        Dim lvComandoDescripcion As String = "Borra el contenido de texto de un control System.Windows.Controls.TextBox pasado por parámetro"
        Dim lvDispararEventosExecuterStartCompleted As Boolean = False

        _executeAction = lvActionCasted
        ' This must be set before any control subscribes to CanExecuteChanged, because the base
        ' add handler checks this field at subscription time.
        _canExecuteAction = lvPredicateCasted
        Me.KeyGesture = lvKeyGesture
        Me.ComandoNombre = lvComandoNombre
        Me.ComandoDescripcion = lvComandoDescripcion
        Me.DispararEventosExecuterStartCompleted = lvDispararEventosExecuterStartCompleted

    End Sub

    Private Sub CmdExecute(parameter As Object)

        If parameter IsNot Nothing Then

            Dim lvTextBox As TextBox = Nothing

            Try

                ' A parameter of any other type yields Nothing and is ignored.
                lvTextBox = TryCast(parameter, TextBox)

                If lvTextBox IsNot Nothing Then
                    If lvTextBox.Text.Length > 0 Then lvTextBox.Clear()     'Solo limpiamos si tiene contenido
                End If

            Catch ex As Exception

            Finally
                If lvTextBox IsNot Nothing Then lvTextBox = Nothing
            End Try
        End If

    End Sub

    Private Function CmdCanExecute(parameter As Object) As Boolean

        Dim resultadoFunc As Boolean = False

        If parameter IsNot Nothing Then

            Dim lvTextBox As TextBox = TryCast(parameter, TextBox)

            ' For example, Text "" gives False and "abc" gives True, so the command is disabled
            ' for empty boxes.
            If lvTextBox IsNot Nothing AndAlso lvTextBox.Text.Length > 0 Then resultadoFunc = True
        End If

        Return resultadoFunc
    End Function


#Region "IDisposable Support"
    Private _disposedValue As Boolean          ' Se detectan llamadas redundantes

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            ' The flag is set first so that later calls skip the body. The base call always
            ' receives True, so its cleanup runs whatever argument arrives here.
            _disposedValue = True

            MyBase.Dispose(True)

        End If

    End Sub

#End Region

End Class
End Namespace
