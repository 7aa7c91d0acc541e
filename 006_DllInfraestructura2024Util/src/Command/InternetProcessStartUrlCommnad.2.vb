Option Explicit On
Option Strict On
Option Infer Off

Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.IO
Imports System.Diagnostics

Imports Dll_Infraestructura2024.Util.Command

Imports System.Reflection

Namespace Command
''' <summary>
''' Realiza la tarea de lanzar una dirección URL, en el navegador
''' </summary>
''' <remarks></remarks>
Public Class InternetProcessStartUrlCommnad
    Inherits DelegateCommand
    Implements ICommand
#Region " IDISPOSABLE "

    Public ReadOnly Property DireccionUrlQueSeMuestra() As String
        Get
            Return _DireccionUrlQueSeMuestra
        End Get
    End Property
    Protected WriteOnly Property SetDireccionUrlQueSeMuestra() As String
        Set(value As String)
            _DireccionUrlQueSeMuestra = value
        End Set
    End Property
    Private _DireccionUrlQueSeMuestra As String

    Public ReadOnly Property ResultadoOperacion() As ValidationResult
        Get
            Return _ResultadoOperacion
        End Get
    End Property
    Private _ResultadoOperacion As ValidationResult

    Private Property ResultadoOperacionCanExecute() As ValidationResult
        Get
            Return _ResultadoOperacionCanExecute
        End Get
        Set(value As ValidationResult)
            _ResultadoOperacionCanExecute = value
        End Set
    End Property
    Private _ResultadoOperacionCanExecute As ValidationResult

