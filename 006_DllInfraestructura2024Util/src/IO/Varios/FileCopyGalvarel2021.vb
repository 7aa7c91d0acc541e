' Copies one file to a destination name and records the outcome in a WPF ValidationResult instead
' of letting most copy errors escape. ExecuteTrabajo, the ICommandSencilla entry point, runs
' ProcesoCopy. ProcesoCopy resets the result, stores an error and throws when a name is empty or
' the source is missing, applies the chosen action for an existing destination, then copies. For
' MantenerViejoCopiarConNuevoNombre it first runs the base class's ExecuteTrabajo, and the copy
' targets whatever NombreFicheroDestino holds afterwards. Only IOException is retried, every 500
' ms for about ten seconds; ResultadoERROR turns other exceptions into a report.
Imports System.IO
Imports Dll_Infraestructura2024.Util.Enumeraciones
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.NomFic
Imports System.Threading


Namespace IO.Varios
Public Class FileCopyGalvarel2021
    Inherits FileGenerarNombreUnicoGalvarel2021
    Implements Dll_Infraestructura2024.Util.Interfaces.ICommandSencilla


#Region "Declaraciones Enumeraciones"
    Public Enum AccionesSiExisteFicheroDestinoE
        BorrarYCrearNuevo = 0
        MantenerViejoCopiarConNuevoNombre
    End Enum

#End Region

#Region "       Trabajo"

    ''' <summary>
    ''' Selects the branch ProcesoCopy takes before copying; a value outside the two members makes
    ''' ProcesoCopy throw EnumeracionElseException2020.
    ''' </summary>
    Property AccionesSiExisteFicheroDestino As AccionesSiExisteFicheroDestinoE


    Private campoNombreFicheroOriginal As NombreDeFichero2020
    ''' <summary>
    ''' The field never holds Nothing, because the setter replaces Nothing with an empty name from
    ''' CreateNew; that lets IsEmpty be called on it directly. A new value that equals the stored
    ''' one leaves the stored instance in place; otherwise its Clone is stored, and the getter also
    ''' returns a Clone.
    ''' </summary>
    Property NombreFicheroOriginal As NombreDeFichero2020
        Get
            Return campoNombreFicheroOriginal.Clone
        End Get
        Set(value As NombreDeFichero2020)
            If value Is Nothing Then
                campoNombreFicheroOriginal = NombreDeFichero2020.CreateNew
            Else
                If NombreDeFichero2020.Equals(campoNombreFicheroOriginal, value) Then
                Else
                    campoNombreFicheroOriginal = value.Clone
                End If
            End If
        End Set
    End Property

    Private campoResultadoValidacion As System.Windows.Controls.ValidationResult
    ''' <summary>
    ''' Holds the last outcome of ProcesoCopy. IsValid False means a precondition failed, a copy
    ''' error was caught, or the IOException retries ran out; ErrorContent has the detail.
    ''' </summary>
    Public Property ResultadoValidacion As System.Windows.Controls.ValidationResult
        Get
            Return campoResultadoValidacion
        End Get
        Private Set(ByVal paramResultado As System.Windows.Controls.ValidationResult)
            campoResultadoValidacion = paramResultado
        End Set
    End Property
    Public ReadOnly Property IsValid As Boolean
        Get
            Return ResultadoValidacion.IsValid
        End Get
    End Property

#End Region

