#Region "Imports"


Imports System.IO
Imports Dll_Infraestructura2024.Util.NomFic


#End Region

Namespace Log
    ''' <summary>
    ''' This class keeps lines in memory and writes them to the file in batches. It writes when more
    ''' than nine lines are pending, when Flush is called, or when Close is called.
    ''' </summary>
    Public Class LogAplicacion2020
        Inherits LogSencillo2020

        ''' <summary>
        ''' Almacena las líneas que se van recibiendo pendientes de escritura o donde ni siquiera EL FicheroInfoDeAplicacion está creado.
        ''' Las hace esperar que se produzca su primera escritura real, o que el objeto padre lance la escritura o que toquen la campana de Gauss 
        ''' </summary>
        ''' <remarks>
        ''' Por el hecho de ser un List, el recurso está reservado automáticamente antes del primer INSERT
        ''' </remarks>
        Private ReadOnly campoAlmacenLineasPendientesEscribir As List(Of LineaLog2020)

        ''' <summary>
        ''' This name is used as the extension when only a file name is given, and it is also passed
        ''' into the exception raised by a failed batch write.
        ''' </summary>
        Protected Const EXTENSION_POR_DEFECTO As String = "AppLandavelLog"


        ''' <summary>
        ''' Meto un límite para que si los comentarios son muy verbosos el log se vuelca en fichero
        ''' y no usa muchos recurso.
        ''' </summary>
        ''' <remarks>100 Kb pueden contener unas 500 lineas de Log </remarks>
        Private Const TAMAÑO_MAXIMO_EN_BYTES As Integer = 102400
        ''' <summary>
        ''' This flag is Shared, so the header is written at most once per process, across all
        ''' instances and all file names. It is written only when the file did not exist before
        ''' opening. A second new file in the same process, including one started after a backup,
        ''' gets no header.
        ''' </summary>
        Private Shared campoCabecerasEscritas As Boolean = False

        ''' <summary>
        ''' Instancia de acceso únic
        ''' A los datos de configuración que serán reescritos en el LOG
        ''' al ser esta creada.+,
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Nombre del fichero propuesto el directorio donde escribirlo
        '''<example>Escribir el nombre del fichero básico de errores generado sin añadir la extensión 
        '''No se preocupe, que LogPorDefecto lo creará con la extensión .err o la que se le indique en su correspondiente 
        '''parámetro al constructor correspondiente
        ''' <code>
        ''' Dim nombreF As New System.IO.FileInfo("E:\D\Mis documentos\VBNET\PruebasDeLog\PruebasDeLog\bin\Debug\Depuracion")
        ''' Using logDll As New LogPorDefecto2020(paramNombreFicheroFileInfo:=nombreF)
        '''     logDll.WriteEntry(paramEntryType:=MyEventLogEntryType.Information,
        '''                 paramLocalizacionDelEvento:="LocalizaciónDelEvento",
        '''                 paramTextoDelEvento:="TextoDelEvento")
        '''
        ''' End Using
        ''' </code>
        ''' Bien: "Depuracion.err"
        ''' </example>
        ''' </param>
        Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)

            MyBase.New(paramNombreFicheroFileInfo)
            campoAlmacenLineasPendientesEscribir = New List(Of LineaLog2020)
        End Sub

        ''' <summary>
        ''' Instancia de acceso único, donde solo es necesario 
        ''' indicar el nombre del fichero para que lo cree con la 
        ''' extensión por defecto.
        ''' A los datos de configuración que serán reescritos en el LOG
        ''' al ser esta creada.+,
        ''' </summary>
        ''' <param name="paramNombreFicheroSinExtension">Nombre del fichero LOG que será COMPARTIDO
        '''<example>Escribir el nombre del fichero básico de errores generado sin añadir la extensión 
        ''' <code>
        ''' Using logDll As New LogPorDefecto2020(paramNombreFicheroSinExtension:="Depuracion")
        '''     logDll.WriteEntry(paramEntryType:=MyEventLogEntryType.Information,
        '''                 paramLocalizacionDelEvento:="LocalizaciónDelEvento",
        '''                 paramTextoDelEvento:="TextoDelEvento")
        ''' End Using
        ''' </code>
        ''' Bien: "Depuracion"
        ''' </example>
        ''' </param>
        Public Sub New(paramNombreFicheroSinExtension As String)
            Me.New(paramNombreFicheroSinExtension, EXTENSION_POR_DEFECTO)

        End Sub

        ''' <summary>
        ''' Instancia de acceso único, donde solo es necesario 
        ''' indicar el nombre del fichero para que lo cree con la 
        ''' extensión indicada en el parámetro.
        ''' El parámetro ParamExtensionConPunto podrá contener las 
        '''  destinadas para la Rapidez de escritura [InmediatoYFlushDespues]
        ''' A los datos de configuración que serán reescritos en el LOG
        ''' al ser esta creada.+,
        ''' </summary>
        ''' <param name="paramNombreFicheroSinExtension">Nombre del fichero LOG que será COMPARTIDO
        '''<example>Escribir el nombre del fichero básico de errores generado sin añadir la extensión 
        ''' <code>
        ''' Using logDll As New LogPorDefecto2020(paramNombreFicheroSinExtension:="Depuracion")
        '''     logDll.WriteEntry(paramEntryType:=MyEventLogEntryType.Information,
        '''                 paramLocalizacionDelEvento:="LocalizaciónDelEvento",
        '''                 paramTextoDelEvento:="TextoDelEvento")
        ''' End Using
        ''' </code>
        ''' Bien: "Depuracion"
        ''' </example>
        ''' </param>
        ''' <param name="paramExtensionConPunto">
        ''' Si la extensión es diferente a las que NO TIENEN PUNTO
        ''' </param>
        Public Sub New(paramNombreFicheroSinExtension As String, paramExtensionConPunto As String)
            MyBase.New(paramNombreFicheroSinExtension, paramExtensionConPunto)
            campoAlmacenLineasPendientesEscribir = New List(Of LineaLog2020)
        End Sub


        ''' <summary>
        ''' Si el fichero LOG, ha sobrepasado la barrera de un cierto tamaño.
        ''' Crea un CopiaSeguridad del LOG de errores, teniendo en cuentas las 
        ''' mismas posibles, si las hubiera, que existen en el ficheroInfo de Errores
        ''' </summary>
        Protected Overrides Sub HacerCopiaSeguridad()

            ' FileInfo keeps Exists and Length from its first query. Refresh makes the size check
            ' see what is on disk now.
            Me.NombreDeFicheroLogUsadoFI.Refresh()

            If Me.NombreDeFicheroLogUsadoFI.Exists = False Then
                Exit Sub
            End If

            If Me.NombreDeFicheroLogUsadoFI.Length > TAMAÑO_MAXIMO_EN_BYTES Then
                MyBase.HacerCopiaSeguridad()
                ' The file has just been handled by the base class, so the cached state is read
                ' again before the next Exists check in Open.
                Me.NombreDeFicheroLogUsadoFI.Refresh()
            End If
        End Sub

        Friend Overrides Sub Open()
            ' The previous writer is closed before a new one is opened on the same path, so this
            ' object never holds two handles to the file.
            If campoObjEscritor IsNot Nothing Then
                campoObjEscritor.Flush()
                campoObjEscritor.Close()
            End If

            If System.IO.Directory.Exists(Me.NombreDeFicheroLogUsadoFI.Directory.FullName) = False Then
                System.IO.Directory.CreateDirectory(Me.NombreDeFicheroLogUsadoFI.Directory.FullName)
            End If

            ' Exists must be read before the StreamWriter is created, because creating the writer
            ' makes the file. The second argument, True, makes the writer append instead of
            ' overwriting.
            Dim ficheroExisteAntes As Boolean = Me.NombreDeFicheroLogUsadoFI.Exists
            campoObjEscritor = New StreamWriter(Me.NombreDeFicheroLogUsadoFI.FullName, True)

            If ficheroExisteAntes = True Then
            Else
                If campoCabecerasEscritas = False Then
                    Using lineaVacia As New LineaLog2020()
                        campoObjEscritor.WriteLine(lineaVacia.WriteCabeceras)
                    End Using
                    campoCabecerasEscritas = True
                End If
            End If
        End Sub


        ''' <summary>
        ''' Cierra la apertura del fichero LOG.
        ''' A diferencia de un LogPorDefecto normal, el hecho de cerrar 
        ''' provoca que si hay pendientes de escribir En el Fichero,
        ''' se escriban. Y se cierre todo
        ''' El siguiente uso del Código vaciará el almacen de pendientes
        ''' de escritura
        ''' [Using logDll As New LogPorDefecto2020(paramNombreFicheroSinExtension:="Depuracion")]
        ''' </summary>
        ''' <remarks>No es necesario su uso ya que lo gestiona el interno</remarks>
        Public Overrides Sub Close()

            ' Pending lines are written before the writer is closed, so closing never loses
            ' buffered lines.
            If campoAlmacenLineasPendientesEscribir IsNot Nothing Then
                If campoAlmacenLineasPendientesEscribir.Count > 0 Then
                    Me.EscibeTodoElAlmacen()
                End If
            End If

            'Los Flush y Close pertenecen al Padre
            If campoObjEscritor IsNot Nothing Then
                ' Setting the field to Nothing lets the next Open skip flushing and closing a
                ' writer that is already disposed.
                campoObjEscritor.Flush()
                campoObjEscritor.Close()
                campoObjEscritor.Dispose()
                campoObjEscritor = Nothing
            End If

        End Sub


        ''' <summary>
        ''' Limpia el Almacen y vacía su contenido en el LOG de la aplicación
        ''' </summary>
        Private Sub EscibeTodoElAlmacen()

            If campoAlmacenLineasPendientesEscribir IsNot Nothing Then
                If campoAlmacenLineasPendientesEscribir.Count > 0 Then

                    ' If anything fails, Clear is never reached, so the lines stay buffered and
                    ' will be tried again on the next flush. The failure comes back wrapped in a
                    ' LogSencillo2020Exception, with the original exception as the inner
                    ' exception.
                    Try
                        'Todos los WriteLine del Padre
                        Me.Open()
                        ' Each line's text is followed by the newline added by WriteLine. A
                        ' multi-line entry becomes several file lines, all written as one block.
                        For Each unaLinea In campoAlmacenLineasPendientesEscribir
                            campoObjEscritor.WriteLine(unaLinea.WriteLineaLog())
                        Next

                        ' The buffer must be cleared before Me.Close. Close writes out the buffer
                        ' again when it is not empty, so clearing first stops the nested call from
                        ' writing the same lines twice.
                        campoAlmacenLineasPendientesEscribir.Clear()
                        'Los Flush y Close pertenecen al Padre
                        Me.Close()

                    Catch ex As Exception

                        ' The writer opened above is released here, so a failed write does not keep
                        ' the file handle open.
                        If campoObjEscritor IsNot Nothing Then
                            Try
                                campoObjEscritor.Dispose()
                            Catch
                            End Try
                            campoObjEscritor = Nothing
                        End If

                        Dim textoDelError As String
                        Using sw As New StringWriter
                            sw.WriteLine("Función EscibeTodoElAlmacen(")
                            sw.WriteLine("{0,-30} - [{1}] ",
                                         "TAMAÑO_MAXIMO_EN_BYTES   ",
                                         TAMAÑO_MAXIMO_EN_BYTES)

                            If campoAlmacenLineasPendientesEscribir Is Nothing Then
                                sw.WriteLine("{0,-30} - [{1}] ",
                                             "Almacén lineas pendientes escribir El Objeto   ",
                                             " TIENE UN VALOR null")
                            Else
                                sw.WriteLine("{0,-30} - [{1}] ",
                                             "Almacén lineas pendientes escribir Contador: ",
                                             campoAlmacenLineasPendientesEscribir.Count)
                            End If
                            sw.WriteLine("---")
                            sw.WriteLine("Escribe las lineas pendientes de escribir en el LOG de la aplicación")
                            sw.WriteLine("Error indeterminado del tipo del tipo [System.Exception]")
                            sw.Flush()
                            textoDelError = sw.ToString
                        End Using

                        Throw New LogSencillo2020Exception(Me.NombreDeFicheroLogUsadoFI,
                                                           Nothing,
                                                           False,
                                                           EXTENSION_POR_DEFECTO,
                                                           Nothing,
                                                           textoDelError,
                                                           ex)
                    End Try
                End If
            End If

        End Sub

        ''' <summary>
        ''' Vacia el Almacen de líneas pendientes de escribir, en el LOGDll.
        ''' El LogDll , mntiene unas líneas almacenadas desde que se abre
        ''' y se va creando dicho Log.
        ''' Esta función se usa cuando se detecta una práctica anómala previa al 
        ''' cierre de la aplicación para no perder líneas de LOG, en caso de cierre 
        ''' más o menos inesperado de cualquier índole
        ''' </summary>
        Public Sub Flush()
            ' This writes the buffer to the file straight away, whatever its size. With an empty
            ' buffer it does nothing.
            Me.EscibeTodoElAlmacen()
        End Sub
        ''' <summary>
        ''' Escribe una Linea en el almacen para luego ser vaciado por una necesidad
        ''' de poco rendimiento inminente detectada, o al alcanzar un valor de líneas, 
        ''' que hacen necesario vaciarlo.
        ''' </summary>
        ''' <param name="paramLineaLog">Línea que se añade al almacen</param>
        Public Overrides Sub WriteEntry(ByVal paramLineaLog As LineaLog2020)
            ' A Nothing line is ignored rather than added to the buffer.
            If paramLineaLog Is Nothing Then
                Exit Sub
            End If
            campoAlmacenLineasPendientesEscribir.Add(paramLineaLog)

            With campoAlmacenLineasPendientesEscribir
                ' The tenth buffered line triggers the write, so at most nine lines wait in memory
                ' between writes.
                If .Count > 9 Then
                    Me.EscibeTodoElAlmacen()
                End If
            End With
        End Sub

        ''' <summary>
        ''' Escribe una Linea en el almacen para luego ser vaciado por una necesidad
        ''' de poco rendimiento inminente detectada, o al alcanzar un valor de líneas.
        ''' Hasta que se implemente y funcione perfectamente 
        ''' </summary>
        ''' <param name="paramLineaLog">Línea que se añade al almacen</param>
        Private Sub WriteEntryAsyncrono(paramLineaLog As LineaLog2020)
            Throw New NotImplementedException("No esta implementada")
        End Sub
    End Class
End Namespace