#End Region


    ''' <summary>
    ''' Both delegates point at this class's private methods, so a run through the base Execute also
    ''' ends here. Events stay off, so the base only sets and clears EstaEjecutandose around the
    ''' call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        _executeAction = New Action(Of Object)(AddressOf Me.Execute)
        _canExecuteAction = New Predicate(Of Object)(Function(param As Object)
                                                         Return CanExecute(param)
                                                     End Function)

        Me.ComandoNombre = MethodBase.GetCurrentMethod.DeclaringType.Name
        Me.ComandoDescripcion = "Pone en marcha la System.Uri recibida a través del parámetro, la idea es que sea una canción, o un video."
        Me.DispararEventosExecuterStartCompleted = False

    End Sub

    ''' <summary>
    ''' Because this class re-implements ICommand, callers holding an ICommand reach this method
    ''' directly and never the base CanExecute. It returns True only for a non-blank String that the
    ''' Uri constructor accepts as an absolute URI. For example, a full http address or
    ''' "C:\music\a.mp3" passes, while "a.mp3" throws and is reported as False with the exception
    ''' message.
    ''' </summary>
    Private Shadows Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        Dim EstadoOk As Boolean = False
        Try
            ' Comprobamos que, lo que llega es una cadena 
            ' Que se puede convertir en una System.Uri
            ' Y supera la comprobación
            If parameter IsNot Nothing Then
                If parameter.GetType = GetType(String) Then
                    Dim cadenaTexto As String = TryCast(parameter, String)
                    If Not String.IsNullOrWhiteSpace(cadenaTexto) Then
                        ' The Uri is built only to validate the text. The raw string, not this
                        ' Uri, is what gets launched.
                        Dim laDireccion As System.Uri = New Uri(cadenaTexto)
                        EstadoOk = True
                    End If
                End If
            End If
            ' Overwritten on every call, including requery calls. Execute reads it immediately
            ' after its own CanExecute call, so it matches that parameter.
            Me.ResultadoOperacionCanExecute = New ValidationResult(EstadoOk, Nothing)
        Catch ex As Exception
            EstadoOk = False
            Me.ResultadoOperacionCanExecute = New ValidationResult(False, ex.Message)
        End Try
        Return EstadoOk
    End Function

    ''' <summary>
    ''' Re-implements ICommand.Execute, so command bindings call this directly and the base Execute
    ''' bookkeeping is skipped. Failures are never thrown; they are stored in ResultadoOperacion and
    ''' logged.
    ''' </summary>
    Private Shadows Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        Dim EstadoOperacion As Boolean = True
        Dim TextoMensaje As String = String.Empty
        Dim DireccionUrl As String = String.Empty


        ' The trace text is built for every run. It ends up in ResultadoOperacion and reaches the
        ' application log only when the run failed.
        Using myWrite As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

            myWrite.WriteLine()
            myWrite.WriteLine("---")
            myWrite.WriteLine("Ensamblado [{0}]", MethodBase.GetCurrentMethod.Module.Name)
            myWrite.WriteLine("Clase .... [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
            myWrite.WriteLine("Función .. [{0}]", MethodBase.GetCurrentMethod.Name)
            myWrite.WriteLine("Realiza la tarea de lanzar una dirección URL, en el navegador")
            myWrite.WriteLine("---")

            Try
                ' Iniciamos EstadoOperacion 
                ' - Suponemos que terminará bien
                ' Iniciamos TextoMensaje 
                ' Iniciamos DireccionUrl
                EstadoOperacion = True
                TextoMensaje = String.Empty
                DireccionUrl = String.Empty

                ' Generación textos de comprobación del parametro recibido
                myWrite.WriteLine("Proceso [Start] - Comprobación parámetro - Iniciando")
                ' The parameter is checked again because Execute can be called without a preceding
                ' CanExecute.
                If Me.CanExecute(parameter) Then
                    myWrite.WriteLine("Proceso [Start] - Comprobación parámetro - Finalizado OK")

                    ' Recogemos el dato a mano
                    ' Es una cadena, es segura, podemos convertirla directamente
                    ' No necesitamos más comprobaciones
                    myWrite.WriteLine("Proceso [Start] - Conversion a cadena - Iniciando")
                    DireccionUrl = TryCast(parameter, String)
                    myWrite.WriteLine("Proceso [Start] - Conversion a cadena - Finalizado OK")

                    ' Generación textos capturando algunas propiedades de la instancia
                    myWrite.WriteLine("Proceso [Start] - Iniciando")
                    ' Using disposes only this Process object. The application it opens keeps
                    ' running.
                    Using ProcessLaunchNavegadorWeb As Process = New Process
                        With ProcessLaunchNavegadorWeb
                            myWrite.WriteLine("Proceso [Start] - Cargando propiedades")
                            .StartInfo.FileName = DireccionUrl
                            myWrite.WriteLine("Proceso [Start] - [.StartInfo.FileName = {0}] ", DireccionUrl)
                            ' Needed so that a URL or a media file opens in its associated default
                            ' application. With False, Start would try to run the string as an
                            ' executable, and on .NET 8 the default is False.
                            .StartInfo.UseShellExecute = True
                            myWrite.WriteLine("Proceso [Start] - [.StartInfo.UseShellExecute = True] ")
                            ' Estas son más chorradas, alguna funciona y otras no, 
                            ' pero vienen bien cuando cambiamos el paso de .exe a GUI
                            .StartInfo.CreateNoWindow = True
                            myWrite.WriteLine("Proceso [Start] - [.StartInfo.CreateNoWindow = True] ")
                            .Start()
                            myWrite.WriteLine("Proceso [Start] - Ejecutado")
                        End With
                    End Using
                    myWrite.WriteLine("Proceso [Start] - Finalizado OK")
                    myWrite.WriteLine("---")
                Else
                    ' Si alguna ya va mal, salimos
                    myWrite.WriteLine("---")
                    myWrite.WriteLine("El objeto [parámetro] recibido no cumple las condiciones necesarias")
                    If Not Me.ResultadoOperacionCanExecute.IsValid Then
                        myWrite.WriteLine("ERROR en el parámetro")
                        myWrite.WriteLine("[{0}]", parameter)
                        myWrite.WriteLine("---")
                        myWrite.WriteLine(Convert.ToString(Me.ResultadoOperacionCanExecute.ErrorContent))
                    End If
                    myWrite.WriteLine(" - Debe ser una cadena de texto (OBLIGATORIAMENTE)")
                    myWrite.WriteLine(" - No puede ser NULL")
                    myWrite.WriteLine(" - Tiene que contener un objeto String")
                    myWrite.WriteLine(" - El String no puede ser Null, empty o WhiteSpace")
                    myWrite.WriteLine(" - Tiene que poder convertirse en una URL Valida")
                    myWrite.WriteLine()
                    myWrite.WriteLine("Proceso [Start] - Finalizado Problema con parámetro")
                    myWrite.WriteLine("Proceso [Start] - No se ejecuta")
                    myWrite.WriteLine("---")
                    EstadoOperacion = False
                End If

            Catch oExcepcion As Exception
                ' Si llega aquí, es que ha habido un error
                myWrite.WriteLine("---")
                myWrite.WriteLine("Proceso [Start] - ERROR")
                myWrite.WriteLine("Proceso [Start] - No se ejecuta por un error")
                myWrite.WriteLine(oExcepcion.Message)
                myWrite.WriteLine("---")
                EstadoOperacion = False
            Finally
                ' Runs on success, on a rejected parameter and on error, so TextoMensaje always
                ' holds the complete trace.
                myWrite.WriteLine("/Eof")
                TextoMensaje = myWrite.ToString()
            End Try
        End Using


        ' Cargamos las variables públicas de la clase
        Me._DireccionUrlQueSeMuestra = DireccionUrl
        ' The trace is stored as ErrorContent even when IsValid is True. DireccionUrl stays empty
        ' when the parameter was rejected.
        Me._ResultadoOperacion = New ValidationResult(EstadoOperacion, TextoMensaje)

        ' Completamos el proceso, con "disparos" a clases superiores (si las hubiera)
        If Not _ResultadoOperacion.IsValid Then
            ' Only failed runs are written to the application log.
            Using MiLogAplicacion2020 As Log.LogAplicacion2020 = New Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                MiLogAplicacion2020.WriteEntryError(TextoMensaje, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_03_Command\InternetProcessStartUrlCommnad.vb")
            End Using
        End If
    End Sub

#Region " IDISPOSABLE "
    Protected Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Me.IsDisposed = False Then
            If paramQuienMeLLama = True Then

                If Not Me.ResultadoOperacion Is Nothing Then
                    _ResultadoOperacion = Nothing
                End If
                _DireccionUrlQueSeMuestra = Nothing

                MyBase.Dispose(True)
            Else
                ' Nada
            End If
        End If
    End Sub
#End Region


End Class
End Namespace
