Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Input

Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Interfaces.ImplementacionINotifyDataErrorInfoSencilla2017

Namespace Rules
    ''' <summary>
    ''' Esta clase nos indica si la cadena pasada por parámetro podemos construir un fichero válido FileInfo
    ''' </summary>
    Public Class StringToFileInfoConvertRules
        Inherits ImplementacionINotifyDataErrorInfoSencilla2017
        Implements ICommand

        ''' <summary>
        ''' Holds the FileInfo from the most recent check that opened the file; each new check
        ''' clears it first, so it stays Nothing after a check that fails before opening.
        ''' </summary>
        Private _NombreFicheroFileInfo As FileInfo = Nothing
        Private _NombreFicheroString As String = String.Empty
        ''' <summary>
        ''' Stores the last result returned by CanExecute. It starts as True, so the first True
        ''' result raises no CanExecuteChanged event.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        Public Shared ReadOnly Property CompanyName As String
            Get
                Return "Ejemplo Desarrollos - Autor 'autor01' Ejemplo"
            End Get
        End Property

        Public Shared ReadOnly Property ProductName As String
            Get
                ' Reflection returns the name of the declaring type,
                ' "StringToFileInfoConvertRules". Every entry this class records uses it as the
                ' source name.
                Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            End Get
        End Property

        Public Shared ReadOnly Property ProductVersion As String
            Get
                Return "17.11.01.2051"
            End Get
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Runs the check at construction. The outcome can then be read through IsFileInfo,
        ''' NombreFicheroFileInfo and ToInforme without calling Execute.
        ''' </summary>
        Public Sub New(paramNombreFicheroString As String)
            MyBase.New()
            CompruebaSiEsUnFileInfo(paramNombreFicheroString)
        End Sub

        Public Property NombreFicheroFileInfo As FileInfo
            Get
                Return _NombreFicheroFileInfo
            End Get
            Set(value As FileInfo)
                _NombreFicheroFileInfo = value
            End Set
        End Property

        Public Property NombreFicheroString As String
            Get
                Return _NombreFicheroString
            End Get
            Set(value As String)
                _NombreFicheroString = value
            End Set
        End Property

        ''' <summary>
        ''' Has no storage of its own; it reads and writes the base class's IsValid, so it reflects
        ''' the errors that have been recorded.
        ''' </summary>
        Public Property IsFileInfo As Boolean
            Get
                Return IsValid
            End Get
            Set(value As Boolean)
                IsValid = value
            End Set
        End Property

        ''' <summary>
        ''' Averigua si la cadena recibida es un FileInfo válido 
        ''' </summary>
        Private Function CompruebaSiEsUnFileInfo(paramNombreFicheroString As String) As Boolean
            ' Reset and the two assignments after it clear all state from any earlier check. Each
            ' call therefore reports only on the string it receives.
            Reset()
            NombreFicheroFileInfo = Nothing
            NombreFicheroString = String.Empty

            Dim IsOk As Boolean = False

            'PROGRAMACIÓN DEFENSIVA
            If paramNombreFicheroString Is Nothing Then
                ' Nothing and whitespace-only strings are both recorded as ArgumentNullException.
                ' The method returns the IsValid of that new entry rather than a fixed False.
                Return LlamaFabricaTextoErrores(KeyMensajesErrorE.ArgumentNullException, Nothing, Nothing)
            End If

            If String.IsNullOrWhiteSpace(paramNombreFicheroString) Then
                Return LlamaFabricaTextoErrores(KeyMensajesErrorE.ArgumentNullException, Nothing, Nothing)
            End If

            'Chequeo el directorio
            Dim NombreDirectorio As String = Nothing
            Try
                ' Path.GetDirectoryName returns Nothing for a root path. It can throw
                ' ArgumentException for a malformed path, and that case returns at once without
                ' reaching the file checks.
                NombreDirectorio = Path.GetDirectoryName(paramNombreFicheroString)
            Catch ex As ArgumentException
                Return LlamaFabricaTextoErrores(KeyMensajesErrorE.ArgumentException, Nothing, ex)
            End Try
            ' The directory is checked only when its name is longer than three characters, which
            ' skips a drive root. For example, "C:\a.txt" gives "C:\" with length 3 and is not
            ' checked. "C:\datos\a.txt" gives "C:\datos" with length 8, and the method returns
            ' early if that folder does not exist.
            If NombreDirectorio IsNot Nothing AndAlso NombreDirectorio.Length > 3 Then
                'No es la unidad raíz
                Dim myDirectoryInfo As New DirectoryInfo(NombreDirectorio)
                If myDirectoryInfo.Exists = False Then
                    Return LlamaFabricaTextoErrores(KeyMensajesErrorE.DirectoryNotFoundException, Nothing, Nothing)
                End If
            End If

            'Buscamos el fichero
            Dim ficheroEntradaFI As FileInfo = Nothing
            Dim myFileInStream As FileStream = Nothing
            Try
                ' The FileInfo constructor can throw ArgumentException, PathTooLongException or
                ' NotSupportedException, and the catches below handle these. Refresh reloads the
                ' file's state from disk before Exists, Length and Attributes are read.
                ficheroEntradaFI = New FileInfo(paramNombreFicheroString)
                ficheroEntradaFI.Refresh()

                ' Opening the file for reading proves it exists and can be read. A missing file
                ' throws FileNotFoundException, and missing permission throws
                ' UnauthorizedAccessException. Because this overload shares nothing, a file held
                ' open elsewhere can throw IOException. The stream is closed at once; only the
                ' attempt matters.
                myFileInStream = File.Open(ficheroEntradaFI.FullName, FileMode.Open, FileAccess.Read)
                myFileInStream.Close()
                myFileInStream.Dispose()
                myFileInStream = Nothing

                ' This point is reached only after the file opened. The FileInfo and the original
                ' string are stored, and an Information entry is recorded for the success.
                NombreFicheroFileInfo = ficheroEntradaFI
                NombreFicheroString = paramNombreFicheroString
                IsOk = True
                Dim InfoLineaCorta As String = ComponerTextoLineaCortaError(KeyMensajesErrorE.None, ProductName, IsOk, Nothing, ficheroEntradaFI, Nothing)
                ErrorAdd(EventLogEntryType.Information, KeyMensajesErrorE.None.ToString(), InfoLineaCorta, InfoLineaCorta, IsOk)

                ' Each of the following checks assigns IsOk from the entry it records. When
                ' several apply, IsOk takes the result of the last one to run.
                If ficheroEntradaFI.Exists = False Then
                    IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.FileNotFoundException, ficheroEntradaFI, Nothing)
                End If

                ' A zero-length file is recorded as FileVacioWarning. Whether this makes IsOk
                ' False depends on the IsValid of that entry.
                If ficheroEntradaFI.Length = 0 Then
                    IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.FileVacioWarning, ficheroEntradaFI, Nothing)
                End If

                ' Masks the attribute flags so that only the ReadOnly bit is compared; any other
                ' attributes set on the file do not affect the result.
                If (ficheroEntradaFI.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.FileAttributesReadOnly, ficheroEntradaFI, Nothing)
                End If
            Catch ex As ArgumentNullException
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.ArgumentNullException, ficheroEntradaFI, ex)
            Catch ex As ArgumentException
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.ArgumentException, ficheroEntradaFI, ex)
            Catch ex As UnauthorizedAccessException
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.UnauthorizedAccessException, ficheroEntradaFI, ex)
            Catch ex As System.Security.SecurityException
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.SecurityException, ficheroEntradaFI, ex)
            Catch ex As PathTooLongException
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.PathTooLongException, ficheroEntradaFI, ex)
            Catch ex As FileNotFoundException
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.FileNotFoundException, ficheroEntradaFI, ex)
            Catch ex As IOException
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.IOException, ficheroEntradaFI, ex)
            Catch ex As NotSupportedException
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.NotSupportedException, ficheroEntradaFI, ex)
            Catch ex As Exception
                ' Any exception not listed above is still recorded as an entry, then rethrown to
                ' the caller. This is the only path by which the method does not return a value.
                IsOk = LlamaFabricaTextoErrores(KeyMensajesErrorE.Exception, ficheroEntradaFI, ex)
                Throw
            Finally
                ' Releases the stream if an exception occurred after File.Open succeeded but
                ' before the local variable was cleared.
                If myFileInStream IsNot Nothing Then
                    myFileInStream.Close()
                    myFileInStream.Dispose()
                    myFileInStream = Nothing
                End If
            End Try
            Return IsOk
        End Function

        ''' <summary>
        ''' Returns the base class's multiline description, which contains every entry recorded
        ''' since the last Reset.
        ''' </summary>
        Public Function ToInforme() As String
            Return MyBase.ErrorDescripcionMultilinea
        End Function

        ''' <summary>
        ''' Builds one entry through the base factory from the product name, version, a fixed
        ''' operation text, the error key, the file and the exception. It adds the entry to this
        ''' object and returns that entry's IsValid, so callers can assign or return the result
        ''' directly.
        ''' </summary>
        Private Function LlamaFabricaTextoErrores(paramClaveDelError As KeyMensajesErrorE,
                                                  paramFileInfo As FileInfo,
                                                  paramExcepcion As Exception) As Boolean

            Dim operacion As String = "Averigua si la cadena recibida es un FileInfo valido o no"

            Dim nuevoError As ImplementacionINotifyDataErrorInfoSencilla2017 =
                ImplementacionINotifyDataErrorInfoSencilla2017.FabricaTextoErrores(
                    ProductName,
                    ProductVersion,
                    operacion,
                    paramClaveDelError,
                    paramFileInfo,
                    paramExcepcion
                    )
            ErrorAdd(nuevoError)
            Return nuevoError.IsValid
        End Function

        Public Event CanExecuteChanged As EventHandler _
          Implements System.Windows.Input.ICommand.CanExecuteChanged

        ''' <summary>
        ''' A Nothing parameter yields True, and a non-null string keeps the default of True. The
        ''' event fires only when the result differs from the stored previous result.
        ''' </summary>
        Public Function CanExecute(parameter As Object) As Boolean _
          Implements System.Windows.Input.ICommand.CanExecute

            Dim resultado As Boolean = True

            If (parameter Is Nothing) Then
                resultado = True
            Else
                Dim nuevoString As String = CType(parameter, String)
                If nuevoString Is Nothing Then
                    resultado = False
                End If
            End If

            ' For example, the stored value starts as True. A False result then changes it and
            ' raises the event once, and a following True raises it again.
            If Object.Equals(campoCanExecuteAnterior, resultado) = False Then
                campoCanExecuteAnterior = resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return resultado

        End Function

        Public Sub Execute(parameter As Object) _
          Implements System.Windows.Input.ICommand.Execute
            ' A Nothing parameter passes CanExecute and reaches the check, where it is recorded as
            ' ArgumentNullException.
            If CanExecute(parameter) Then
                Dim nuevoString As String = CType(parameter, String)
                CompruebaSiEsUnFileInfo(nuevoString)
            End If
        End Sub

#Region "Dispose del ModeloDominioRoot "

        ''' <summary>
        ''' Disposal flag for this class, kept separate from any state in the base class.
        ''' </summary>
        Private campoDisposedValueClasesDerivadas As Boolean

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValueClasesDerivadas
            End Get
        End Property

        ''' <summary>Implemento el protected override void Dispose(Boolean itemDisposing) </summary>
        ''' <param name="paramQuienMeLLama">
        ''' True si estoy liberando todos los elementos gestionados <see cref="IDisposable"/>
        ''' False si estoy liberando todos los elementos gestionados desde el interior del 
        ''' Finalizador <see cref="Finalize"/> dado que el GarbageCollector ya ha limpiado los elementos gestionados
        ''' <see cref="IDisposable"/>
        ''' </param>
        ''' <remarks>
        ''' http://msdn.microsoft.com/en-us/library/b1yfkh5e%28v=vs.71%29.aspx
        ''' </remarks>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            ' The flag is set before any work, so a second Dispose call does nothing. After the
            ' guarded block, the base class is disposed with True whatever argument was passed.
            If campoDisposedValueClasesDerivadas = False Then
                campoDisposedValueClasesDerivadas = True
                If paramQuienMeLLama Then
                    'Libero recursos gestionados sólo si el llamante es 
                    'Código del Usuario.
                    'De esta manera indico que son llamadas desde el código 
                    'del Usuario y no desde la recolección de basura (GarbageCollector)
                    '--
                    '01) Borrar todos los datos de propiedades.
                    '--
                    '02)Liberar datos Gestionados <see cref="IDisposable"></see>
                    '--
                    '03)Puede contener referencias a otras clases que implementen Sub Dispose()
                    '   no olvida llamarlas
                End If

                'Libero elementos no gestionados (Marshall . AllocateHGlobar) de C++ , ficheros, conexiones a BBDD,...
                'En esta propiedad nunca se liberan recursos Finalizer.

                'Por ultimo puede llamar a la Clase base .Dispose(true)
                MyBase.Dispose(True)
            End If
        End Sub
#End Region
    End Class
End Namespace
