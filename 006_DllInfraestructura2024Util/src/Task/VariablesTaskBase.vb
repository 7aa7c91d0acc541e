' Abstract base for long-running tasks that keeps their shared state: a progress reporter, a
' cancellation token, busy and status flags, percentage counters packaged in a
' PorcentajeRealizadoEventArgs, log settings, and a completion event that subclasses or callers
' raise through OnZTaskTerminada. Both constructors go through Reset, which restores the defaults,
' and the public one then stores the caller's reporter and token. ToInforme dumps this state as
' text. Dispose(Boolean) clears it, after which ToInforme reports the progress object and token as
' unset.
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Controls

Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Numeros

Namespace Task
    Public MustInherit Class VariablesTaskBase
            Inherits ImplementacionValidationResult
            Implements IDisposable

#Region "Eventos Task minda Output"

#Region "Evento TaskTerminada"
        Public Event ZTaskTerminada As EventHandler(Of EventArgs)

        ''' <summary>
        ''' Public, so any holder can raise it; handlers run synchronously on the calling thread
        ''' with this instance as sender.
        ''' </summary>
        Public Sub OnZTaskTerminada()
            RaiseEvent ZTaskTerminada(Me, New EventArgs())
        End Sub
#End Region  ' Evento TaskTerminada

#End Region

        '#Region "Variables de entrada , tipo Imput"

        Private ReadOnly sourceCancellationToken As New CancellationTokenSource()

        ''' <summary>
        ''' 0 .. 100
        ''' </summary>
        Public Property Progress As IProgress(Of PorcentajeRealizadoEventArgs)

        ''' <summary>
        ''' Field initializers run before the constructor body, so Reset then replaces this token
        ''' with the default one unless the public constructor supplies another.
        ''' </summary>
        Public Property TokenCancelacion As System.Threading.CancellationToken = sourceCancellationToken.Token

        Public Property IsBusy As Boolean

        Public Property TaskStatus As TaskStatus

        '#End Region  ' Variables de entrada , tipo Imput

        Protected campoPorcentajeValor100x100Trabajo As Long = 0L
        Protected campoPorcentajeTareaRealizada As Long = 0L
        Protected campoPorcentajeTextoInformacion As String = System.String.Empty
        ''' <summary>
        ''' Built from the initial zero values; Reset builds a fresh instance after changing the
        ''' fields rather than updating this one.
        ''' </summary>
        Protected Friend ProcentajeEvent As New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada, campoPorcentajeValor100x100Trabajo, campoPorcentajeTextoInformacion)

        '#Region "Variables de salida , tipo Output"

        Public Property ValorSalida_NombreFicheroLOG_FI As FileInfo

        ''' <summary>
        ''' LOG Principal
        ''' </summary>
        Public Property ILog As ILogSencillo2020

        ''' <summary>
        ''' Reset and Dispose leave this, ILog and the log file untouched.
        ''' </summary>
        Public Property ValorEntradaSeEscribeElLog As Boolean = True

        '#End Region ' Variables de salida , tipo Output


#Region "Constructores"

        Protected Sub New()
            Reset()
        End Sub

        ''' <summary>
        ''' Me.New() must come first: it runs Reset, which would otherwise wipe the reporter and
        ''' token stored below.
        ''' </summary>
        Public Sub New(paramProgress As IProgress(Of PorcentajeRealizadoEventArgs), paramTokenCancelacion As CancellationToken)
            Me.New()
            Progress = paramProgress
            TokenCancelacion = paramTokenCancelacion
        End Sub

#End Region  ' Constructores


#Region "Reset"

        Public Sub Reset()
            MyBase.SetResultadoValidacion = ValidationResult.ValidResult

            Progress = Nothing
            TokenCancelacion = Nothing
            ' Nothing converts to False for a Boolean.
            IsBusy = Nothing
            TaskStatus = TaskStatus.WaitingForActivation

            ' Work total of 100 with 1 already done, so a fresh task starts at 1 of 100.
            campoPorcentajeValor100x100Trabajo = 100L
            campoPorcentajeTareaRealizada = 1L
            campoPorcentajeTextoInformacion = String.Empty
            ProcentajeEvent = New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada, campoPorcentajeValor100x100Trabajo, campoPorcentajeTextoInformacion)
        End Sub

#End Region  ' Reset

#Region "Informe"

        Friend Function ToInforme() As String

            Using sw As New StringWriter()

                sw.WriteLine("------------------------------------")
                ' The declaring type of this method is always VariablesTaskBase, even when called
                ' on a subclass instance.
                sw.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)

                sw.WriteLine("Datos de esta clase")
                sw.WriteLine("----")

                If Progress Is Nothing Then
                    sw.WriteLine("{0,-40}: [{1}]", " - Progress ".PadRight(40, "."c), "Valor NULL")
                Else
                    sw.WriteLine("{0,-40}: [{1}]", " - Progress ".PadRight(40, "."c), "Esta definido OK")
                End If

                ' Comparing with Nothing tests for the default CancellationToken, so "Valor NULL"
                ' also appears after Reset or Dispose, not only when no token was supplied.
                If TokenCancelacion = Nothing Then
                    sw.WriteLine("{0,-40}: [{1}]", " - TokenCancelacion ".PadRight(40, "."c), "Valor NULL")
                Else
                    sw.WriteLine("{0,-40}: [{1}]", " - TokenCancelacion ".PadRight(40, "."c), "Esta definido OK")
                End If

                sw.WriteLine("{0,-40}: [{1}]", " - IsBusy ".PadRight(40, "."c), IsBusy)
                sw.WriteLine("{0,-40}: [{1}]", " - TaskStatus ".PadRight(40, "."c), TaskStatus)

                sw.WriteLine("{0,-40}: [{1}]", " - campoPorcentajeValor100x100Trabajo ".PadRight(40, "."c), campoPorcentajeValor100x100Trabajo)
                sw.WriteLine("{0,-40}: [{1}]", " - campoPorcentajeTareaRealizada ".PadRight(40, "."c), campoPorcentajeTareaRealizada)
                sw.WriteLine("{0,-40}: [{1}]", " - campoPorcentajeTextoInformacion ".PadRight(40, "."c), campoPorcentajeTextoInformacion)

                If ProcentajeEvent Is Nothing Then
                    sw.WriteLine("{0,-40}: [{1}]", " - ProcentajeEvent ".PadRight(40, "."c), "Valor NULL")
                Else
                    sw.WriteLine("{0,-40}: [{1}]", " - ProcentajeEvent ".PadRight(40, "."c), "Esta definido OK")
                    sw.WriteLine(ProcentajeEvent.ToInforme())
                End If

                sw.WriteLine("----")

                sw.WriteLine("/Eof  Clase [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Flush()

                Return sw.ToString()

            End Using

        End Function ' ToInforme()

#End Region  ' Informe

        ''' <summary>
        ''' Implementacion de IDisposable
        ''' </summary>
