Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Threading.Tasks


Namespace IO

    Partial Public Class FileLoadTxtGalvarel2024
        Implements IDisposable

#Region "Propiedades "

#Region "ONE WAY ANOTADAS A [1]"

        ''' <summary>
        ''' Raised only when a non-Nothing path differs from the stored one. Setting Nothing never
        ''' raises it.
        ''' </summary>
        Public Event NombreFicheroChanged As EventHandler(Of EventArgs)

        ''' <summary>
        ''' Always holds its own FileInfo built from the path, never the instance the caller passed
        ''' in.
        ''' </summary>
        Private campoNombreFicheroFI As FileInfo

        ''' <summary>
        ''' Evento lanzado cuando cambia el contenido de la propiedad
        ''' </summary>
        ''' <param name="sender">Quien me llama</param>
        ''' <param name="e">La nueva información de la propiedad</param>

        Protected Sub OnNombreFicheroChanged(sender As Object, e As EventArgs)
            RaiseEvent NombreFicheroChanged(sender, e)
        End Sub

        Protected Sub OnNombreFicheroChanged() '()
            RaiseEvent NombreFicheroChanged(Me, New EventArgs())
        End Sub

        ''' <summary>
        ''' [1] Puntero tipo FileInfo al fichero que contendrá los datos
        ''' Si se pone un puntero FileInfo se copia al campo
        ''' </summary>
        ''' <returns>On Get: Nothing si no hay valor. En otro caso, una copia del valor contenido en el campo.
        ''' On Set: El valor insertado, siempre que sea distinto del que hubiera. Si es el mismo, No actualiza nada. Lanza NombreFicheroChanged</returns>
        Public Property ValorEntradaNombreFicheroFI() As FileInfo
            Get
                If (campoNombreFicheroFI Is Nothing) Then
                    Return Nothing
                Else
                    ' Each read builds a fresh FileInfo from the stored path, so callers never
                    ' reach the stored instance and two reads never return the same object.
                    Return New FileInfo(campoNombreFicheroFI.FullName)
                End If

            End Get
            Set(value As FileInfo)

                ' Clearing to Nothing is silent and does not raise NombreFicheroChanged.
                If (value Is Nothing) Then
                    campoNombreFicheroFI = value
                Else
                    If (campoNombreFicheroFI Is Nothing) Then
                        'Es distinto
                        campoNombreFicheroFI = New FileInfo(value.FullName)
                        OnNombreFicheroChanged()
                    Else
                        ' The comparison is ordinal and case-sensitive, so "C:\a.txt" and
                        ' "c:\A.txt" count as different and raise the event.
                        If String.Equals(campoNombreFicheroFI.FullName, value.FullName) Then
                            'No hay que hacer nada, son el mismo
                        Else
                            'Es distinto
                            campoNombreFicheroFI = New FileInfo(value.FullName)
                            OnNombreFicheroChanged()
                        End If
                    End If

                End If

            End Set
        End Property

#End Region

#Region "ANOTACIONES GALVAREL "

#End Region


#Region "Anotaciones GALVAREL"

#End Region

#Region "Propiedades ONE WAY "
#End Region


#Region "Propiedades BE TWO WAY"

        ''' <summary>
        ''' Texto que representa el contenido del fichero en crudo
        ''' basura lo que sea, pero el bueno, aquí lo leemos
        ''' Puede ser nothing porque se puede haber leido un fichero erroneo
        ''' </summary>
        ''' <returns>El texto completo que representa el Contenido del Fichero Leido</returns>
        Public Overloads Property ValorSalidaTextoLeidoDelFichero() As String


#End Region

#End Region

#Region "EventHandlers "

#End Region

#Region "Manejo de Objetos  "

#End Region

#Region "Metodos Ejecutar un comando  "

#Region "Methods"


        ''' <summary>
        ''' Selecciona a la codificación por defecto
        ''' </summary>
        ''' <remarks>Y por lo tanto en UTF8</remarks>
        Public Overloads Property Codificacion As System.Text.Encoding

        ''' <summary>
        ''' Inicializa la instancia a su valor limpio por defecto
        ''' </summary>
        Public Sub New()

            Me.ValorEntradaNombreFicheroFI = Nothing
            Me.ValorSalidaTextoLeidoDelFichero = Nothing
            ' On .NET 8 Encoding.Default is UTF-8, whatever the system code page.
            Me.Codificacion = System.Text.Encoding.Default

        End Sub

        ''' <summary>
        ''' Inicializa la instancia con el fichero y el texto indicados
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Necesario para tener el nombre del fichero</param>
        ''' <param name="paramTextoQueSeGrabaEnDisco">Texto plano inicial</param>

        Public Sub New(paramNombreFicheroFileInfo As FileInfo,
                       paramTextoQueSeGrabaEnDisco As Object)

            ' The defaults run first, so the encoding is set before the arguments overwrite it.
            Me.New()

            Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
            ' The Object argument is converted to String on assignment, and Nothing stays Nothing.
            Me.ValorSalidaTextoLeidoDelFichero = paramTextoQueSeGrabaEnDisco

        End Sub


        ''' <summary>
        ''' Inicializa la instancia con el fichero, el texto y la codificación indicados
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Necesario para tener el nombre del fichero</param>
        ''' <param name="paramTextoQueSeGrabaEnDisco">Texto plano inicial</param>
        ''' <param name="paramCodificacion">Para ajustar la codificación del fichero</param>
        Public Sub New(paramNombreFicheroFileInfo As FileInfo,
                       paramTextoQueSeGrabaEnDisco As Object,
                       paramCodificacion As System.Text.Encoding)
            Me.New()

            Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
            Me.ValorSalidaTextoLeidoDelFichero = paramTextoQueSeGrabaEnDisco
            ' A Nothing encoding is stored as is. CanExecute then returns False and
            ' LoadFile(FileInfo) throws FileLoadException.
            Me.Codificacion = paramCodificacion


        End Sub


        ''' <summary>
        ''' Instancia un pilar de tipo GALVAREL usando la directiva New.
        ''' </summary>
        ''' <returns>Un nuevo pilar GALVAREL</returns>
        ''' <remarks>Devuelve una instancia inicializada a su valor limpio por defecto</remarks>
        Public Shared Function CreateNew() As FileLoadTxtGalvarel2024

            Return New FileLoadTxtGalvarel2024()

        End Function


        ''' <summary>
        ''' Lee el contenido del fichero de entrada con la codificación actual
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">La ruta más el nombre del fichero de entrada que se lee</param>
        ''' <returns>La cadena de Texto Leida</returns>
        Public Function LoadFile(paramNombreFicheroFileInfo As FileInfo) As String

            Try


                Return LoadFile(paramNombreFicheroFileInfo, Me.Codificacion)


            Catch ex As Exception

                ' Rethrows unchanged, because the two-argument overload already wraps every
                ' failure in FileLoadException.
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Realiza la lectura de un fichero de texto por el método tradicional con
        ''' un Stream y TexReader, volcado a memoria, evitando la posible locklización
        ''' del fichero</summary>
        ''' <param name="paramNombreFicheroFileInfo">Fichero tipo FileInfo para que no nos genere problemas de cambio de versiones del framework, aunque sea el mismo en Windows</param>
        ''' <returns>La cadena de Texto Leida</returns>
        Public Function LoadFile(paramNombreFicheroFileInfo As FileInfo, paramCodificacion As System.Text.Encoding) As String

            If paramNombreFicheroFileInfo Is Nothing OrElse paramCodificacion Is Nothing Then
                ' Thrown before the Try, so it reaches the caller without being wrapped a second
                ' time by the Catch below.
                Throw New FileLoadException(paramNombreFicheroFileInfo,
                                            Nothing,
                                            paramCodificacion,
                                            "Los parámetros de entrada no pasan el control",
                                            New ArgumentNullException(
                                                paramName:="paramNombreFicheroFileInfo",
                                                message:="Error en la lectura síncrona de un texto de un fichero"
                                                ))
            End If
            Dim VariableIntermediaTextoLeido As String = String.Empty

            Try

                ' FileMode.Open fails if the file is missing. FileShare.Read lets others read
                ' meanwhile but refuses writers, and the open fails if another handle is already
                ' writing to the file.
                Using fs As FileStream = New FileStream(paramNombreFicheroFileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    ' With BOM detection on, a byte order mark overrides paramCodificacion, so the
                    ' given encoding applies only to files without one. Disposing the reader also
                    ' closes fs.
                    Using tr As New StreamReader(fs, paramCodificacion, True)
                        VariableIntermediaTextoLeido = tr.ReadToEnd()
                    End Using
                End Using

                ' State changes only after a full read. The file is set first, so
                ' NombreFicheroChanged handlers still see the previous text. An exception from a
                ' handler is wrapped below and the text is left unchanged.
                Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                Me.ValorSalidaTextoLeidoDelFichero = VariableIntermediaTextoLeido

                Return VariableIntermediaTextoLeido

            Catch ex As Exception

                ' The caught exception's message becomes the user message, and the exception
                ' itself becomes the inner one.
                Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, paramCodificacion, ex.Message, ex)

            End Try

        End Function

        ''' <summary>Evento que informa de que ha cambiado el estado del <see cref="CanExecute" /></summary>
        Public Event CanExecuteChanged As EventHandler

        ''' <summary>Estado anterior de <see cref="CanExecute" /></summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>Comprueba que el estado actual es diferente de el estado anterior
        ''' y avisa a los escuchadores que pudiese haber.</summary>
        ''' <remarks>El nombre del método debe ser CanExecute haya o no parámetro de entrada</remarks>
        Public Function CanExecute() As Boolean


            Dim returnRutinaEjecutable As Boolean = True

            ' Only checks that a file and an encoding are set, not that the file exists or can be
            ' read.
            If Me.ValorEntradaNombreFicheroFI Is Nothing OrElse Me.Codificacion Is Nothing Then
                returnRutinaEjecutable = False
            End If

            ' campoCanExecuteAnterior starts True, so the first call raises CanExecuteChanged only
            ' if it returns False.
            If Equals(campoCanExecuteAnterior, returnRutinaEjecutable) Then
                ' Se deja pasar
            Else
                campoCanExecuteAnterior = returnRutinaEjecutable
                ' Raised only from inside CanExecute, so listeners learn of a change only when
                ' someone calls it.
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return returnRutinaEjecutable

        End Function

        ''' <summary>Delega la lectura asíncrona en un thread del pool .Net y espera su resultado.</summary>
        Public Sub ExecuteTrabajo()

            Dim returnMetodoAsincrono As Threading.Tasks.Task(Of String) = Nothing

            ' LoadFileAsync starts on a pool thread, so its Await has no synchronization context
            ' to return to. Because of that, blocking below does not deadlock when this is called
            ' from the WPF UI thread.
            Dim accion As New Threading.Tasks.Task(Sub() returnMetodoAsincrono = LoadFileAsync(Me.ValorEntradaNombreFicheroFI, Me.Codificacion))
            accion.Start()
            ' Waits only until the lambda has obtained the task, not for the read. Result below
            ' blocks for the read itself.
            accion.Wait()

            ' Result blocks the caller and wraps any FileLoadException in an AggregateException.
            ' LoadFileAsync has already stored this same text.
            Me.ValorSalidaTextoLeidoDelFichero = returnMetodoAsincrono.Result

        End Sub

