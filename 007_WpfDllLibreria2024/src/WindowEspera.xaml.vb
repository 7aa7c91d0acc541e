' Shows a wait window for up to three minutes, with a live clock, the elapsed time and minute and
' second bars, then closes itself. On first activation a one-second loop runs on a pool thread and
' reports through a Progress(Of Integer), whose callback updates the labels and bars. The Close
' button cancels the loop through the shared token source and closes the window. Position, size,
' topmost and state are read from an IniFileXml store when the window initializes and written back
' while it closes, under a section named after the class.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Ini

Public Class WindowEspera : Inherits Window : Implements IDisposable

    ''' <summary>
    ''' Key names for the window's settings in the store. The Visibility key is written on close but
    ''' never read back.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"
    ''' <summary>
    ''' Fallback bounds written only when the window closes while not Normal and a RestoreBounds
    ''' side is infinite. Reading uses its own defaults instead: 0 for Left and Top, 450 for Width
    ''' and Height.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

    ''' <summary>
    ''' Starts at the default Date, midnight of day one, so adding one second per report makes its
    ''' time part equal the elapsed time.
    ''' </summary>
    Private localElapsed As Date = New Date()

    ''' ----------------------------------
    Private ReadOnly informeProgreso As Progress(Of Integer) = New Progress(Of Integer)(
        Function(ValorInteger As Integer)
            ' Progress(Of T) posts this callback to the context captured when the field was built,
            ' here the UI thread, so controls can be touched directly. The reported value is only
            ' passed through.
            LabelReloj.Content = Date.Now.ToLongTimeString
            localElapsed = localElapsed.AddSeconds(1)
            LabelTiempoTrascurrido.Content = localElapsed.ToLongTimeString
            ' The seconds bar shows 0 to 59 and wraps each minute. For example, after 75 reports
            ' localElapsed is 00:01:15, so the seconds bar shows 15 and the minutes bar shows 1.
            ProgressBarSegundos.Value = localElapsed.Second
            ProgressBarMinutos.Value = localElapsed.Minute
            Return ValorInteger
        End Function)
    ''' <summary>
    ''' Shared by the close button, which cancels it, by the worker loop, which polls its token, and
    ''' by Dispose, which releases it.
    ''' </summary>
    Private ReadOnly sourceCancellationToken As CancellationTokenSource = New CancellationTokenSource
    ''' <summary>
    ''' Taken once when the object is built. Dispose resets it to the default token.
    ''' </summary>
    Dim tokenCancellation As CancellationToken = sourceCancellationToken.Token
    ''' ----------------------------------

    Public Sub New()

        InitializeComponent()

        ' These field initializers run after InitializeComponent, so any control values set in
        ' XAML are overwritten.
        LabelHoraInicio.Content = Date.Now.ToLongTimeString
        LabelReloj.Content = Date.Now.ToLongTimeString
        LabelTiempoTrascurrido.Content = "00:00:00"
        ProgressBarMinutos.Value = 0
        ' Both maximums are 60 to match the 0 to 59 range of Second and Minute.
        ProgressBarMinutos.Maximum = 60
        ProgressBarSegundos.Value = 0
        ProgressBarSegundos.Maximum = 60
    End Sub
    ''' ----------------------------------

    Private Sub ButtonCerrar_Click(sender As Object, e As RoutedEventArgs)
        ' Cancelling lets DoProcessing leave its loop at its next check, at most about one second
        ' later, so no report arrives after the window has closed.
        sourceCancellationToken.Cancel()
        Me.Close()
    End Sub
    ''' ----------------------------------

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized


        ' La parte de inicializar del formulario

        '   -----------------------------------------------------------------------------------------------
        ' INICIALIZAR los campos del formulario para iniciar el proceso

        ' aspecto visual al formulario
        InicializacionCamposFormulario()

        ' Leer los datos del fichero de configuración INI
        LeerDatosVentanaDeIni()

    End Sub
    ''' ----------------------------------

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing

        '   -----------------------------------------------------------------------------------------------
        ' ANTES DE CERRAR EL FORMULARIO GUARDAR EN EL INI
        '   -----------------------------------------------------------------------------------------------

        ' Guardar los datos de configuracion del formulario antes de cerrar en el fichero de configuración INI
        GuardarDatosVentanaEnIni()

        '   -----------------------------------------------------------------------------------------------
        ' FIN     GUARDAR EN EL INI
        '   -----------------------------------------------------------------------------------------------

    End Sub
    '' ------------------------------------------------------------------------

    Private esperaIniciada As Boolean

    ''' <summary>
    ''' Activated fires every time the window regains focus. The flag below makes the wait start
    ''' only on the first activation.
    ''' </summary>
    Private Async Sub WindowEspera_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated

        ' The flag is set before the first Await, on the UI thread, so a second activation that
        ' arrives while the loop runs returns here.
        If esperaIniciada Then
            Return
        End If
        esperaIniciada = True

        ' Runs the blocking loop off the UI thread so the window keeps painting. The Await then
        ' resumes on the UI thread, where Close is allowed.
        Await System.Threading.Tasks.Task.Run(Function() DoProcessing(informeProgreso, tokenCancellation))

        ' Reached when three minutes have passed or after cancellation. The loop's count is
        ' discarded.
        Me.Close()

    End Sub
    '' ------------------------------------------------------------------------


    Private Sub InicializacionCamposFormulario()


    End Sub
    '' ------------------------------------------------------------------------

    Private Sub LeerDatosVentanaDeIni()

        Try
            ' The store name is the module file name without its extension, so each assembly gets
            ' its own store.
            Dim paramFicheroINI As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' The section is the declaring type's name, so Guardar writes to the same section it
            ' reads from here.
            Dim paramSeccionINI As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            '  leer el fichero INI
            Using laConfig As New IniFileXml(paramFicheroINI)

                ' El dato ha sido leido correctamente
                ' No se ha leido nada porque no existia el fichero y trago los valores por defecto
                If laConfig.GetDouble(paramSeccionINI, CADENA_WIN_LEFT, 0) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                    ' Left and Top are restored only when the stored Left is above 0. A missing
                    ' store returns the default 0 and keeps the XAML position, and so does a
                    ' stored 0 or negative Left.
                    Me.Left = laConfig.GetDouble(paramSeccionINI, CADENA_WIN_LEFT, 0)
                    Me.Top = laConfig.GetDouble(paramSeccionINI, CADENA_WIN_TOP, 0)
                End If

                ' Width, Height and Topmost are always applied, falling back to 450 by 450 and
                ' False when no value is stored.
                Me.Width = laConfig.GetDouble(paramSeccionINI, CADENA_WIN_WIDTH, 450)
                Me.Height = laConfig.GetDouble(paramSeccionINI, CADENA_WIN_HEIGHT, 450)
                Me.Topmost = laConfig.GetBoolean(paramSeccionINI, CADENA_WIN_TOP_MOST, False)

                ' The stored integer maps onto the enum. The default 0 gives WindowState.Normal.
                ' A stored Minimized opens as Normal, so the wait window is seen.
                Dim estadoGuardado As WindowState = CType(laConfig.GetInt32(paramSeccionINI, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                Me.WindowState = If(estadoGuardado = WindowState.Minimized, WindowState.Normal, estadoGuardado)
                ' Visibility is not restored: VentanaEsperaFacade hides the window before closing it, and
                ' a stored Hidden would hide the next wait window right after Show.

            End Using
        Catch ex As Exception

            ' control de Exception
            Dim Problema As String

            ' Builds a text report with the local time, the module, type and method names and the
            ' exception's type and message, and uses it as the message of the wrapped exception.
            Using writer As New StringWriter(CultureInfo.CurrentCulture)

                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else

                    If ex.GetType() Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)

                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                Problema = writer.ToString()
            End Using

            ' The original exception is kept as InnerException. This method runs from the
            ' Initialized handler, so the failure propagates to whoever creates the window.
            Throw New InvalidOperationException(Problema, ex)

        End Try

    End Sub
    '' ------------------------------------------------------------------------

    Private Sub GuardarDatosVentanaEnIni()

        Try

            Dim paramFicheroINI As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim paramSeccionINI As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            '  abrir el fichero INI para guardar los datos de la ventana
            Using laConfig As New IniFileXml(paramFicheroINI)

                ' In Normal state the live bounds are the ones to restore. In Minimized or
                ' Maximized state RestoreBounds holds the normal-state rectangle instead.
                If Me.WindowState = WindowState.Normal Then
                    laConfig.WriteValue(paramSeccionINI, CADENA_WIN_LEFT, Me.Left)
                    laConfig.WriteValue(paramSeccionINI, CADENA_WIN_TOP, Me.Top)
                    laConfig.WriteValue(paramSeccionINI, CADENA_WIN_WIDTH, Me.Width)
                    laConfig.WriteValue(paramSeccionINI, CADENA_WIN_HEIGHT, Me.Height)
                Else

                    ' cuando minimizo la ventana el Restorebound puede ser +infinit
                    ' así que lo controlo y siempre se guarde un valor entero > integer.max.value
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) _
                    OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' RestoreBounds can be Rect.Empty, whose Left and Top are +Infinity and
                        ' whose Width and Height are -Infinity. Both signs are tested so each side
                        ' falls back to its own constant, 20, 20, 700 or 400, rather than storing
                        ' an infinity.
                        laConfig.WriteValue(paramSeccionINI, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        laConfig.WriteValue(paramSeccionINI, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) _
                    OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        laConfig.WriteValue(paramSeccionINI, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        laConfig.WriteValue(paramSeccionINI, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) _
                    OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        laConfig.WriteValue(paramSeccionINI, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        laConfig.WriteValue(paramSeccionINI, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) _
                    OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        laConfig.WriteValue(paramSeccionINI, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        laConfig.WriteValue(paramSeccionINI, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If
                laConfig.WriteValue(paramSeccionINI, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' The enum is stored as its underlying integer: Normal is 0, Minimized is 1 and
                ' Maximized is 2. Leer casts it back and turns Minimized into Normal.
                Dim valorInt As Integer = Me.WindowState
                laConfig.WriteValue(paramSeccionINI, CADENA_WIN_WINDOW_STATE, valorInt)

                ' The Visibility enum is stored as its integer as well, but Leer never reads this
                ' key.
                valorInt = Me.Visibility
                laConfig.WriteValue(paramSeccionINI, CADENA_WIN_WINDOW_VISIBILITY, valorInt)

                ' Flushing writes the values before the store is disposed at End Using.
                laConfig.Flush()

            End Using

        Catch ex As Exception

            ' control de Exception
            Dim Problema As String

            Using writer As New StringWriter(CultureInfo.CurrentCulture)

                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else

                    If ex.GetType() Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)

                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                Problema = writer.ToString()
            End Using

            Throw New InvalidOperationException(Problema, ex)

        End Try

    End Sub
    '' ------------------------------------------------------------------------

    Private Function DoProcessing(paramProgress As IProgress(Of Integer), paramTokenCancelacion As CancellationToken) As Integer

        Dim j = 0

        ' The deadline is fixed at entry, so the wait lasts about three minutes of wall time
        ' however long each report takes.
        Dim timedFinalizacion As System.DateTime = System.DateTime.Now.AddMinutes(3)

        Do
            ' Segunda condición para romper o detener la espera
            If Not paramTokenCancelacion = Nothing AndAlso paramTokenCancelacion.IsCancellationRequested Then
                Exit Do
            End If

            ' Cancellation is checked before this sleep, so cancelling during a sleep takes effect
            ' only after it ends, at most one second later.
            Thread.Sleep(1000)

            If Not paramProgress Is Nothing Then
                ' j is the number of earlier reports. The UI callback counts its own seconds and
                ' ignores this value.
                paramProgress.Report(j)
            End If

            j = j + 1
        Loop Until System.DateTime.Now >= timedFinalizacion

        ' FIN de la espera hasta que transcurra el tiempo
        Return j
    End Function
    ' ------------------------------------------------------------------------

#Region "Codigo para implementar la interfaz IDispose"

    ''' <summary>
    ''' Set before any cleanup, so repeated Dispose calls do nothing.
    ''' </summary>
    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Window has no Dispose of its own, so this overload starts the method set. Managed resources
    ''' are released only when the argument is True, as when it is called from the public Dispose.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        If Not Me.campoDisposedValue Then

            Me.campoDisposedValue = True

            If (paramQuienMeLLama) Then
                ' The null-conditional call skips the call when the source is Nothing.
                sourceCancellationToken?.Dispose()
                If Not tokenCancellation = Nothing Then
                    tokenCancellation = Nothing
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Suppressing finalization is harmless here even though the class declares no finalizer.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region
End Class
