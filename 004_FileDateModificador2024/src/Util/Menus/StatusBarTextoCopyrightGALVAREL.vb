Imports Dll_Infraestructura2024.Util.Interfaces

Namespace Util.Menus


    ''' <summary>
    ''' StatusBarTextoCopyrightGALVAREL.vb (Para hacerlo caso de libro)
    ''' </summary>
    ''' <remarks></remarks>
    Public Class StatusBarTextoCopyrightGALVAREL
        Implements ICommandSencilla,
                   IDisposable


#Region "Campos y/o Constantes"
        ''' <summary>
        ''' Año inicial del periodo de copyright.
        ''' </summary>
        ''' <remarks></remarks>
        Private Const AÑO_INICIO As Int32 = 2024


#End Region

#Region "Propiedades"
        ''' <summary>
        ''' Devuelve: una cadena de caracteres con los año de copyright generado.
        ''' </summary>
        ''' <value>String</value> ' Valor.
        ''' <returns></returns> 
        ''' <remarks></remarks>
        Public ReadOnly Property GetTextoCopyright() As String
            Get
                ' This stays empty until ExecuteTrabajo has run, and becomes Nothing after
                ' Dispose.
                Return _GetTextoCopyright
            End Get
        End Property

        ''' <summary>
        ''' CORRESPONDIENTE A LA PROPIEDAD PÚBLICA - GetTextoCopyright(), 
        ''' (se le recomienda asignarle cadena vacía).
        ''' </summary>
        ''' <remarks></remarks>
        Private _GetTextoCopyright As String = String.Empty

#End Region


#Region "Constructores"
        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            MyBase.New()

        End Sub

        ''' <summary>
        ''' Método fabricador de instancia de la propia clase.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CreateNew() As StatusBarTextoCopyrightGALVAREL

            Return New StatusBarTextoCopyrightGALVAREL()

        End Function
#End Region

#Region "Métodos"

        ''' <summary>
        ''' Genera el texto con los años de copyright.
        ''' </summary>
        ''' <returns>Cadena de caracteres con el texto de copyright.</returns>
        ''' <remarks></remarks>
        Private Function GenerarTextoCopyright() As String
            Dim cadenaCopyright As String

            cadenaCopyright = String.Empty

            ' The three checks split the current year into before, equal to, and after AÑO_INICIO.
            ' Before or equal shows only the current year. A later year Y shows "AÑO_INICIO - Y".
            If Date.Now.Year < AÑO_INICIO Then
                cadenaCopyright = String.Format(" Copyright © Desde [1997] - Pedro ('pgl77') López García - {0:0000}", Date.Now.Year)
            End If

            If Date.Now.Year = AÑO_INICIO Then
                cadenaCopyright = String.Format(" Copyright © Desde [1997] - Pedro ('pgl77') López García - {0:0000}", Date.Now.Year)
            End If

            If Date.Now.Year > AÑO_INICIO Then
                cadenaCopyright = String.Format(" Copyright © Desde [1997] - Pedro ('pgl77') López García - {0:0000} - {1:0000}", AÑO_INICIO, Date.Now.Year)
            End If

            ' The result is stored so GetTextoCopyright can return it without regenerating it.
            _GetTextoCopyright = cadenaCopyright

            Return cadenaCopyright

        End Function

#End Region

#Region "Implementación de la Interface ICommandSencilla"

        ''' <summary>
        ''' Generado Evento (correspondiente al acceso al miembro de la Interface),
        ''' Nunca se ejecutará.
        ''' </summary>
        ''' <remarks></remarks>
        Public Event CanExecuteChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ICommandSencilla.CanExecuteChanged


        ''' <summary>
        ''' This always returns True, and CanExecuteChanged is never raised.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            Return True

        End Function


        ''' <summary>
        ''' Callers must run this before reading GetTextoCopyright.
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

            Me.GenerarTextoCopyright()

        End Sub

#End Region

#Region "Implementación de la Interface IDisposable"
        Private campoDisposedValue As Boolean = False

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then     ' El disposedValue que se comprueba puede abarcar a más de una variable.
                ' Only a call with True marks the instance disposed and clears the text.
                If paramQuienMeLLama Then
                    '' código solo para el caso de liberar recursos gestionados.
                    '' Ponemos esta clase en estado 'Disposed'.
                    Me.campoDisposedValue = True
                    Me._GetTextoCopyright = Nothing
                End If

            End If
        End Sub


        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ' Visual Basic agrega este código para implementar correctamente el modelo Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            '' No cambie este código. Coloque el código de limpieza en Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
