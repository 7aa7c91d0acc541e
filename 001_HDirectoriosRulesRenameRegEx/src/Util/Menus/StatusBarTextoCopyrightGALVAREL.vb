Imports Dll_Infraestructura2024.Util.Interfaces
Imports System.ComponentModel

Namespace Util.Menus
    Public Class StatusBarTextoCopyrightGALVAREL
        Implements ICommandSencilla, IDisposable

        ' Campos
        Private Const AÑO_INICIO As Integer = 2024
        ''' <summary>
        ''' Cached result of the last ExecuteTrabajo call; empty until then and Nothing after
        ''' Dispose.
        ''' </summary>
        Private _GetTextoCopyright As String = String.Empty
        Private campoDisposedValue As Boolean

#Region "Properties"
        Public ReadOnly Property GetTextoCopyright As String
            Get
                Return Me._GetTextoCopyright
            End Get
        End Property
#End Region

#Region "Constructor"
        Public Sub New()
            Me._GetTextoCopyright = String.Empty
        End Sub

        ''' <summary>
        ''' Factory equivalent to New; the returned instance starts with empty text.
        ''' </summary>
        Public Shared Function CreateNew() As StatusBarTextoCopyrightGALVAREL
            Return New StatusBarTextoCopyrightGALVAREL()
        End Function
#End Region

#Region "Funciones"
        Private Function GenerarTextoCopyright() As String
            Dim TextoCopyright As String
            TextoCopyright = String.Empty

            ' The three year comparisons are mutually exclusive, so exactly one assignment runs;
            ' the current year is read from the local clock each time.
            If DateTime.Now.Year < AÑO_INICIO Then TextoCopyright = $" Copyright © Desde [1997] - Luis ('lvx07') Ortega Prado - {DateTime.Now.Year:0000}"

            If DateTime.Now.Year = AÑO_INICIO Then TextoCopyright = $" Copyright © Desde [1997] - Luis ('lvx07') Ortega Prado - {DateTime.Now.Year:0000}"

            ' Only after the start year does the text show a range: with the current year one past
            ' the constant, both years appear separated by " - ", while in the start year or
            ' earlier only the current year is printed.
            If DateTime.Now.Year > AÑO_INICIO Then TextoCopyright = $" Copyright © Desde [1997] - Luis ('lvx07') Ortega Prado - {AÑO_INICIO:0000} - {DateTime.Now.Year:0000}"
            ' Storing the text here is what makes GetTextoCopyright reflect the command's work.
            Me._GetTextoCopyright = TextoCopyright
            Return TextoCopyright

        End Function

        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged
#End Region


#Region "Methods"

        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Return True
        End Function

        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            ' The return value is dropped; the result reaches callers only through
            ' GetTextoCopyright.
            Me.GenerarTextoCopyright()
        End Sub
#End Region

#Region "Miembros de IDisposable"

        ''' <summary>
        ''' Devuelve TRUE-> Si este objeto está disposed
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Método que realmente libera los recursos del objeto
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                ' The cleanup and the flag change happen only when called with True, which
                ' Dispose() always passes.
                If paramQuienMeLLama Then
                    Me.campoDisposedValue = True
                    Me._GetTextoCopyright = Nothing
                End If
            End If
        End Sub

        ' Este código se agrega para implementar correctamente el patrón descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(bool paramQuienMeLLama).
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