#Region "Implementacion de IDisposable"

        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Shadows Sub Dispose(paramQuienMeLLama As Boolean)
            ' Shadows hides the base member by name; a call through a base-class reference reaches
            ' the base Dispose, not this one. The cleanup runs once, and only on the True path.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    campoDisposedValue = True
                    If Progress IsNot Nothing Then
                        Progress = Nothing
                    End If

                    If TokenCancelacion <> Nothing Then
                        TokenCancelacion = Nothing
                    End If

                    IsBusy = False
                    ' Status returns to Created rather than the WaitingForActivation set by Reset.
                    TaskStatus = TaskStatus.Created

                    campoPorcentajeValor100x100Trabajo = 0L
                    campoPorcentajeTareaRealizada = 0L
                    campoPorcentajeTextoInformacion = Nothing
                    ' After this, ToInforme skips the nested report and prints "Valor NULL".
                    ProcentajeEvent = Nothing

                End If
            End If
        End Sub

        ''' <summary>
        ''' Because it implements IDisposable.Dispose, a Using block or an IDisposable reference
        ''' reaches this method even though it shadows the base one.
        ''' </summary>
        Public Shadows Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
        ''' <summary>
        ''' /EOF Implementacion de IDisposable
        ''' </summary>


    End Class
End Namespace
