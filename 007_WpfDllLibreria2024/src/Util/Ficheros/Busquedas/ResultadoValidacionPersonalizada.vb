' Carries the outcome of one validation: a validity flag, a problem kind and an optional
' description kept in ErrorContent. The parameterless constructor, Reset and Empty all produce the
' valid, None, Nothing state that IsEmpty recognises. The three-argument constructor sets all
' three values at once, and ToString and ToInforme format them for display.
Option Explicit On
Option Infer On
Option Strict On

Imports System.Globalization
Imports System.IO

Namespace Util.Ficheros.Busquedas
    Public Class ResultadoValidacionPersonalizada
        Implements IDisposable

        Public Property IsValid As Boolean
        Public Property TipoProblema As TipoProblemaValidacionE

        ''' <summary>
        ''' Read-only to callers; the constructors, Reset and Dispose set it through the backing
        ''' field _ErrorContent, and the three-argument constructor stores a String there.
        ''' </summary>
        Public ReadOnly Property ErrorContent As Object


        Public Sub New()
            TipoProblema = TipoProblemaValidacionE.None
            IsValid = True
            TipoProblema = TipoProblemaValidacionE.None
            Me._ErrorContent = Nothing
        End Sub
        Public Shared Function CreateNew() As ResultadoValidacionPersonalizada

            Return New ResultadoValidacionPersonalizada

        End Function

        ''' <summary>
        ''' The arguments are stored as given, and nothing checks that IsValid agrees with the
        ''' problem kind.
        ''' </summary>
        Public Sub New(ByVal paramIsValid As Boolean,
                        ByVal paramTipoProblema As TipoProblemaValidacionE,
                        ByVal paramDescripcionProblema As String)
            TipoProblema = TipoProblemaValidacionE.None
            IsValid = paramIsValid
            TipoProblema = paramTipoProblema
            Me._ErrorContent = paramDescripcionProblema
        End Sub

        Public Sub Reset()
            IsValid = True
            TipoProblema = TipoProblemaValidacionE.None
            Me._ErrorContent = Nothing
        End Sub

        Public Shared Function Empty() As ResultadoValidacionPersonalizada
            Return CreateNew()
        End Function
        ''' <summary>
        ''' Matches only the default state; after Dispose it returns False, because Dispose sets
        ''' IsValid to False.
        ''' </summary>
        Public Function IsEmpty() As Boolean
            If IsValid = True AndAlso
                    TipoProblema = TipoProblemaValidacionE.None AndAlso
                    Me.ErrorContent Is Nothing Then
                Return True
            Else
                Return False
            End If

        End Function

        Public Overrides Function ToString() As String
            ' IsValid is right-aligned in 5 characters (" True" or "False") and TipoProblema in
            ' 25; a Nothing ErrorContent prints as an empty string.
            Return $"IsValid [{IsValid,5}] * {TipoProblema,25} * {ErrorContent?.ToString} "

        End Function
        Friend Function ToInforme() As String

            Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                With sw
                    .WriteLine("----")
                    .WriteLine("Clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    .WriteLine("Datos de esta clase")
                    .WriteLine("------------------------------------")
                    ' Labels are padded to 25 characters so the values line up.
                    .WriteLine("{0,-25}: [{1}]", " - IsValid             ", IsValid)
                    .WriteLine("{0,-25}: [{1}]", " - TipoProblema     ", TipoProblema)
                    .WriteLine("{0,-25}: [{1}]", " - DescripcionProblema    ", ErrorContent?.ToString)
                    .Flush()
                    ToInforme = .ToString
                End With
            End Using
        End Function


#Region "Parte IDisposable "

        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Clearing runs only once, and leaving IsValid False makes a disposed result neither valid
        ''' nor empty.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            If Not Me.campoDisposedValue Then

                campoDisposedValue = True

                ' IMPORTANTE:
                ' Liberar sólo los campos de esta clase.
                ' Los campos de las clases base se liberarán en el dispose de las clases base.

                Me.IsValid = False
                Me.TipoProblema = TipoProblemaValidacionE.None
                Me._ErrorContent = Nothing

            End If
        End Sub

        ' Visual Basic agregó este código para implementar correctamente el patrón descartable.
        Public Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)

            System.GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class
End Namespace
