Imports System
Imports Dll_Infraestructura2024.Util.Interfaces

Namespace Util.Menus

''' <summary>
''' Informacion COPYRIGHT de la herramienta (GALVAREL)
''' </summary>
Public Class StatusBarTextoCopyrightGALVAREL
    Implements IDisposable
    Implements ICommandSencilla

    ''' <summary>
    ''' Año de inicio del Texto Copyright
    ''' </summary>
    Private Const AÑO_INICIO As Integer = 2024

    ''' <summary>
    ''' El texto que sacaressmos de COPYRIGHT
    ''' </summary>
    Public ReadOnly Property GetTextoCopyright As String = String.Empty

    ''' <summary>
    ''' Nothing is computed here. GetTextoCopyright stays empty until ExecuteTrabajo runs.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Same as New: it returns a fresh instance with no text yet.
    ''' </summary>
    Public Shared Function CreateNew() As StatusBarTextoCopyrightGALVAREL
        Return New StatusBarTextoCopyrightGALVAREL()
    End Function

    ''' <summary>
    ''' Método que calcula el texto de COPYRIGHT
    ''' </summary>
    ''' <returns>string que informa del copyright</returns>
    Private Function GenerarTextoCopyright() As String
        ' Creo el texto que aparecera en la tira de espera
        Dim laFechaDeCopyrigth As String = String.Empty

        ' Dependiendo del año que estemos, saco por pantalla uno u otro texto.
        If (System.DateTime.Now.Year < AÑO_INICIO) Then
            ' Up to and including AÑO_INICIO, only the current year is shown. This branch and the
            ' next one give the same text.
            laFechaDeCopyrigth = String.Format(" Copyright © Desde [1997] - Autor de Ejemplo - {0:0000}", System.DateTime.Now.Year)
        End If
        If (System.DateTime.Now.Year = AÑO_INICIO) Then
            laFechaDeCopyrigth = String.Format(" Copyright © Desde [1997] - Autor de Ejemplo - {0:0000}", System.DateTime.Now.Year)
        End If
        If (System.DateTime.Now.Year > AÑO_INICIO) Then
            ' After AÑO_INICIO the text shows a range, so a later year Y gives "... - 2024 - Y".
            laFechaDeCopyrigth = String.Format(" Copyright © Desde [1997] - Autor de Ejemplo - {0:0000} - {1:0000}", AÑO_INICIO, System.DateTime.Now.Year)
        End If

        ' The result is stored so GetTextoCopyright returns it. The text starts with a space.
        Me._GetTextoCopyright = laFechaDeCopyrigth

        ' Devuelvo el Texto de Copyright
        Return laFechaDeCopyrigth
    End Function

    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

    ''' <summary>Comando que se ejcutara siempre</summary>
    ''' <returns>Siempre es ejecutable</returns>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        ' There is no condition, so the command can always run.
        Return True
    End Function

    ''' <summary>Se encarga de realizar el trabajo el Texto de Copyright</summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        Me.GenerarTextoCopyright()
    End Sub

#Region " Clase abstracta predefinida para limpiar recursos "

    Private campoDisposedValue As Boolean
    ''' <summary> Esta implementado de forma correcta/general el método Dispose() </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Es desechable esta clase/objeto
    ''' </summary>
    ''' <param name="paramQuienMeLLama">Estamos liberando recursos</param>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' Limpio mis recurso(s) limpos 
        If Not Me.campoDisposedValue Then
            ' The disposed flag is set only when this is called with True. Dispose(False) leaves
            ' the object as it was.
            If (paramQuienMeLLama) Then
                'Libera recursos administrados (objetos administrados).
                Me.campoDisposedValue = True
                ' Establece los campos grandes en NULL.
                Me._GetTextoCopyright = Nothing
            End If
        End If
    End Sub

    ''' <summary>Dispose()</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambiar este código.  Coloque el código de limpieza en el método Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        ' Quito de la cola de finalizacion.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
