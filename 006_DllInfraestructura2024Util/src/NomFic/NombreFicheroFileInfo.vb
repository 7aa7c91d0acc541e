Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Interfaces

Namespace NomFic

    ''' <summary>
    ''' Holds one FileInfo and raises NombreFicheroChanged whenever the stored path changes,
    ''' including to or from Nothing.
    ''' </summary>
    Public Class NombreFicheroFileInfo
        Implements IDisposable

#Region "Campos"

        Private campoNombreFicheroFI As System.IO.FileInfo

#End Region

#Region "Evento de cambio nombre de Fichero"
        ''' <summary>
        ''' Evento que salta cuando Cambia el campo
        ''' </summary>
        Public Event NombreFicheroChanged As EventHandler(Of EventArgs)
        Protected Sub OnNombreFicheroChanged(ByVal sender As Object, ByVal e As EventArgs)

            RaiseEvent NombreFicheroChanged(sender, e)

        End Sub
        Protected Sub OnNombreFicheroChanged()
            RaiseEvent NombreFicheroChanged(Me, New EventArgs)
        End Sub

#End Region

#Region "Propiedades"

        Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo
            Get

                If campoNombreFicheroFI Is Nothing Then
                    Return Nothing
                Else
                    Return campoNombreFicheroFI
                End If

            End Get
            Set(value As System.IO.FileInfo)
                ' Stores a new FileInfo built from value.FullName rather than the caller's object,
                ' so cached state in the caller's instance is not shared. Paths are compared
                ' case-insensitively under the current culture: setting "C:\Data\a.txt" after
                ' "c:\data\A.TXT" keeps the old object and raises no event.
                Dim existioEvento As Boolean = False

                If campoNombreFicheroFI Is Nothing AndAlso value Is Nothing Then
                    existioEvento = False

                End If

                If campoNombreFicheroFI Is Nothing AndAlso value IsNot Nothing Then
                    campoNombreFicheroFI = New System.IO.FileInfo(value.FullName)
                    existioEvento = True
                End If

                If campoNombreFicheroFI IsNot Nothing AndAlso value Is Nothing Then
                    existioEvento = True

                    campoNombreFicheroFI = Nothing
                End If

                If campoNombreFicheroFI IsNot Nothing AndAlso value IsNot Nothing Then

                    If Not String.Equals(campoNombreFicheroFI.FullName, value.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                        campoNombreFicheroFI = New System.IO.FileInfo(value.FullName)

                        existioEvento = True
                    End If
                End If

                'Necesitaba  RaiseEvent ahora solo interesa comunicar al foco que se ha cambiado la ruta base
                If existioEvento Then
                    OnNombreFicheroChanged()
                End If

            End Set
        End Property

#End Region


#Region "Constructores"
        ''' <summary>
        ''' The field is already Nothing here, so this assignment raises no event.
        ''' </summary>
        Protected Sub New()

            ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")

            ValorEntradaNombreFicheroFI = Nothing

        End Sub

        ''' <summary>
        ''' A non-Nothing argument raises NombreFicheroChanged during construction, before any
        ''' handler can be attached.
        ''' </summary>
        Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo)
            Me.New()

            ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo

        End Sub

        Public Shared Function CreateNew() As NombreFicheroFileInfo
            Return New NombreFicheroFileInfo()
        End Function

        Public Shared Function Create(paramNombreFicheroFileInfo As System.IO.FileInfo) As NombreFicheroFileInfo
            Dim resultado As NombreFicheroFileInfo = New NombreFicheroFileInfo With {
                        .ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo}

            Return resultado
        End Function

#End Region

        ''' <summary>
        ''' Nos dice si el objeto es valido o no en si mismo
        ''' </summary>
        ''' <remarks>
        ''' Si el objeto no es válido saldrá False en ResultadoValidacion
        ''' </remarks>
        Public Property ResultadoValidacion As ValidationResult

        ''' <summary>
        ''' Validates this wrapper itself under the current culture and keeps the result.
        ''' </summary>
        Public Function Validate() As ValidationResult

            Using objValidator = New NombreFicheroFileInfoValidationRule()
                ResultadoValidacion = objValidator.Validate(Me, Globalization.CultureInfo.CurrentCulture)
            End Using

            Return ResultadoValidacion
        End Function


        ''' <summary>
        ''' False when ResultadoValidacion is Nothing, which the public setter allows.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get

                If ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return ResultadoValidacion.IsValid
                End If
            End Get
        End Property


#Region "Destruccion"

        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            'Patrón para implementar el destructor no hay que retocarlo si no es necesario. Esta clase no tiene

            'Con esto nos curamos en salud cuando nos llamen varias veces
            If Not IsDisposed Then

                ' Clears the field directly rather than through the property, so Dispose raises no
                ' NombreFicheroChanged. The disposed flag is set only on this branch.
                If paramQuienMeLLama Then
                    'Libera recursos administrados cuando nos llaman explicitamente Dispose()

                    campoDisposedValue = True
                    'sobra con poner ObjetoInterno = null ya se encarga Microsoft de liberar los recursos administrados
                    If Not campoNombreFicheroFI Is Nothing Then campoNombreFicheroFI = Nothing

                Else
                    'Libera recursos administrados cuando llama el GC

                    'Este ejemplo NO TIENE mas recursos administrados a liberar cuando el GC llama al Dispose
                End If

            End If

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            'No tocar de aquí; Pasarle a Dispose(Boolean paramQuienMeLLama):Void el valor de True porque soy yo quien realiza la llamada a Dispose.
            Dispose(True)

            'Si lleva Destructor entonces SuperessFinalice
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