#Region " Constructores "

    ''' <summary>
    ''' Reached through CreateNew. With both names empty, CanExecute returns False and ProcesoCopy
    ''' throws until the names are set; the default action keeps the old destination.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        Me.NombreFicheroOriginal = NombreDeFichero2020.CreateNew
        Me.NombreFicheroDestino = NombreDeFichero2020.CreateNew

        Me.AccionesSiExisteFicheroDestino = AccionesSiExisteFicheroDestinoE.MantenerViejoCopiarConNuevoNombre
        Me.ResultadoValidacion = System.Windows.Controls.ValidationResult.ValidResult
    End Sub

    Public Shared Function CreateNew() As FileCopyGalvarel2021
        Return New FileCopyGalvarel2021
    End Function


    Public Shared Function Create(paramNombreFicheroOriginal As Dll_Infraestructura2024.Util.NomFic.NombreDeFichero2020, paramNombreFicheroDestino As Dll_Infraestructura2024.Util.NomFic.NombreDeFichero2020, paramAccionesSiExisteFicheroDestinoEnum As AccionesSiExisteFicheroDestinoE) As FileCopyGalvarel2021
        Return New FileCopyGalvarel2021(paramNombreFicheroOriginal, paramNombreFicheroDestino, paramAccionesSiExisteFicheroDestinoEnum)
    End Function


    Public Sub New(paramNombreFicheroOriginal As NombreDeFichero2020, paramNombreFicheroDestino As NombreDeFichero2020,
                   paramAccionesSiExisteFicheroDestinoEnum As AccionesSiExisteFicheroDestinoE)
        ' NombreFicheroDestino is not declared in this class, so the destination goes to the base
        ' constructor and only the source is kept here.
        MyBase.New(paramNombreFicheroDestino.Clone)

        Me.NombreFicheroOriginal = paramNombreFicheroOriginal.Clone
        Me.AccionesSiExisteFicheroDestino = paramAccionesSiExisteFicheroDestinoEnum
    End Sub

    Public Sub New(paramNombreFicheroOriginalString As String, paramNombreFicheroDestinoString As String,
                   paramAccionesSiExisteFicheroDestinoEnum As AccionesSiExisteFicheroDestinoE)
        MyBase.New(New NombreDeFichero2020(paramNombreFicheroDestinoString))
        Me.NombreFicheroOriginal = New NombreDeFichero2020(paramNombreFicheroOriginalString)
        Me.AccionesSiExisteFicheroDestino = paramAccionesSiExisteFicheroDestinoEnum
    End Sub

    Public Sub New(paramNombreFicheroOriginalFileInfo As System.IO.FileInfo, paramNombreFicheroDestinoFileInfo As System.IO.FileInfo,
                   paramAccionesSiExisteFicheroDestinoEnum As AccionesSiExisteFicheroDestinoE)
        MyBase.New(New NombreDeFichero2020(paramNombreFicheroDestinoFileInfo))
        Me.NombreFicheroOriginal = New NombreDeFichero2020(paramNombreFicheroOriginalFileInfo)
        Me.AccionesSiExisteFicheroDestino = paramAccionesSiExisteFicheroDestinoEnum
    End Sub

#End Region


#Region " Interfaces "

    ''' <summary>
    ''' Passes "Copy" as the operation label to the shared helper, so every message this class
    ''' stores carries that label.
    ''' </summary>
    Private Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean, paramNombreOriginalFichero As String,
                                                Optional ByVal paramNombreDelError As String = Nothing,
                                                Optional ByVal paramTextoConLaDescripcionDelProblema As String = Nothing) As String

        Dim resultadoMSG As String


        resultadoMSG = Interfaces.ImplementacionValidationResult.ComponerMensajeParaErrorContent(paramIsValid, "Copy", paramNombreOriginalFichero,
                                        paramNombreDelError, paramTextoConLaDescripcionDelProblema)

        Return resultadoMSG
    End Function

#Region "Implementación de ICommandSencilla"

    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

    Private campoCanExecuteAnterior As Boolean = True
    ''' <summary>
    ''' True only when both names are non-empty; it does not check that the source exists. The event
    ''' fires only when the result differs from the previous call. The stored value starts True, so
    ''' a first call with an empty destination returns False and raises the event once, and later
    ''' False results raise nothing.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim resultado As Boolean
        If Me.NombreFicheroOriginal.IsEmpty OrElse Me.NombreFicheroDestino.IsEmpty Then
            resultado = False
        Else
            resultado = True
        End If

        If Object.Equals(Me.campoCanExecuteAnterior, resultado) Then
        Else
            '''' haber cambiado el canEjecutar, 
            '''' entonces, notifico el cambio
            Me.campoCanExecuteAnterior = resultado
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If
        Return resultado
    End Function

    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        Me.ProcesoCopy()
    End Sub

#End Region

#End Region

