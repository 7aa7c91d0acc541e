Imports System.Text

Namespace IO
''' <summary>
''' Guarda un texto en un fichero txt
''' </summary>
Public Class FileSaveTxtGalvarel2024
    Implements IDisposable

#Region "Propiedades externas"
    ''' <summary>
    ''' Se dispara cuando se cambia el valor del nombre del fichero
    ''' </summary>
    Public Event NombreFicheroChanged As EventHandler(Of EventArgs)
    Protected Sub OnNombreFicheroChanged(sender As Object, e As EventArgs)
        RaiseEvent NombreFicheroChanged(sender, e)
    End Sub
    Protected Sub OnNombreFicheroChanged()
        RaiseEvent NombreFicheroChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    '''Nombre del fichero donde se graba el texto
    ''' Llama al evento NombreFicheroChanged
    ''' </summary>
    Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo
        Get
            If campoNombreFicheroFI Is Nothing Then
                Return Nothing
            Else
                ' Return a new FileInfo so a caller never gets the stored instance.
                Return New System.IO.FileInfo(campoNombreFicheroFI.FullName)
            End If
        End Get
        Set(value As System.IO.FileInfo)
            ' Clearing to Nothing raises no NombreFicheroChanged.
            If value Is Nothing Then
                campoNombreFicheroFI = value
            Else
                If campoNombreFicheroFI Is Nothing Then
                    ' Store a copy, so the caller's FileInfo can change without affecting this
                    ' object.
                    campoNombreFicheroFI = New System.IO.FileInfo(value.FullName)
                    OnNombreFicheroChanged()
                Else
                    ' String.Equals is ordinal and case-sensitive, so a path that differs only in
                    ' letter case counts as a change and raises the event.
                    If String.Equals(campoNombreFicheroFI.FullName, value.FullName) Then
                    Else
                        campoNombreFicheroFI = New System.IO.FileInfo(value.FullName)
                        OnNombreFicheroChanged()
                    End If
                End If
            End If
        End Set
    End Property
    Private campoNombreFicheroFI As System.IO.FileInfo

    ''' <summary>
    ''' El texto que se va a grabar en el fichero
    ''' </summary>
    ''' <returns></returns>
    Public Property ValorEntradaTextoQueSeGraba As String

    ''' <summary>
    ''' Indica el formato usado para grabar el código
    ''' Codificación es obligatorio 
    '''  Por defecto se informa encoding = Encoding.Default
    ''' </summary>
    Public Property Codificacion As System.Text.Encoding