#End Region

#End Region


#Region "IDisposable Support"
        Private campoDisposedValue As Boolean ' To detect redundant calls

        ''' <summary>Devuelve la propiedad que indica si ha sido liberada la memoria mediante la interface <see cref="Dispose()" /></summary>
        ''' <remarks>Obtiene el estado del <see cref="campoDisposedValue" /></remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>Liberación de las propiedades propias de la clase</summary>
        ''' <param name="paramQuienMeLLama">Si es TRUE viene de un proceso de liberación normal. Si es FALSO, no</param>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Repeated calls, and calls with False, change nothing. Only the first Dispose(True)
            ' clears state.
            If Not campoDisposedValue Then
                If paramQuienMeLLama Then
                    campoDisposedValue = True
                    If Not Me.campoNombreFicheroFI Is Nothing Then
                        Me.campoNombreFicheroFI = Nothing
                    End If
                    ' After this Codificacion is Nothing, so CanExecute returns False and
                    ' LoadFile(FileInfo) throws.
                    If Not Me.Codificacion Is Nothing Then
                        Me.Codificacion = Nothing
                    End If
                    Me.ValorSalidaTextoLeidoDelFichero = Nothing

                End If

            End If
        End Sub

        ''' <summary>Libera la memoria de las variables y propiedades utilizadas en esta clase
        ''' Para liberar la memoria de los objetos y propiedades derivadas, pero no del propio
        ''' Deberíamos sobreescribir su propiedad en esta clase
        ''' </summary>
        ''' <remarks>Llama al método <see cref="Dispose(Boolean)" /></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Per Visual Basic, no vamos a tocar el siguiente código.
            ' paramQuienMeLLama To clean up managed resources
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
    End Class

End Namespace