#Region "       Método del proceso"

    Private Sub ProcesoCopy()

        ' Cleared first so a failure from an earlier run is not reported for this one.
        Me.ResultadoValidacion = System.Windows.Controls.ValidationResult.ValidResult

        ' Each of the three checks stores the error and then throws ArgumentException, so the copy
        ' below is not attempted and the caller must catch.
        If Me.NombreFicheroOriginal.IsEmpty Then
            Dim strError As String = ComponerMensajeParaErrorContent(False, "Nombre original no disponible", "ArgumentException",
                                                                "Cadena con el nombre de fichero original con valor Null Empty o WhiteSpace")

            Me.ResultadoValidacion = New System.Windows.Controls.ValidationResult(False, strError)
            Throw New ArgumentException(strError)
        End If

        If Me.NombreFicheroOriginal.NombreFicheroFileInfo.Exists = False Then
            Dim strError As String = ComponerMensajeParaErrorContent(False, Me.NombreFicheroOriginal.FullName, "FileNotFoundException",
                                                         "El fichero original no existe en el disco")
            Me.ResultadoValidacion = New System.Windows.Controls.ValidationResult(False, strError)
            Throw New ArgumentException(strError)
        End If


        If Me.NombreFicheroDestino.IsEmpty Then
            Dim strError As String = ComponerMensajeParaErrorContent(False, "Nombre copia no disponible", "ArgumentException",
                                                                "Cadena con el nombre de fichero copia con valor Null Empty o WhiteSpace")
            Me.ResultadoValidacion = New System.Windows.Controls.ValidationResult(False, strError)
            Throw New ArgumentException(strError)
        End If

        ' True ends the retry loop. The deadline is taken before the Select, so time spent
        ' deleting or in the base name generation counts toward the ten seconds.
        Dim resultadoOk As Boolean = False
        '''' Espero 10 segundos antes de burbujear el error
        Dim limiteTimeOut As Date = Date.Now.AddSeconds(10)

        Select Case Me.AccionesSiExisteFicheroDestino
            Case AccionesSiExisteFicheroDestinoE.BorrarYCrearNuevo
                ' Runs outside the retry loop, so an IOException from deleting a locked
                ' destination propagates to the caller.
                If Me.NombreFicheroDestino.NombreFicheroFileInfo.Exists Then
                    Me.NombreFicheroDestino.NombreFicheroFileInfo.Delete()
                End If

            Case AccionesSiExisteFicheroDestinoE.MantenerViejoCopiarConNuevoNombre
                '''' Como copiar con un nombre nuevo, HAGO EL PROCESO DE CALCULO DEL NOMBRE NUEVO 
                MyBase.ExecuteTrabajo()
            Case Else
                ' Reached only for values not defined in the enumeration, for example 2 cast into
                ' it.
                Throw New Dll_Infraestructura2024.Util.Enumeraciones.EnumeracionElseException2020(Me.AccionesSiExisteFicheroDestino, "ProcesoCopy",
                                                                                                  "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_10_Util_IO\Varios\FileCopyGalvarel2021.vb", 556)
        End Select

        Do
            Try
                ' Set before each attempt so that every outcome except IOException ends the loop.
                resultadoOk = True
                '''' Realizo la copia.....
                '''' Para hacer varios intentos, controlo en la variable resultadoOk
                System.IO.File.Copy(Me.NombreFicheroOriginal.FullName, Me.NombreFicheroDestino.FullName, True)
                Dim strMWNoError As String = ComponerMensajeParaErrorContent(True, String.Empty, String.Empty,
                                                                    $"El fichero [{Me.NombreFicheroOriginal.Name}], se ha copiado en el fichero [{Me.NombreFicheroDestino.Name}] sin problemas!")

                Me.ResultadoValidacion = New System.Windows.Controls.ValidationResult(True, strMWNoError)

            Catch ex As ArgumentNullException
                Me.ResultadoValidacion = ResultadoERROR(ex)
            Catch ex As ArgumentException
                Me.ResultadoValidacion = ResultadoERROR(ex)
            Catch ex As System.IO.FileNotFoundException
                Me.ResultadoValidacion = ResultadoERROR(ex)
            Catch ex As System.IO.PathTooLongException
                Me.ResultadoValidacion = ResultadoERROR(ex)
            Catch ex As System.IO.DirectoryNotFoundException
                Me.ResultadoValidacion = ResultadoERROR(ex)
            Catch ex As System.IO.IOException
                '''' ESTE ERROR (precisamente este) hay que intentarlo más de una vez
                Dim strMWError As String = ComponerMensajeParaErrorContent(False, Me.NombreFicheroDestino.Name, "IOException",
                                                                    "este error se debe a bloqueos por ficheros ocupados. Volver a intentarlo")
                ' While retrying, the stored result is invalid; the next attempt's outcome
                ' replaces it.
                Me.ResultadoValidacion = New System.Windows.Controls.ValidationResult(False, strMWError)
                resultadoOk = False
            Catch ex As NotSupportedException
                Me.ResultadoValidacion = ResultadoERROR(ex)
            Catch ex As System.Security.SecurityException
                Me.ResultadoValidacion = ResultadoERROR(ex)
            Catch ex As UnauthorizedAccessException
                Me.ResultadoValidacion = ResultadoERROR(ex)
            Catch ex As Exception
                Me.ResultadoValidacion = ResultadoERROR(ex)
            End Try

            ' Past the deadline the loop ends even after an IOException, leaving that invalid
            ' result stored. A file locked the whole time gives about twenty attempts, 500 ms
            ' apart.
            If limiteTimeOut > Date.Now Then
            Else
                resultadoOk = True
            End If

            If resultadoOk Then
            Else
                Thread.Sleep(500)
            End If

        Loop While Not resultadoOk

    End Sub


#End Region


#Region "       resultadoERROR"
    ''' <summary>
    ''' Builds a multi-line report: local time; module, class and method names from reflection
    ''' (which name this function); the working names and action; then the exception's type and
    ''' message. It returns an invalid ValidationResult with the report as ErrorContent.
    ''' </summary>
    Private Function ResultadoERROR(paramExcepcion As Exception) As System.Windows.Controls.ValidationResult
        Using ESC As New StringWriter(Globalization.CultureInfo.CurrentCulture)
            ESC.WriteLine("----")
            ESC.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
            ESC.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                          Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                          Reflection.MethodBase.GetCurrentMethod().Name)
            ESC.WriteLine("Problemas al realizarse la copia de ficheros.")

            ESC.WriteLine("----")
            ESC.WriteLine("Valores de trabajo de la clase")
            If Me.NombreFicheroOriginal.IsEmpty Then
                ESC.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
            Else
                ESC.WriteLine("Nombre original [{0}]", Me.NombreFicheroOriginal.FullName)
            End If

            If Me.NombreFicheroOriginal.IsEmpty Then
                ESC.WriteLine("Nombre Copia [{0}]", "Nombre Copia tiene un valor NULL")
            Else
                ESC.WriteLine("Nombre Copia [{0}]", Me.NombreFicheroDestino.FullName)
            End If

            ESC.WriteLine("Acciones Si Existe Fichero Destino [{0}]", Me.AccionesSiExisteFicheroDestino.ToString)

            ESC.WriteLine("----")
            ESC.WriteLine("Mensaje de error del sistema:")
            ' A Nothing exception still produces a report, with a line saying so in place of the
            ' type and message.
            If paramExcepcion Is Nothing Then
                ESC.WriteLine("Problema, el valor de la excepción recibida es Null")
            Else
                '''''''  Como es posible que el origen de la excepción pudiera contener tb un valor NULL....
                If paramExcepcion.GetType Is Nothing Then
                    ESC.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                Else
                    ESC.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                End If
                ESC.WriteLine("Message: [{0}]", paramExcepcion.Message)
            End If

            ESC.WriteLine("/ Eof")
            ESC.Flush()

            Return New System.Windows.Controls.ValidationResult(False, ESC.ToString)
        End Using

    End Function

#End Region


#Region " Dispose "

    ''' <summary>
    ''' Does nothing when IsDisposed is already True. Assigning Nothing to NombreFicheroOriginal
    ''' goes through its setter, so the field ends up holding an empty name. The action is reset and
    ''' the base Dispose is called with True whatever the argument.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Me.IsDisposed Then
        Else
            If paramQuienMeLLama Then
                ''''Libero recursos Manejados 
                If Me.NombreFicheroOriginal Is Nothing Then
                Else
                    Me.NombreFicheroOriginal = Nothing
                End If

                If Me.NombreFicheroDestino Is Nothing Then
                Else
                    Me.NombreFicheroDestino = Nothing
                End If

                If Me.campoResultadoValidacion Is Nothing Then
                Else
                    Me.campoResultadoValidacion = Nothing
                End If
            End If


            Me.AccionesSiExisteFicheroDestino = AccionesSiExisteFicheroDestinoE.BorrarYCrearNuevo

            MyBase.Dispose(True)
        End If
    End Sub

#End Region

End Class
End Namespace