#End Region 'Propiedades externas

    ''' <summary>
    ''' Inicializa el objeto con los valores por defecto
    ''' </summary>
    Public Sub New()
        ValorEntradaNombreFicheroFI = Nothing
        ValorEntradaTextoQueSeGraba = Nothing
        ' On .NET 8 Encoding.Default is UTF-8.
        Codificacion = Encoding.Default
    End Sub

    ''' <summary>
    ''' Inicializa el objeto con el fichero y el texto que se graba
    ''' </summary>
    Public Sub New(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo, ByVal paramTextoQueSeGrabaEnDisco As Object)
        ' Defaults are set first, so only the values given here replace them.
        Me.New()
        ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
        ' CStr throws if the object cannot be converted to String.
        ValorEntradaTextoQueSeGraba = CStr(paramTextoQueSeGrabaEnDisco)
    End Sub

    Public Sub New(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo, ByVal paramTextoQueSeGrabaEnDisco As Object, ByVal paramCodificacion As Encoding)
        Me.New()
        ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
        ValorEntradaTextoQueSeGraba = CStr(paramTextoQueSeGrabaEnDisco)
        ' Passing Nothing replaces the default encoding. The save methods then reject it.
        Codificacion = paramCodificacion
    End Sub

    ''' <summary>
    ''' Crea el objeto por defecto
    ''' </summary>
    Public Shared Function CreateNew() As FileSaveTxtGalvarel2024
        Dim Output As FileSaveTxtGalvarel2024
        Output = New FileSaveTxtGalvarel2024()
        Return (Output)
    End Function

    Public Sub ExecuteSaveFile()
        ' This uses the current property values, so the same null and blank checks apply.
        ExecuteSaveFile(ValorEntradaNombreFicheroFI, ValorEntradaTextoQueSeGraba, Codificacion)
    End Sub

    Public Sub ExecuteSaveFile(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo, ByVal paramTextoQueSeGrabaEnDisco As String)
        ExecuteSaveFile(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, Codificacion)
    End Sub
    Public Sub ExecuteSaveFile(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo, ByVal paramTextoQueSeGrabaEnDisco As String, ByVal paramCodificacion As System.Text.Encoding)
        Try
            If paramNombreFicheroFileInfo Is Nothing Then Throw New ArgumentNullException("paramNombreFicheroFileInfo", "[Control parámetros] El valor del fichero donde se graban los datos tiene un valor NULL ")
            ' Empty or whitespace-only text is rejected as well as Nothing, so this method never
            ' writes a blank file.
            If String.IsNullOrWhiteSpace(paramTextoQueSeGrabaEnDisco) Then Throw New ArgumentNullException("paramTextoQueSeGrabaEnDisco", "[Control parámetros] El texto que se va a grabar en el disco tiene un valor NULL")
            If paramCodificacion Is Nothing Then Throw New ArgumentNullException("paramCodificacion", "[Control parámetros] El valor de la codificación del formato de grabación del texto tiene un valor NULL ")
            ' CreateDirectory creates every missing level of the path.
            Dim paramDirectorioAC As String = paramNombreFicheroFileInfo.DirectoryName
            If Not System.IO.Directory.Exists(paramDirectorioAC) Then
                System.IO.Directory.CreateDirectory(paramDirectorioAC)
            End If
            ' FileMode.Create replaces an existing file, truncating it to zero length before
            ' writing.
            Using fichero = New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, System.IO.FileMode.Create)
                ' StreamWriter writes the encoding's preamble, if it has one, at the start of the
                ' file. Closing the writer flushes the text before the stream is closed.
                Using sw As System.IO.StreamWriter = New System.IO.StreamWriter(fichero, paramCodificacion)
                    sw.Write(paramTextoQueSeGrabaEnDisco)
                End Using
            End Using
            ' The properties are only updated after the write succeeds. A different path raises
            ' NombreFicheroChanged here.
            ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
            ValorEntradaTextoQueSeGraba = paramTextoQueSeGrabaEnDisco
        Catch ex As Exception
            ' Every failure is wrapped in FileSaveException, including the three argument checks
            ' above, so callers never receive ArgumentNullException directly. The target, the
            ' text, the encoding and the original exception are passed along.
            Throw New FileSaveException(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, paramCodificacion, ex.Message, ex)

        End Try
    End Sub

#Region "Miembros de System.Windows.Input.ICommand"

    ''' <summary>
    '''   Evento que se lanza cuando cambia la posibilidad de llamar al método de grabación
    '''   Para obligar a que se vuelva a preguntar a través de CanExecute()
    '''   Parámetro objeto que llama siempre debe ser la propia instancia
    ''' </summary>
    ''' <remarks></remarks>
    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' Indica si se puede grabar el fichero
    ''' Cuando cambia el estado lanza CanExecuteChanged para refrescar los controles
    ''' </summary>
    ''' <returns></returns>
    Public Function CanExecute() As Boolean

        Dim _returnCanExecuteChanged As Boolean

        _returnCanExecuteChanged = True

        ' These are the same three conditions the save methods check. A True result means the
        ' argument checks there will pass.
        If (ValorEntradaNombreFicheroFI IsNot Nothing AndAlso
            Not String.IsNullOrWhiteSpace(ValorEntradaTextoQueSeGraba)) AndAlso Not (Codificacion Is Nothing) Then
        Else
            _returnCanExecuteChanged = False
        End If

        If campoCanExecuteAnterior.Equals(_returnCanExecuteChanged) Then
        Else
            campoCanExecuteAnterior = _returnCanExecuteChanged
            ' This is raised synchronously inside CanExecute after the stored value is updated, so
            ' a handler that calls CanExecute again gets no repeated event.
            RaiseEvent CanExecuteChanged(Me, New EventArgs) 'Refrescar controles
        End If

        Return _returnCanExecuteChanged
    End Function

    ''' <summary>
    ''' This starts as True, so a first CanExecute that also returns True raises no event. Only a
    ''' change from the last result raises one.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

#End Region 'Miembros de System.Windows.Input.ICommand

#Region "Miembros de System.IDisposable"

    ''' <summary>
    ''' Para detectar llamadas redundantes
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Getter para poder preguntar si la instancia ya se ha liberado
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Se usa para poder controlar los eventos que responden a callback de otros procesos de ejecución de otras threads
    ''' </remarks>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Método heredado que libera los recursos de la instancia
    ''' https://msdn.microsoft.com/es-es/library/ms743695(v=vs.110).aspx
    ''' </summary>
    ''' <param name="paramQuienMeLLama">True cuando se liberan los recursos administrados.</param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' Repeated calls return at once.
        If campoDisposedValue Then Return
        If paramQuienMeLLama Then
            ' After disposal Codificacion is Nothing, so the no-argument save methods fail their
            ' encoding check and CanExecute returns False.
            campoDisposedValue = True
            ' Liberar otros estados (objetos administrados).
            If Not (campoNombreFicheroFI Is Nothing) Then campoNombreFicheroFI = Nothing
            If Not (Codificacion Is Nothing) Then Codificacion = Nothing
            ValorEntradaTextoQueSeGraba = Nothing
        Else
            ' Liberar recursos no administrados si los hubiera

        End If
    End Sub

    ''' <summary>
    ''' Libera los recursos de la instancia
    ''' </summary>
    ''' <remarks>
    ''' https://msdn.microsoft.com/es-es/library/b1yfkh5e(v=vs.110).aspx
    ''' </remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region 'Miembros de System.IDisposable

#Region "ASYNC aniadido 180123"
    ''' <summary>
    ''' Ejecutor del grabado de datos en un texto
    ''' </summary>
    Public Async Function ExecuteSaveFileAsync() As Threading.Tasks.Task
        Await ExecuteSaveFileAsync(ValorEntradaNombreFicheroFI, ValorEntradaTextoQueSeGraba, Codificacion)
    End Function

    ''' <summary>
    ''' Ejecutor del grabado de datos en un texto
    ''' </summary>
    Public Async Function ExecuteSaveFileAsync(paramNombreFicheroFileInfo As System.IO.FileInfo, ByVal paramTextoQueSeGrabaEnDisco As String) As Threading.Tasks.Task
        Await ExecuteSaveFileAsync(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, Codificacion)
    End Function

    ''' <summary>
    ''' Ejecutor del grabado de datos en un texto
    ''' </summary>
    Public Async Function ExecuteSaveFileAsync(paramNombreFicheroFileInfo As System.IO.FileInfo, ByVal paramTextoQueSeGrabaEnDisco As String, ByVal paramCodificacion As System.Text.Encoding) As Threading.Tasks.Task
        Try
            If paramNombreFicheroFileInfo Is Nothing Then Throw New ArgumentNullException("paramNombreFicheroFileInfo", "[Control parámetros] El valor del fichero donde se graban los datos tiene un valor NULL ")
            If String.IsNullOrWhiteSpace(paramTextoQueSeGrabaEnDisco) Then Throw New ArgumentNullException("paramTextoQueSeGrabaEnDisco", "[Control parámetros] El texto que se va a grabar en el disco tiene un valor NULL")
            If paramCodificacion Is Nothing Then Throw New ArgumentNullException("paramCodificacion", "[Control parámetros] El valor de la codificación del formato de grabación del texto tiene un valor NULL ")
            Dim paramDirectorioAC As String = paramNombreFicheroFileInfo.DirectoryName
            If Not System.IO.Directory.Exists(paramDirectorioAC) Then
                System.IO.Directory.CreateDirectory(paramDirectorioAC)
            End If
            Using fichero = New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, System.IO.FileMode.Create)
                Using sw As System.IO.StreamWriter = New System.IO.StreamWriter(fichero, paramCodificacion)
                    ' Only the write is awaited. Creating the folder, opening the file and closing
                    ' the writer run synchronously.
                    Await sw.WriteAsync(paramTextoQueSeGrabaEnDisco)
                End Using
            End Using
            ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
            ValorEntradaTextoQueSeGraba = paramTextoQueSeGrabaEnDisco
        Catch ex As Exception
            ' Inside an Async Function, argument errors also surface only when the returned task
            ' is awaited, not at the call.
            Throw New FileSaveException(paramNombreFicheroFileInfo, paramTextoQueSeGrabaEnDisco, paramCodificacion, ex.Message, ex)
        End Try
    End Function

#End Region 'MODIFICADO ASYNC 180123

#Region "Para poder lanzar el trabajo sin pasar el asíncrono, usando async void"

    ''' <summary>
    ''' Lanza la tarea asíncrona a través de una función sincronizada
    ''' </summary>
    ''' <remarks>
    ''' Info
    ''' https://stackoverflow.com/questions/39061534/async-sub-vs-async-function-vs-task-vs-function
    ''' </remarks>
    Public Sub ExecuteTrabajo()
        Dim task = New Threading.Tasks.Task(Sub()
                                ' even '() =>' lambda executes all calls in async manner, now. 
                                Me.ExecuteSaveFileAsync(ValorEntradaNombreFicheroFI, ValorEntradaTextoQueSeGraba, Codificacion).GetAwaiter().GetResult()
                                ' causing lambda to run all code in async manner
                                ' since this lambda is given to Task => we have task which runs all this async stuff
                            End Sub)
        task.Start() ' start async running
        task.Wait() ' you wait for task to complete
    End Sub
#End Region

End Class
End Namespace
