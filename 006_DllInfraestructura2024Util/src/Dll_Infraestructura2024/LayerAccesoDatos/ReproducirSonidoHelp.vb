Imports Dll_Infraestructura2024.Util
Imports System.IO
Imports System.Reflection
Imports System.Windows.Threading

Imports Dll_Infraestructura2024.Util.Ensamblado
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log

Namespace Global.Dll_Infraestructura2024.LayerAccesoDatos

    ''' <summary>
    ''' Clase que encapsula todo el sistema
    ''' de reproducir una canción para la ayuda
    ''' en la aplicación
    ''' </summary>
    Public Class ReproducirSonidoHelp
        Implements ICommandSencilla
        Implements IDisposable

#Region "Piezas sin implementar"


#End Region



#Region "Helpers privados"


#End Region

#Region "Helpers privados Compartidos"

        ''' <summary>
        ''' Clase auxiliar propia compartida (CON IMPLANTACION
        ''' EN ESTA CLASE para que pueda ser reutilizable
        ''' por cualquer otra clase que lo necesite
        ''' </summary>
        Private Shared Sub DoEventsLandavel()
            ' Dispatcher.CurrentDispatcher returns the dispatcher of the calling thread and
            ' creates one if that thread has none. When this runs inside the Task.Run body below,
            ' it works on the pool thread's dispatcher, not the UI one.
            Dim d = Dispatcher.CurrentDispatcher

            Dim action = DirectCast(
                Sub()

                End Sub,
                EmptyDelegate)


            ' Invoke blocks until the empty delegate runs. At Background priority, every queued
            ' item of higher priority on this dispatcher runs first, which is what makes the call
            ' yield.
            d.Invoke(DispatcherPriority.Background, action)

        End Sub

        Private Delegate Sub EmptyDelegate()


#End Region

#Region "Properties COMPARTIDAS"

#End Region

#Region "Properties locales SOLO PARA ESTA CLASE"

#End Region

#Region "Contructor"

#End Region

#Region "Creador de la clase a usar"

#End Region

