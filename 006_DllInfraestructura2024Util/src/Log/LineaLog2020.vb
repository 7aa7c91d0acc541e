#Region "Imports"


Imports System.Globalization
Imports System.IO



#End Region

Namespace Log
    ''' <summary>
    ''' <para>Añado el IsDisposable para poder controlar que se liberan los recursos bien
    ''' si esta clase es usada a modo de compartición.
    ''' Cuando escribo en el LogAplicacion2020 una Linea2020 esta se duplica.</para>
    ''' Ver mas en 'LibroDposableFinalizable.pdf' capitulo 10
    ''' </summary>
    Public Class LineaLog2020
        Implements IDisposable

        ''' <summary>
        ''' Fecha que se registra en el LOG de la aplicación al momento de crearse.
        ''' Si se crea nuevamente en otro momento se cambiará la fecha.
        ''' </summary>
        Private Property Hora As String
        ''' <summary>
        ''' Descripción del tipo de evento. Por defecto MyEventLogEntryType.Information
        ''' </summary>
        Public Property EntryType As MyEventLogEntryType
        ''' <summary>
        ''' Como por defecto se crean datos String vacíos, aunque existan en la aplicación valores Nulos
        ''' La cuestión de los valores por defecto está en discusión.
        ''' Los usuarios de este proyecto pueden estar divididos en los que estén en favor de datos vacíos
        ''' y aquellos que estén a favor de que los datos se rellenen cuando estos no existen.
        ''' Cuestión de usos y costumbres, que puede discutirse en los foros provocando guerras sin fin.
        ''' Esto no es más que una sugerencia, únicamente eso.
        ''' Cuando en esta clase se crean nuevas lineas de Log, estas se preparan para su
        ''' Localización para que se sepa de donde provienen.
        ''' </summary>
        Public Property LocalizacionDelEvento As String
        ''' <summary>
        ''' Si se dan casos persistentes de fallos, quienes mantienen esta aplicación pueden tener 
        ''' en cuenta que disponen de una lista con los casos para ir resolviéndolos.
        ''' Siempre en actualización.
        ''' Solo en aplicaciones de escritorio. Otras aplicaciones pueden no disponer de este recurso de
        ''' pantalla.
        ''' </summary>
        Public Property TextoDelEvento As String


        ''' <summary>
        ''' Constructor por defecto que siempre incluye la hora y
        ''' prepara la Entry  Type
        ''' </summary>
        Public Sub New()
            ' The timestamp is fixed in UTC when the object is built, not when the line is
            ' written, so a line buffered for a while keeps its creation time. The pattern
            ' yyyy-MM-dd T HH:mm:ssZ is 22 characters long, which matches TamañoCadenaHora.
            Dim ahora As DateTime = DateTime.UtcNow
            Me.Hora = String.Format(CultureInfo.CurrentCulture,
                                    "{0,4:0000}-{1,2:00}-{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}Z",
                                     ahora.Year,
                                     ahora.Month,
                                     ahora.Day,
                                     ahora.Hour,
                                     ahora.Minute,
                                     ahora.Second)


            ' These defaults keep the fields non-null, so WriteLineaLog can call Split on the
            ' text. A constructor that receives Nothing as the text is written as 'Sin descripción'.
            Me.EntryType = MyEventLogEntryType.Information
            Me.LocalizacionDelEvento = String.Empty
            Me.TextoDelEvento = String.Empty
        End Sub

        ''' <summary>
        ''' This is just another way to call the parameterless constructor. The line gets a
        ''' timestamp, type Information, and empty location and text.
        ''' </summary>
        Public Shared Function CreateNew() As LineaLog2020
            Return New LineaLog2020()
        End Function

        ''' <summary>
        ''' Constructor personalizado para poder inicializar 
        ''' EntryTyp y Descripcion
        ''' </summary>
        ''' <param name="paramEntryType">EntryType personalizado</param>
        ''' <param name="paramLocalizacionDelEvento">Indica donde pasa el error, y quien </param>
        ''' <param name="paramTextoDelEvento">Descripción del error</param>
        Public Sub New(ByVal paramEntryType As MyEventLogEntryType, ByVal paramLocalizacionDelEvento As String, paramTextoDelEvento As String)
            ' The parameterless constructor must run first so the timestamp and defaults are set.
            ' The values passed in then overwrite them. A Nothing location is allowed, because
            ' every use of it goes through IsNullOrWhiteSpace.
            Me.New()
            EntryType = paramEntryType
            LocalizacionDelEvento = paramLocalizacionDelEvento
            TextoDelEvento = paramTextoDelEvento
        End Sub

        ''' <summary>
        ''' Constructor personalizado para poder inicializar 
        ''' EntryTyp y Descripcion
        ''' </summary>
        ''' <param name="paramEntryType">EntryType personalizado</param>
        ''' <param name="paramTextoDelEvento">Descripcion del error</param>
        Public Sub New(ByVal paramEntryType As MyEventLogEntryType, paramTextoDelEvento As String)
            ' The location keeps its empty default, so WriteLineaLog leaves out the location
            ' column for lines built this way.
            Me.New()
            Me.EntryType = paramEntryType
            Me.TextoDelEvento = paramTextoDelEvento
        End Sub

        ''' <summary>
        ''' Constructor personalizado para 
        ''' EntryTyp = [MyEventLogEntryType.Information]
        ''' y una indicación de la clase previamente asignada
        ''' </summary>
        ''' <param name="paramTextoDelEvento">Descripcion del error</param>
        Public Sub New(paramTextoDelEvento As String)
            ' Only the text changes. The type stays Information and the location stays empty.
            Me.New()
            Me.TextoDelEvento = paramTextoDelEvento
        End Sub


        ''' <summary>
        ''' These are column widths in characters. Values longer than a width are not cut, so a long
        ''' value pushes the following columns to the right.
        ''' </summary>
        Private ReadOnly Property TamañoCadenaHora As Integer = 22
        Private ReadOnly Property TamañoCadenaEntryType As Integer = 12
        Private ReadOnly Property TamañoCadenaLocalizacionDelEvento As Integer = 40
        Private ReadOnly Property TamañoCadenaTextoDelEvento As Integer = 60

        ''' <summary>
        ''' Property initializers run in declaration order, so the widths above are already set when
        ''' these format strings are built. For example, this one becomes "| {0,-22}". Moving these
        ''' above the widths would build them with width 0.
        ''' </summary>
        Private ReadOnly Property CadenaFormatoHora As String =
                  "| {0,-" & TamañoCadenaHora & "}"

        Private ReadOnly Property CadenaFormatoEntryType As String =
                  " | {0,-" & TamañoCadenaEntryType & "}"

        Private ReadOnly Property CadenaFormatoLocalizacionDelEvento As String =
                  " | {0,-" & TamañoCadenaLocalizacionDelEvento & "}"

        Private ReadOnly Property CadenaFormatoTextoDelEvento As String =
                  " | {0,-" & TamañoCadenaTextoDelEvento & "}"


        ''' <summary>
        ''' This builds three text lines: a top border, a title row and a separator. The header has
        ''' columns only for time, type and text, and no location column. The last line ends without
        ''' a newline, so the caller's WriteLine ends it.
        ''' </summary>
        Public Function WriteCabeceras() As String

            Using sw = New StringWriter(CultureInfo.CurrentCulture)
                sw.Write("┌")
                ' The dash run is width + 2 characters (24 here). It covers the padded cell plus
                ' the "| " around it, so the padding inside the format has no effect.
                sw.Write("{0,-" & TamañoCadenaHora & "}", New String("─"c, TamañoCadenaHora + 2))
                sw.Write("┬")
                sw.Write("{0,-" & TamañoCadenaEntryType & "}", New String("─"c, TamañoCadenaEntryType + 2))
                sw.Write("┬")
                sw.Write("{0,-" & TamañoCadenaTextoDelEvento & "}", New String("─"c, TamañoCadenaTextoDelEvento + 1))
                sw.Write("┐")
                sw.WriteLine("")
                sw.Write(CadenaFormatoHora, " Fecha y hora ")
                sw.Write(CadenaFormatoEntryType, " Evento ")
                sw.Write(CadenaFormatoTextoDelEvento, " Descripción ")
                sw.Write("|")
                sw.WriteLine("")
                sw.Write("├")
                sw.Write("{0,-" & TamañoCadenaHora & "}", New String("─"c, TamañoCadenaHora + 2))
                sw.Write("┼")
                sw.Write("{0,-" & TamañoCadenaEntryType & "}", New String("─"c, TamañoCadenaEntryType + 2))
                sw.Write("┼")
                sw.Write("{0,-" & TamañoCadenaTextoDelEvento & "}", New String("─"c, TamañoCadenaTextoDelEvento + 1))
                sw.Write("┘")
                sw.Write("")
                sw.Flush()

                Return sw.ToString()
            End Using
        End Function

        ''' <summary>
        ''' Escribe una línea o varias líneas en el LOG
        ''' </summary>
        ''' <returns>
        ''' Una cadena preparada para su escritura
        ''' </returns>
        Public Function WriteLineaLog() As String

            ' Descripción del Error
            Dim lineasParaElFicheroString() As String = {Environment.NewLine}
            ' The text is split only on Environment.NewLine, and empty pieces are dropped. For
            ' example, "a" + NewLine + NewLine + "b" gives 2 pieces. Text that uses a bare
            ' line-feed stays as one piece.
            Dim lineasDelErrorString As String() = If(Me.TextoDelEvento, String.Empty).Split(lineasParaElFicheroString, System.StringSplitOptions.RemoveEmptyEntries)
            Dim contadorLineas As Integer = lineasDelErrorString.Length

            ' Empty or whitespace text is replaced and counted as exactly one line. This means an
            ' empty text, which splits into zero pieces, goes to the single-line branch. Note that
            ' this changes TextoDelEvento on the object itself.
            If String.IsNullOrWhiteSpace(Me.TextoDelEvento) Then
                Me.TextoDelEvento = "Sin descripción"
                contadorLineas = 1
            End If

            Dim cadenaParaEscribirEnElFicheroString As String = String.Empty

            Select Case contadorLineas

                Case Is = 0
                    ' No debe llegar a este punto.
                    ' La descripción del error, NO DEBE SER NULL en ningún caso.
                    Dim textoDelError As String
                    Using sw = New StringWriter
                        sw.WriteLine("Función WriteLineaLog(")
                        sw.WriteLine("{0-30] - [{1}] ", "contadorLineas   ", contadorLineas)
                        sw.WriteLine("{0-30] - [{1}] ", " Me.Hora   ", Me.Hora)
                        sw.WriteLine("{0-30] - [{1}] ", "CadenaFormatoEntryType", Me.EntryType.ToString())

                        If String.IsNullOrWhiteSpace(LocalizacionDelEvento) Then
                            sw.WriteLine("{0-30] - [{1}] ", "Localización   ", "No existe")
                        Else
                            sw.WriteLine("{0-30] - [{1}] ", " CadenaFormatoLocalizacionDelEvento", Me.LocalizacionDelEvento)
                        End If

                        If String.IsNullOrWhiteSpace(Me.TextoDelEvento) Then
                            sw.WriteLine("{0-30] - [{1}] ", "TextoDelEvento   ", "No existe")
                        Else
                            sw.WriteLine("{0-30] - [{1}] ", "TextoDelEvento   ", Me.TextoDelEvento)
                        End If

                        sw.WriteLine("---")
                        sw.WriteLine(" PROBLEMA GORDO - Revisa el código, nunca debe pasar por este lugar")

                        sw.WriteLine("Devuelve una cadena con una linEa preparada para escribirse en un fichero LOG")
                        sw.WriteLine("Error indeterminado del tipo del tipo [ System.Exception]")
                        sw.Flush()
                        textoDelError = sw.ToString
                    End Using

                    Throw New LogSencillo2020Exception(Nothing,
                                                       Nothing,
                                                       False,
                                                       Nothing,
                                                       Nothing,
                                                       textoDelError,
                                                       Nothing)

                Case Is = 1
                    ' Una sola linea
                    Using sw = New StringWriter
                        ' A type of None and an empty location leave out their columns entirely.
                        ' Such lines are therefore narrower than lines that have every column.
                        sw.Write(CadenaFormatoHora, Me.Hora)

                        If Me.EntryType = MyEventLogEntryType.None Then
                        Else
                            sw.Write(CadenaFormatoEntryType, Me.EntryType.ToString())
                        End If

                        If String.IsNullOrWhiteSpace(Me.LocalizacionDelEvento) Then
                        Else
                            sw.Write(CadenaFormatoLocalizacionDelEvento,
                                     Me.LocalizacionDelEvento)
                        End If

                        If String.IsNullOrWhiteSpace(Me.TextoDelEvento) Then
                        Else
                            sw.Write(CadenaFormatoTextoDelEvento,
                                     Me.TextoDelEvento)
                        End If

                        sw.Flush()
                        cadenaParaEscribirEnElFicheroString = sw.ToString()
                    End Using

                ' On the first piece, the time, type and location columns are filled. On every
                ' later piece they are replaced by dash fillers, so the text stays under the same
                ' column. Each later piece also gets its line number, but only when there is a
                ' location.
                Case Else
                    ' Varias lineas
                    Using sw = New StringWriter
                        Dim contadorDeLinea As Integer = 0

                        For Each linea In lineasDelErrorString
                            contadorDeLinea += 1
                            If contadorDeLinea = 1 Then
                                sw.Write(CadenaFormatoHora, Me.Hora)

                                If Me.EntryType = MyEventLogEntryType.None Then
                                Else
                                    sw.Write(CadenaFormatoEntryType, Me.EntryType.ToString())
                                End If

                                If String.IsNullOrWhiteSpace(Me.LocalizacionDelEvento) Then
                                Else
                                    sw.Write(CadenaFormatoLocalizacionDelEvento,
                                             Me.LocalizacionDelEvento)
                                End If

                                If String.IsNullOrWhiteSpace(Me.TextoDelEvento) Then
                                Else
                                    sw.Write(CadenaFormatoTextoDelEvento,
                                             linea)
                                End If

                            Else
                                ' The newline goes before each later piece, never after the last
                                ' one. The returned string therefore has no trailing newline, and
                                ' the caller adds it with WriteLine.
                                sw.WriteLine("")
                                ' The filler is width - 1 dashes (21 for the time column), so the
                                ' padding leaves one trailing space.
                                sw.Write(CadenaFormatoHora,
                                         New String("-"c, TamañoCadenaHora - 1))

                                ' The type filler is written even when the type is None, so later
                                ' pieces can be wider than the first piece.
                                sw.Write(CadenaFormatoEntryType,
                                         New String("-"c, TamañoCadenaEntryType - 1))


                                If String.IsNullOrWhiteSpace(LocalizacionDelEvento) Then
                                Else
                                    sw.Write(CadenaFormatoLocalizacionDelEvento,
                                             String.Format(CultureInfo.CurrentCulture, " - Linea {0,2:00} - ", contadorDeLinea))
                                End If

                                If String.IsNullOrWhiteSpace(linea) Then
                                Else
                                    sw.Write(CadenaFormatoTextoDelEvento,
                                             linea)
                                End If

                            End If
                        Next
                        sw.Flush()

                        cadenaParaEscribirEnElFicheroString = sw.ToString
                    End Using
            End Select

            Return cadenaParaEscribirEnElFicheroString
        End Function


#Region "Testing de recursos no liberados - Disposable"
        Private campoDisposedValue As Boolean
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        '  Este código se añade para implementar IDisposable correctamente 
        '  No cambies este códido.
        '  Coloca el código de limpieza al método Disposable de arriba.
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' The flag is set before any clearing, so a second call to Dispose does nothing.
            If Not Me.campoDisposedValue Then
                Me.campoDisposedValue = True
                If paramQuienMeLLama Then
                    ' ESTA Función es invocada directamente o 
                    ' indirectamente por  'LA MEMORIA RESERVADA POR CLR /  LA RUTINA FINALIZE de Windows / La llamada a un proceso de Dispose
                    ' así que libera los recurso asignados por código personalizado
                    ' Añade el código personalizado necesario para liberar recurso
                    ' normalmente el 5%% de los usuarios de esta clase necesitarán hacer
                    ' algo mas al liberar los recurso
                End If

                ' Este código que libera los recurso, es llamado de ambas formas:
                ' a) A través del Finalizer, que lo invoca y la llamada es: Dispose(false)
                ' con el valor de paramQuienMeLlama a falso.
                ' b) A través del método Dispose, que lo invoca y la llamada es: Dispose(true)
                ' con el valor de paramQuienMeLlama a Verdadero.
                ' Libera los recursos, no liberados y compartidos
                ' ese es el código de aquí abajo
                ' Borra los valores que no son liberados por el 
                ' GarbageCollector de CLR  

                Me.Hora = Nothing
                ' After this, every text field is Nothing. Calling WriteLineaLog on a disposed
                ' line would then fail at the first Write.
                Me.EntryType = MyEventLogEntryType.None
                Me.LocalizacionDelEvento = Nothing
                Me.TextoDelEvento = Nothing

                ' These backing fields are Integer, so assigning Nothing sets them to 0.
                _TamañoCadenaHora = Nothing
                _TamañoCadenaEntryType = Nothing
                _TamañoCadenaLocalizacionDelEvento = Nothing
                _TamañoCadenaTextoDelEvento = Nothing
                _CadenaFormatoHora = Nothing
                _CadenaFormatoEntryType = Nothing
                _CadenaFormatoLocalizacionDelEvento = Nothing
                _CadenaFormatoTextoDelEvento = Nothing
            End If
        End Sub
        '  Una vez Heredad de la interfaz IDisposable, 
        ' esta nueva rutina Dispose comprueba 
        ' si los recurso fueron liberados por el 
        ' GC.
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            ' This tells the runtime it does not need to run a finalizer for this object once
            ' Dispose has run.
            GC.SuppressFinalize(Me)
        End Sub


#End Region
    End Class
End Namespace
