' Checks that a parameter is a well-formed absolute URI string and passes it to the
' operating-system shell to open, keeping a step-by-step text of the attempt. Its private
' CanExecute and Execute serve both as the ICommand implementation and as the inherited delegates
' set in the constructor. CanExecute leaves its verdict in a private ValidationResult, which
' Execute reads when its own re-validation fails. Execute then exposes the URL and a
' ValidationResult holding the full text, without writing that text to any log.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Controls
Imports System.Windows.Input


Namespace Command

    ''' <summary>
    ''' Abre una URL en el NAVEGADOR por defecto, 
    ''' con ProcessStartInfo e Internet.
    ''' 
    ''' Este proceso, es Windows y no multiplataforma.
    ''' 
    ''' Ver las referencias para dejarlo en todos lados.
    ''' </summary>
    Public Class LanzarLinkProcessStartCommand : Inherits DelegateCommand : Implements ICommand

        ''' <summary>
        ''' Overwritten by every CanExecute call. Execute's rejection branch reads it to include the
        ''' exception message, if there is one.
        ''' </summary>
        Private Property ResultadoOperacionCanExecute As ValidationResult
        Public ReadOnly Property DireccionUrlQueSeMuestra As String
        Public ReadOnly Property ResultadoOperacion As ValidationResult

        ''' <summary>
        ''' Gives derived classes write access to the URL that is otherwise read-only from outside.
        ''' </summary>
        Protected WriteOnly Property SetDireccionUrlQueSeMuestra As String
            Set(value As String)
                Me._DireccionUrlQueSeMuestra = value
            End Set
        End Property

        Public Sub New()

            MyBase.New()

            ' The protected base constructor leaves both delegates Nothing, so they must be
            ' assigned here. The names bind to this class's private methods.
            MyBase.campoExecuteAction = AddressOf Me.Execute
            MyBase.campoCanExecuteAction = AddressOf Me.CanExecute

            ' Reflection inside the constructor yields this class's name, even when a subclass is
            ' created.
            MyBase.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            MyBase.ComandoDescripcion =
"Pone en marcha la Uri recibida a través del parámetro, la idea es que sea una canción, o un video."

            ' False makes the base Execute call the delegate directly, without the ExecuteStart or
            ' ExecuterCompleted events.
            MyBase.DispararEventosExecuterStartCompleted = False

        End Sub

#Region "Implementación restrictiva a lo que quiero en ICommand, y lo que sobra, se lo traga."

        ''' <summary>
        ''' Accepts only a value whose runtime type is exactly String, that is not blank, and that
        ''' parses as an absolute Uri. A relative text such as "video.mp4" makes the Uri constructor
        ''' throw, and the Catch turns that into False with the message stored.
        ''' </summary>
        Private Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute

            Dim miResultado As Boolean = False

            Try

                'Lanza una excepción de ser necesario
                If Not parameter Is Nothing AndAlso
                    parameter.GetType Is GetType(String) Then

                    Dim miParametroStrind = TryCast(parameter, String)

                    If Not String.IsNullOrWhiteSpace(miParametroStrind) Then
                        Dim miNuevaUrlWeb As New Uri(miParametroStrind)
                        miResultado = True
                        'Exception para los de tipo email que sería lo habitual
                        If miNuevaUrlWeb.Scheme.ToUpper <> "mailto".ToUpper Then
                            miResultado = miNuevaUrlWeb.IsWellFormedOriginalString
                        End If
                    End If

                End If

                ' When the result is False without an exception, the stored ErrorContent is
                ' Nothing.
                Me.ResultadoOperacionCanExecute = New ValidationResult(miResultado, Nothing)

            Catch ex As Exception
                miResultado = False
                Me.ResultadoOperacionCanExecute = New ValidationResult(False, ex.Message)
            End Try

            Return miResultado

        End Function

        ''' <summary>
        ''' Exceptions raised inside the Try are caught and recorded in the text, and the outcome
        ''' goes to ResultadoOperacion instead of being thrown.
        ''' </summary>
        Private Sub Execute(parameter As Object) Implements ICommand.Execute
            'Vamos a ejecutar el Comanando

            Dim miResultadoOK As Boolean
            Dim miString_Sucede As String

            Dim miUrlParaEjecutar As String = String.Empty

            ' The text begins with the module, class and method names and adds a line per step, so
            ' a failure shows the last step reached.
            Using miStringOut As New StringWriter(Globalization.CultureInfo.CurrentCulture)

                miStringOut.WriteLine()
                miStringOut.WriteLine("---")
                miStringOut.WriteLine("Ensamblado [{0}]", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miStringOut.WriteLine("Clase .... [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                miStringOut.WriteLine("Función .. [{0}]", System.Reflection.MethodBase.GetCurrentMethod().Name)
                miStringOut.WriteLine("Realiza la tarea de lanzar una dirección URL, en el navegador")
                miStringOut.WriteLine("instalado por defecto en el Sistema Operativo")
                miStringOut.WriteLine("---")
                Try

                    miResultadoOK = True
                    miString_Sucede = String.Empty
                    miUrlParaEjecutar = String.Empty

                    ' Validates again whatever a binding decided earlier, and this also refreshes
                    ' ResultadoOperacionCanExecute for the rejection branch.
                    miStringOut.WriteLine("Proceso [Start] - Comprobación parámetro - Iniciando")

                    'Comprobar y trabajar los parámetros
                    If CanExecute(parameter) = True Then

                        miStringOut.WriteLine("Proceso [Start] - Comprobación parámetro - Finalizado OK")

                        miStringOut.WriteLine("Proceso [Start] - Conversion a cadena - Iniciando")
                        ' The parameter has just passed validation as a String, so this cast
                        ' returns it unchanged.
                        miUrlParaEjecutar = TryCast(parameter, String)
                        miStringOut.WriteLine("Proceso [Start] - Conversion a cadena - Finalizado OK")

                        miStringOut.WriteLine("Proceso [Start] - Iniciando")

                        ' Disposing the Process object here does not close the application the
                        ' shell opened.
                        Using miProcess As New Process()

                            With miProcess
                                'Poner en marcha la operación
                                miStringOut.WriteLine("Proceso [Start] - Cargando propiedades")

                                .StartInfo.FileName = miUrlParaEjecutar
                                miStringOut.WriteLine("Proceso [Start] - [.StartInfo.FileName = {0}] ", miUrlParaEjecutar)

                                ' Shell execution lets the operating system choose the handler for
                                ' the URL, such as the default browser or mail client.
                                .StartInfo.UseShellExecute = True
                                miStringOut.WriteLine("Proceso [Start] - [.StartInfo.UseShellExecute = True] ")

                                .StartInfo.CreateNoWindow = True
                                miStringOut.WriteLine("Proceso [Start] - [.StartInfo.CreateNoWindow = True] ")

                                .Start()
                                miStringOut.WriteLine("Proceso [Start] - Ejecutado")

                            End With

                        End Using

                        miStringOut.WriteLine("Proceso [Start] - Finalizado OK")
                        miStringOut.WriteLine("---")
                    Else

                        miStringOut.WriteLine("---")
                        miStringOut.WriteLine("El objeto [parámetro] recibido no cumple las condiciones necesarias")

                        ' A plain False leaves ErrorContent Nothing, which Convert.ToString prints
                        ' as an empty line under the error header.
                        If Me.ResultadoOperacionCanExecute.IsValid = False Then
                            miStringOut.WriteLine("ERROR en el parámetro")
                            miStringOut.WriteLine("[{0}]", parameter)
                            miStringOut.WriteLine("---")
                            miStringOut.WriteLine(Convert.ToString(Me.ResultadoOperacionCanExecute.ErrorContent))
                        End If

                        miStringOut.WriteLine(" - Debe ser una cadena de texto (OBLIGATORIAMENTE)")
                        miStringOut.WriteLine(" - No puede ser NULL")
                        miStringOut.WriteLine(" - Tiene que contener un objeto String")
                        miStringOut.WriteLine(" - El String no puede ser Null, empty o WhiteSpace")
                        miStringOut.WriteLine(" - Tiene que poder convertirse en una URL Valida")

                        miStringOut.WriteLine()
                        miStringOut.WriteLine("Proceso [Start] - Finalizado Problema con parámetro")
                        miStringOut.WriteLine("Proceso [Start] - No se ejecuta")

                        miStringOut.WriteLine("---")

                        miResultadoOK = False

                    End If

                Catch ex As Exception

                    miStringOut.WriteLine("---")
                    miStringOut.WriteLine("Proceso [Start] - ERROR")
                    miStringOut.WriteLine("Proceso [Start] - No se ejecuta por un error")
                    miStringOut.WriteLine(ex.Message)
                    miStringOut.WriteLine("---")

                    miResultadoOK = False

                Finally
                    miStringOut.WriteLine("/Eof")

                    ' Read in Finally so the text, closed by "/Eof", exists whichever way the Try
                    ' ended.
                    miString_Sucede = miStringOut.ToString
                End Try

            End Using

            ' Empty when validation rejected the parameter. Otherwise it is the URL, even if Start
            ' then threw.
            Me._DireccionUrlQueSeMuestra = miUrlParaEjecutar

            ' ErrorContent carries the full text on success as well, so callers can always inspect
            ' it.
            Me._ResultadoOperacion = New ValidationResult(miResultadoOK, miString_Sucede)

        End Sub
#End Region

#Region "IDisposable Support"
        ''' <summary>
        ''' Clears this class's result and URL, then calls the base to release the delegates and
        ''' texts. IsDisposed stops a repeated pass.
        ''' </summary>
        Protected Shadows Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Me.IsDisposed = False Then
                If paramQuienMeLLama = True Then
                    'En la interfaz, no puede ser NULL el almacenaje, 
                    'así que no hay Exception que capturar.
                    If Not Me._ResultadoOperacion Is Nothing Then Me._ResultadoOperacion = Nothing
                    Me._DireccionUrlQueSeMuestra = Nothing

                    MyBase.Dispose(True)
                Else
                End If
            End If
        End Sub
#End Region

    End Class

End Namespace
