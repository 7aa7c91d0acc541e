Imports System.IO

Namespace IO.Soap

    ''' <summary>
    ''' GALVAREL - Command Query separation / MEtohd Extension
    ''' </summary>
    Public Class SerializaSoap2024GALVAREL
        Implements IDisposable

#Region " Variables de Trabajo o de Contexto "

        ''' <summary>
        ''' Backing field. As in the JSON class, the property stores and returns its own FileInfo
        ''' copies, never the caller's instance.
        ''' </summary>
        Private campoNombreFicheroFI As FileInfo
        Public Property NombreFicheroFI As FileInfo
            Set(value As FileInfo)
                If value Is Nothing Then
                    campoNombreFicheroFI = Nothing
                Else
                    If campoNombreFicheroFI Is Nothing Then
                        campoNombreFicheroFI = New FileInfo(value.FullName)
                    Else
                        ' Ordinal comparison: paths that differ only in letter case replace the
                        ' stored file.
                        If Not String.Equals(campoNombreFicheroFI.FullName, value.FullName) Then
                            campoNombreFicheroFI = New FileInfo(value.FullName)
                        End If
                    End If
                End If
            End Set
            Get
                If campoNombreFicheroFI Is Nothing Then
                    Return Nothing
                Else : Return New FileInfo(campoNombreFicheroFI.FullName)
                End If
            End Get
        End Property

        ''' <summary>
        ''' The getter returns String.Empty when no file is set. The setter can only be used inside
        ''' the assembly or by derived classes.
        ''' </summary>
        Public Property NombreCompletoFicheroString As String
            Get
                If NombreFicheroFI Is Nothing Then
                    Return String.Empty
                Else : Return NombreFicheroFI.FullName
                End If

            End Get
            Protected Friend Set(value As String)

                ' Null, empty or whitespace input is ignored and the current file is kept, not
                ' cleared.
                If String.IsNullOrWhiteSpace(value) Then
                    Exit Property
                End If
                ' A path that FileInfo rejects is rethrown as a plain Exception. Its message
                ' includes the rejected value, and the original exception is kept as
                ' InnerException.
                Try
                    NombreFicheroFI = New FileInfo(value)
                Catch ex As Exception
                    Dim MessageError As String
                    Using miSW As StringWriter = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                        miSW.WriteLine("ArgumentException")
                        miSW.WriteLine("El nombre de fichero no tiene un formato correcto")
                        miSW.WriteLine(ex.Message)
                        miSW.WriteLine("Nombre completo del fichero:")
                        miSW.WriteLine(" [{0}] ", value)
                        miSW.Flush()
                        MessageError = miSW.ToString
                    End Using
                    Throw New Exception(MessageError, ex)
                End Try

            End Set
        End Property

        Public Property ValorEntradaObjetoQueSeSerializa As Object

#End Region

#Region "Constructor y similares"
        ''' <summary>
        ''' Constructor general de la clase
        ''' Inicializar valores por defecto
        ''' </summary>
        Public Sub New()
            'Inicializar en el formato de serializacion
            NombreFicheroFI = Nothing
            ValorEntradaObjetoQueSeSerializa = Nothing
        End Sub

        ''' <summary>
        ''' Constructor para DI e instanciación masiva
        ''' </summary>
        Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo,
                       ByVal paramObjetoQueSeSerializa As Object)
            Me.New()
            NombreFicheroFI = paramNombreFicheroFileInfo
            ValorEntradaObjetoQueSeSerializa = paramObjetoQueSeSerializa
        End Sub

#End Region