#Region "Metodos Main de la clase"


        ''' <summary>
        ''' Indica si se puede ejecutar y esta listo para ejecutarse 
        ''' hoy por hoy en esta instancia del sistema
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            ' This always returns True, so the command is never disabled; the file is checked only
            ' when ExecuteTrabajo runs.
            Return True
        End Function

        ''' <summary>
        ''' Metodo que realmente viene a hacer el trabajo de la reproducción
        ''' del sonido y la ayuda de la aplicación
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

            ' Every failure is logged and swallowed here. The caller never gets an exception and
            ' cannot tell whether the sound played.
            Try

                Dim rutaRaiz As String
                Dim rutaAplicacion As String
                Dim rutaNombreficheroNombreMasExtension As String
                Dim fichero As FileInfo

                'Averigüo la ruta en la arquitectura de mi aplicación
                Using yoGeneradorRuta = New GeneradorRutaFichero2024
                    'Rescato en la propiedad [rutaCompleta] la ruta preparada en el
                    'fabricador de rutas y le paso como parámetro el tipo de salida
                    'que quiero en este caso es la carpeta del ejecutable (la raiz)
                    rutaRaiz = yoGeneradorRuta.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable)
                End Using

                'Completo la ruta de salida hasta la carpeta que contiene la imagen
                rutaAplicacion = Path.Combine(rutaRaiz, "01_AccesoDatos_Layer\01_10_Help\") 'imgRutaHermana
                'Añado el nombre del fichero y la extensión
                rutaNombreficheroNombreMasExtension = Path.Combine(rutaAplicacion, "Help_BeatlesTruncada.wav")
                'La cargo en el objeto de trabajo [miFicheroSonidoHelp]
                fichero = New FileInfo(rutaNombreficheroNombreMasExtension)

                ' A missing file is not an error for the caller: nothing plays and only a log
                ' entry is written.
                If fichero.Exists Then

                    'Reproduzco el sonido
                    'el problema que tenia es que el sonido era muy alto
                    'el siguiente proceso lo hace
                    Threading.Tasks.Task.Run(Sub()

                                 ' Task.Run is not awaited, so ExecuteTrabajo returns before the
                                 ' sound ends. An exception thrown inside the task never reaches
                                 ' the Catch below. The player is disposed only after HaTerminado
                                 ' turns True.
                                 Using reproductorMiniTest = New UtilMediaPlayer(fichero)
                                     'Se lo paso a la clase que se encarga
                                     'de la misión
                                     reproductorMiniTest.NombreCompletoFicheroFI = fichero
                                     reproductorMiniTest.Play()

                                     ' The loop ends only when HaTerminado turns True, and each
                                     ' pass yields through DoEventsLandavel.
                                     Do
                                         DoEventsLandavel()
                                     Loop While Not reproductorMiniTest.HaTerminado

                                 End Using
                             End Sub).ContinueWith(Sub(t)
                                                       Using miLog As New LogAplicacion2020(GetType(ReproducirSonidoHelp).Module.Name)
                                                           miLog.WriteEntryError(t.Exception.ToString())
                                                       End Using
                                                   End Sub, System.Threading.Tasks.TaskContinuationOptions.OnlyOnFaulted)
                Else


                    'Tengo un problema, ese fichero no existe
                    'Tratado en la aplicación como ejemplo puede
                    'ser como sigue
                    '
                    'Preparo el mensaje
                    Dim sError As String

                    Using writer = New StringWriter()
                        writer.WriteLine("PROBLEMA")
                        ' This file name is written by hand and must match the one combined into
                        ' the path above, or the log will name a different file.
                        writer.WriteLine("no he encontrado el fichero [{0}]", "Help_BeatlesTruncada.wav")
                        writer.WriteLine("[{0}]", fichero.FullName)
                        writer.WriteLine("El sonido no se toca y no se genera ningún error")
                        writer.WriteLine("/Eof")

                        writer.Flush()
                        sError = writer.ToString()
                    End Using

                    'Hago lo que tenga que hacer con el mensaje
                    Using miLog As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                        miLog.WriteEntryError(sError)
                    End Using

                End If


            Catch ex As Exception

                Dim sError As String

                Using writer = New StringWriter()

                    writer.WriteLine()
                    writer.WriteLine("----")
                    ' "Fecha local " is 12 characters, and {0,-16} pads it with 4 spaces so the
                    ' brackets line up. The "F" pattern uses the current culture, so the date text
                    ' depends on the user's locale.
                    writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                    ' Inside the Catch, GetCurrentMethod still describes ExecuteTrabajo, so the
                    ' line reads module > ReproducirSonidoHelp > ExecuteTrabajo.
                    writer.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                    writer.WriteLine("----")
                    writer.WriteLine("Ha habido algún problema al tocar la música Help")
                    writer.WriteLine("El sonido no se toca y no se genera ningún error")
                    writer.WriteLine("----")
                    writer.WriteLine("Datos del error")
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

                    sError = writer.ToString()

                End Using

                'Hago lo que tenga que hacer con el mensaje
                Using miLog As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                    miLog.WriteEntryError(sError)
                End Using

            End Try


        End Sub


#Region "Parte Dispose"

        ''' <summary>
        ''' Codificado para poder ser testeado SIN CAUSAR UNA
        ''' EXCEPCION en el caso de que se pase el FLAG
        ''' para hacer un DISPOSE duplicado
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Private campoDisposedValue As Boolean         ' Creado para detectar  llamadas redundantes

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' No resources are held and Dispose only sets the flag, so calling it twice is
            ' harmless.
            Me.campoDisposedValue = True
        End Sub


        ' Visual Basic agrega este código para implementar correctamente el patrón Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Ponga el código de limpieza en Dispose (paramQuienMeLLama As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#Region "Metodos Main de la clase completos"

#End Region


#End Region

#Region "Metodos Main de una mini implementacion de ICommandSencilla"


#Region "MEMBERS MINI ATRIBUTOS DE ICommandSencilla"

        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

#End Region

#End Region

#Region "Metodos DELEGADOS de ICommandSencilla"

#End Region

#Region "Metodos Main de IDataErrorInfo"

#End Region

#Region "Metodos AUXILIARES de la clase"

#End Region

#Region "Metodos FACTORIA DE MENSAJES"

#End Region


    End Class

End Namespace