#Region "GALVAREL Metodos Automaticos"
        ''' <summary>
        ''' Método Auto generador de la clase
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As SerializaSoap2024GALVAREL
            Return New SerializaSoap2024GALVAREL
        End Function

        ''' <summary>
        ''' Serializar el objeto al fichero
        ''' Excepcion Standar: SerializaJson2024Exception
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo"></param>
        ''' <param name="paramObjetoQueSeSerializa"></param>
        Public Sub SaveFileSoap(ByVal paramNombreFicheroFileInfo As FileInfo,
                       ByVal paramObjetoQueSeSerializa As Object)

            ' Only creates the directory and the file. Nothing of the object is written, and an
            ' existing file is truncated to zero length by FileMode.Create.
            Try
                'Control de los valores de los parámetros de entrada
                If paramNombreFicheroFileInfo Is Nothing Then Throw New ArgumentNullException(NameOf(paramNombreFicheroFileInfo), "[Control parámetros] El valor del fichero donde se graban los datos tiene un valor NULL ")
                If paramObjetoQueSeSerializa Is Nothing Then Throw New ArgumentNullException(NameOf(paramObjetoQueSeSerializa), "[Control parámetros] El objeto que se serializa tiene un valor NULL")

                'Crea la estructura de directorios donde se va a grabar.
                Dim mipath As String
                mipath = paramNombreFicheroFileInfo.DirectoryName
                ' CreateDirectory creates every missing level of the path.
                If Not System.IO.Directory.Exists(mipath) Then
                    System.IO.Directory.CreateDirectory(mipath)
                End If

                'Crea el fichero y lo cierra
                Using miFS As System.IO.FileStream =
                    New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, FileMode.Create)

                End Using

                ' Stored only after the file was created. On failure the previous values remain.
                NombreFicheroFI = paramNombreFicheroFileInfo
                ValorEntradaObjetoQueSeSerializa = paramObjetoQueSeSerializa
            Catch ex As Exception
                ' Reuses the JSON exception with the Serializacion kind, so the report describes a
                ' JSON error. The options and the JSON text are passed as Nothing and show as
                ' NULL. The type comes from the parameter, while the object comes from the
                ' property.
                Dim miEx As Json.SerializaJson2024Exception
                miEx = New Json.SerializaJson2024Exception(Json.SerializaJson2024Exception.TipoExceptionE.Serializacion,
                                          paramNombreFicheroFileInfo, ValorEntradaObjetoQueSeSerializa,
                                          If(paramObjetoQueSeSerializa Is Nothing, Nothing, paramObjetoQueSeSerializa.GetType()),
                                          Nothing, Nothing,
                                          "Error no previsto", ex)
                Using miLog As Log.LogAplicacion2020 = New Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    miLog.WriteEntryError(miEx.Message, "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_10_Util_IO\Json\Borrables\SerializaSoap2024GALVAREL.vb")
                End Using
                Throw miEx
            End Try
        End Sub

#Region "Miembros tipo ICommand"
        Public Event CanExecuteChanged As System.EventHandler

        Private campoCanExecuteAnterior As Boolean =
            True

        ''' <summary>
        ''' True only when the file and the object are set. The event is raised only when the result
        ''' changes from the previous call, and the first reference value is True.
        ''' </summary>
        Public Function CanExecute() As Boolean
            Dim ValorCanExecute As Boolean =
            True

            If NombreFicheroFI Is Nothing OrElse
               ValorEntradaObjetoQueSeSerializa Is Nothing Then
                ValorCanExecute = False
            End If

            'Controlar si ha habido un cambio en la selección
            If False = Object.Equals(campoCanExecuteAnterior, ValorCanExecute) Then
                'Cambio la propiedad anterior con el valor actual de maximo
                campoCanExecuteAnterior = ValorCanExecute
                'Lanzar el evento
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If
            Return ValorCanExecute
        End Function

        Public Sub ExecuteTrabajo()
            ' Blocks the calling thread until SaveFileSoap ends. A failure arrives as
            ' AggregateException wrapping the SerializaJson2024Exception.
            Dim comand As Threading.Tasks.Task = New Threading.Tasks.Task(Sub() Me.SaveFileSoap(NombreFicheroFI, ValorEntradaObjetoQueSeSerializa))
            comand.Start()
            comand.Wait()
        End Sub

#End Region

#End Region

#Region "IDisposable Support"

        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' A second Dispose does nothing. After Dispose the file and the object are Nothing, so
            ' CanExecute returns False.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' Libera los recursos administrados llamados en la sección Finalize() de otros objetos.
                    Me.campoDisposedValue = True

                    If campoNombreFicheroFI IsNot Nothing Then
                        campoNombreFicheroFI = Nothing
                    End If

                    If ValorEntradaObjetoQueSeSerializa IsNot Nothing Then
                        ValorEntradaObjetoQueSeSerializa = Nothing
                    End If

                Else
                End If
            End If
        End Sub


        ' Visual Basic agrega este código para implementar correctamente el modelo disposable.
        '
        ' No agregue este código a ningún otro sitio si cambia ahora.
        ' No ponga código en Sub Dispose(disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Ponga el código de limpieza en Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
