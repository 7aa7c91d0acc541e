' Keeps report log lines in memory and later turns them into a framed text report that can be
' saved to disk. Each write overload formats its text and passes it to AuxMontarLinea to build the
' line. The first time a given buffer is written to, column headers go in front of that line. The
' overload then adds one to the matching counter in Contadores and appends the line through a
' synchronized wrapper over one StringWriter. ToString wraps the buffer with the derived class's
' header, the counter report and a UTC stamp, and Save writes that text to a file after running a
' backup step on the same path. Reset starts a new buffer and clears the counters, and Dispose
' closes both writers and drops the counters.
Option Explicit On
Option Strict On


Imports Dll_Infraestructura2024.Util.Enumeraciones
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.IO.Varios
Imports Dll_Infraestructura2024.Util.Numeros


Namespace Log
''' <summary>
''' Derived classes supply only the report header text and the bare file name; line building,
''' counting, rendering and saving all happen here. One instance can take lines from several threads
''' at once: objBloqueador serializes line building, and each append goes through the synchronized
''' writer.
''' </summary>
Public MustInherit Class LogParaInformesBase2025
    Implements ILogParaInformes2025

#Region "Campos Privados y Protegidos"

    ''' <summary>
    ''' Raw in-memory buffer. ToString and the empty-buffer test in AuxMontarLinea read it directly,
    ''' while appends go through the wrapper below. The two fields must point at the same buffer, so
    ''' code that replaces one has to replace the other, as the constructor and Reset do.
    ''' </summary>
    Protected Friend ObjetoContenidoStringWriter As System.IO.StringWriter
    ''' <summary>
    ''' Wrapper returned by TextWriter.Synchronized over the buffer above. Every write overload
    ''' appends through it, so concurrent WriteLine calls do not mix their characters.
    ''' </summary>
    Protected Friend ObjetoContenidoSynchronizedWriter As System.IO.TextWriter
    ''' <summary>
    ''' Private lock held for the whole of AuxMontarLinea. The empty-buffer test and the update of
    ''' the headers marker (objBufferConCabeceras) therefore happen as one step for each line built.
    ''' </summary>
    Private objBloqueador As Object = New Object()
    ''' <summary>
    ''' The buffer that has already been given the column headers.
    ''' </summary>
    Private objBufferConCabeceras As System.IO.StringWriter = Nothing

#End Region 'Campos Privados y Protegidos

#Region ".Estructura de la linia del log a montar."
    ''' <summary>
    ''' Text that ToString places above the log body. When it is null or whitespace, the blank line,
    ''' first dashes line and this text are left out, and the report starts at the second dashes
    ''' line.
    ''' </summary>
    Public MustOverride ReadOnly Property TextoEncabezadoDelInfome As String _
        Implements ILogParaInformes2025.TextoEncabezadoDelInfome


    ''' <exclude/>
    Protected MustOverride Function SoloNombreDeFicheroSinRutaSinExtension() As String
#End Region

#Region " Propiedades Publicas usuario de la clase."

    ''' <summary>
    ''' Counters for each event type. Each write overload calls the matching SumarUno method once
    ''' per accepted line, and ToString embeds ToInforme in the report. The constructor creates it,
    ''' Reset clears it, and Dispose sets it to Nothing; after that every write fails inside its Try
    ''' and is rethrown wrapped.
    ''' </summary>
    Public ReadOnly Property Contadores As IDiccionarioContadores _
        Implements ILogParaInformes2025.Contadores

    ''' <summary>
    ''' ClienteQueEjecutaEsteLog usada en los sistemas cliente servidor para saber que cliente ha generado este log.
    ''' </summary>
    Public Property ClienteQueEjecutaEsteLog As String

#End Region

#Region " ** Constructores ** "

    ''' <summary>
    ''' Builds the buffer and its synchronized wrapper as a pair and creates the counters with a
    ''' fixed display name. A derived instance can be written to as soon as it is constructed.
    ''' </summary>
    Protected Sub New()
        Me.ObjetoContenidoStringWriter = New System.IO.StringWriter()
        ' The wrapper must be built over this same buffer; otherwise appended lines would not show
        ' in ToString or in the empty-buffer test.
        Me.ObjetoContenidoSynchronizedWriter = System.IO.TextWriter.Synchronized(Me.ObjetoContenidoStringWriter)
        Me._Contadores = DiccionarioContadores.CreateNew
        ' Goes through the Contadores property, so it relies on _Contadores having been assigned
        ' on the line above.
        Contadores.ValorEntradaNombreDeEsteContador = "Resumen control copia directorios"
    End Sub

#End Region


#Region " Funciones Privadas "

    ''' <summary>
    ''' Builds one formatted line for the given text and event type and returns it without writing
    ''' it; the caller does the append. If the buffer is still empty and is not yet marked as having
    ''' headers, it returns the column headers, a newline and then the line, and marks the buffer.
    ''' Example: on a fresh instance two threads log at once. The first gets headers plus its line
    ''' and marks the buffer. The second still sees an empty buffer, but the marker already matches,
    ''' so it gets only its line.
    ''' </summary>
    Private Function AuxMontarLinea(
        paramTexto As String,
        paramEvenType As MyEventLogEntryType) As String

        ' Only one thread at a time builds a line and updates the headers marker. The append in
        ' the calling method happens after this lock is released.
        SyncLock Me.objBloqueador
            Dim Renglon As String
            ' The line object is used only to render text and is disposed before the string is
            ' returned.
            Using objLinea As New LineaLog2020() With {
                    .EntryType = paramEvenType,
                    .TextoDelEvento = paramTexto
                }

                Dim bufferVacio As Boolean
                ' Reads the raw buffer's length while holding a lock on the wrapper that appends
                ' go through.
                SyncLock Me.ObjetoContenidoSynchronizedWriter
                    bufferVacio = Me.ObjetoContenidoStringWriter.ToString().Length = 0
                End SyncLock
                ' Compares object identity, not content. The marker records which buffer object
                ' already got headers. A buffer that is still empty because the first caller has
                ' not appended yet does not get a second header block, while a new buffer from
                ' Reset does get one.
                If bufferVacio AndAlso Not Object.ReferenceEquals(Me.objBufferConCabeceras, Me.ObjetoContenidoStringWriter) Then
                    Me.objBufferConCabeceras = Me.ObjetoContenidoStringWriter
                    Renglon = objLinea.WriteCabeceras()

                    ' Headers and the first line are joined into one string, so the caller's
                    ' single WriteLine appends them together.
                    Renglon &= Environment.NewLine
                    Renglon &= objLinea.WriteLineaLog()
                Else
                    Renglon = objLinea.WriteLineaLog()
                End If

            End Using
            ' The returned string has no trailing newline; callers add it with WriteLine or
            ' WriteLineAsync.
            Return Renglon
        End SyncLock
    End Function

#End Region

#Region " Funciones Pubicas "

    ''' <summary>
    ''' Text overload: null, empty or whitespace text is dropped without counting or writing. Every
    ''' write method here builds the line, then counts it, then appends it. Any failure in those
    ''' steps is rethrown as LogParaInformesBaseException2025 with this instance, the method name
    ''' and whatever line was built so far.
    ''' </summary>
    Public Sub WriteEntryError(paramTexto As String) _
        Implements ILogParaInformes2025.WriteEntryError

        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return

        ' Starts empty, so the wrapped exception carries an empty line if building fails, and the
        ' built line if counting or appending fails.
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.Error)
            ' Counting comes before the append, so the error total already includes this line when
            ' WriteLine runs.
            Contadores.SumarUnoTotalEventoError()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryError",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Format overload. Unlike the text overload it has no blank check, so a blank result is still
    ''' counted and written. A null format, or a placeholder with no matching argument such as {1}
    ''' with only one argument, makes String.Format throw; that is wrapped with an empty line.
    ''' </summary>
    Public Sub WriteEntryError(
        paramFormato As String,
        ParamArray ParamArgs As Object()) _
        Implements ILogParaInformes2025.WriteEntryError

        Dim LineaLogResultante As String = String.Empty
        Try
            ' Arguments are formatted with the thread's current culture. For example, {0:N2} with
            ' 1234.5 gives 1,234.50 under en-US and 1.234,50 under es-ES.
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.Error)
            Contadores.SumarUnoTotalEventoError()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryError",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the text error overload: the line is built with the Warning type and counted as
    ''' a warning.
    ''' </summary>
    Public Sub WriteEntryWarning(paramTexto As String) _
        Implements ILogParaInformes2025.WriteEntryWarning

        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.Warning)
            Contadores.SumarUnoTotalEventoWarning()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryWarning",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Format variant for warnings, with the same culture formatting, missing blank check and
    ''' failure wrapping as the error format overload.
    ''' </summary>
    Public Sub WriteEntryWarning(
        paramFormato As String,
        ParamArray ParamArgs As Object()) _
        Implements ILogParaInformes2025.WriteEntryWarning

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.Warning)
            Contadores.SumarUnoTotalEventoWarning()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryWarning",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Text overload that records a failure-audit event; blank text is skipped, and the
    ''' failure-audit counter goes up before the append.
    ''' </summary>
    Public Sub WriteEntryFailureAudit(paramTexto As String) _
        Implements ILogParaInformes2025.WriteEntryFailureAudit

        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.FailureAudit)
            Contadores.SumarUnoTotalEventoFailureAudit()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryFailureAudit",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Format variant for failure-audit events; a bad format or missing argument fails before any
    ''' line is built.
    ''' </summary>
    Public Sub WriteEntryFailureAudit(
        paramFormato As String,
        ParamArray ParamArgs As Object()) _
        Implements ILogParaInformes2025.WriteEntryFailureAudit

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.FailureAudit)
            Contadores.SumarUnoTotalEventoFailureAudit()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryFailureAudit",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Text overload for information events; skipped when the text is blank, otherwise counted
    ''' under Information and appended.
    ''' </summary>
    Public Sub WriteEntryInfo(paramTexto As String) _
        Implements ILogParaInformes2025.WriteEntryInfo

        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.Information)
            Contadores.SumarUnoTotalEventoInformation()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryInfo",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Format variant for information events, formatted with the current culture and appended
    ''' through the synchronized wrapper.
    ''' </summary>
    Public Sub WriteEntryInfo(
        paramFormato As String,
        ParamArray ParamArgs As Object()) _
        Implements ILogParaInformes2025.WriteEntryInfo

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.Information)
            Contadores.SumarUnoTotalEventoInformation()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryInfo",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Text overload for success-audit events; same build, count and append order as the other
    ''' entry types.
    ''' </summary>
    Public Sub WriteEntrySuccessAudit(paramTexto As String) _
        Implements ILogParaInformes2025.WriteEntrySuccessAudit

        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.SuccessAudit)
            Contadores.SumarUnoTotalEventoSuccessAudit()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntrySuccessAudit",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Format variant for success-audit events; a blank formatted result is still written, because
    ''' only the text overloads check for blank input.
    ''' </summary>
    Public Sub WriteEntrySuccessAudit(
        paramFormato As String,
        ParamArray ParamArgs As Object()) _
    Implements ILogParaInformes2025.WriteEntrySuccessAudit

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.SuccessAudit)
            Contadores.SumarUnoTotalEventoSuccessAudit()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntrySuccessAudit",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub


    ''' <summary>
    ''' Plain entry with event type None, counted under the None counter. Blank text is skipped.
    ''' </summary>
    Public Sub WriteEntry(paramTexto As String) _
        Implements ILogParaInformes2025.WriteEntry

        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.None)
            Contadores.SumarUnoTotalEventoNone()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntry",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' The caller chooses the event type. The line is built with that type first, and then the
    ''' Select routes the count to one of the six known members. Any other value reaches Case Else.
    ''' Its exception is caught by this method's own Catch and rethrown wrapped, so nothing is
    ''' appended and the wrapped exception carries the line already built.
    ''' </summary>
    Public Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object) _
        Implements ILogParaInformes2025.WriteEntry

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                paramArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=paramEntryType)
            Select Case paramEntryType
                Case MyEventLogEntryType.None
                    Contadores.SumarUnoTotalEventoNone()
                Case MyEventLogEntryType.Error
                    Contadores.SumarUnoTotalEventoError()
                Case MyEventLogEntryType.FailureAudit
                    Contadores.SumarUnoTotalEventoFailureAudit()
                Case MyEventLogEntryType.Information
                    Contadores.SumarUnoTotalEventoInformation()
                Case MyEventLogEntryType.SuccessAudit
                    Contadores.SumarUnoTotalEventoSuccessAudit()
                Case MyEventLogEntryType.Warning
                    Contadores.SumarUnoTotalEventoWarning()
                Case Else
                    Throw New EnumeracionElseException2020(
                        variableLocalEnumeracion:=paramEntryType,
                        memberName:=NameOf(MyEventLogEntryType))
            End Select
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntry",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Format overload without a type. It behaves like the typed overload called with None.
    ''' </summary>
    Public Sub WriteEntry(
        paramFormato As String,
        ParamArray ParamArgs As Object()) _
        Implements ILogParaInformes2025.WriteEntry

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.None)
            Contadores.SumarUnoTotalEventoNone()
            Me.ObjetoContenidoSynchronizedWriter.WriteLine(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntry",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the buffer and its wrapper together and clears the counters. The cached log file
    ''' name and the backup path from the last Save are kept. The new buffer is a different object
    ''' from the headers marker, so the next line written gets column headers again.
    ''' </summary>
    Public Sub Reset() _
        Implements ILogParaInformes2025.Reset
        'Reset interface funciones
        Me.ObjetoContenidoStringWriter = New System.IO.StringWriter()
        Me.ObjetoContenidoSynchronizedWriter = System.IO.TextWriter.Synchronized(Me.ObjetoContenidoStringWriter)
        Contadores.Clear()
    End Sub

    'Devuelve el contenido completo del Log para hacer el volcado
    Public Overrides Function ToString() As String _
        Implements ILogParaInformes2025.ToString
        ' Returns an empty string when the buffer is blank, and Save treats that as nothing to
        ' save. Otherwise the report is built in this order: the optional header block, a dashes
        ' line, the buffer contents, the counter report, another dashes line, a UTC timestamp line
        ' and an end marker.
        Dim TextoResult As String = String.Empty
        If Not String.IsNullOrWhiteSpace(Value:=Me.ObjetoContenidoStringWriter.ToString) Then
            Using FormatoSalidaStringWriter As New System.IO.StringWriter()
                ' The leading blank line and the first dashes line belong to the header block and
                ' are written only when the header is not blank.
                If Not String.IsNullOrWhiteSpace(Value:=Me.TextoEncabezadoDelInfome) Then
                    FormatoSalidaStringWriter.WriteLine()
                    FormatoSalidaStringWriter.WriteLine(value:="------------------------------------")
                    FormatoSalidaStringWriter.WriteLine(value:=Me.TextoEncabezadoDelInfome)
                End If
                FormatoSalidaStringWriter.WriteLine(value:="------------------------------------")
                Me.ObjetoContenidoStringWriter.Flush()
                ' WriteLine adds a newline after the buffer, which already ends with one from its
                ' last entry, so a blank line separates the entries from the counter report.
                FormatoSalidaStringWriter.WriteLine(value:=Me.ObjetoContenidoStringWriter.ToString)
                FormatoSalidaStringWriter.WriteLine(
                    value:=Contadores.ToInforme()
                )
                FormatoSalidaStringWriter.WriteLine(value:="------------------------------------")
                ' The stamp is taken on every call, so two ToString calls on the same log can give
                ' different final lines.
                Dim AhoraUtc As Date = Date.UtcNow
                ' Each field is zero-padded to a fixed width: the year to four digits and the rest
                ' to two. Month 3 and minute 7 therefore print as 03 and 07, and the literal T and
                ' Z frame the time as UTC.
                FormatoSalidaStringWriter.WriteLine(
                    value:=String.Format(
                        "| {0:0000}/{1:00}/{2:00}T{3:00}:{4:00}:{5:00}Z",
                        AhoraUtc.Year,
                        AhoraUtc.Month,
                        AhoraUtc.Day,
                        AhoraUtc.Hour,
                        AhoraUtc.Minute,
                        AhoraUtc.Second)
                    )
                FormatoSalidaStringWriter.WriteLine(value:="| /Eof Informe ")
                FormatoSalidaStringWriter.Flush()
                TextoResult = FormatoSalidaStringWriter.ToString()
            End Using
        End If
        Return TextoResult
    End Function

    Public Sub Flush() _
        Implements ILogParaInformes2025.Flush
        ' Flushes only the raw buffer; the wrapper is not called here.
        Me.ObjetoContenidoStringWriter.Flush()
    End Sub

    'Generar un File Info con un nombre para el fichero log.
    Protected Function GenerarNombreFichero() As System.IO.FileInfo
        ' Builds the name from the subclass name with the ".logLandavel" extension.
        Using generadorNombreFichero = New Util.NomFic.NombreFicheroGeneradorGalvarel2021(
                paramNuevoNombreFichero:=Me.SoloNombreDeFicheroSinRutaSinExtension(),
                paramNuevaExtension:=".logLandavel"
            )

            ' ExecuteTrabajo is called before NombreFicheroFileInfo is read. The FileInfo is
            ' returned inside the Using block, before the name generator is disposed. The name
            ' itself comes from the derived class's SoloNombreDeFicheroSinRutaSinExtension.
            generadorNombreFichero.ExecuteTrabajo()
            Return generadorNombreFichero.NombreFicheroFileInfo
        End Using  'generadorNombreFichero
    End Function

    ''' <summary>
    ''' Cache for the generated file name. It stays Nothing until NombreDeFicheroLogUsadoFI is first
    ''' read.
    ''' </summary>
    Private campoNombreDeFicheroLogUsadoFI As System.IO.FileInfo = Nothing

    ''' <summary>
    ''' Generates the file name on first access and returns that same FileInfo afterwards. Neither
    ''' Reset nor Save clears it, so every parameterless Save on this instance targets the same
    ''' path.
    ''' </summary>
    Public ReadOnly Property NombreDeFicheroLogUsadoFI As System.IO.FileInfo _
        Implements ILogParaInformes2025.NombreDeFicheroLogUsadoFI
        Get
            If Me.campoNombreDeFicheroLogUsadoFI Is Nothing Then
                Me.campoNombreDeFicheroLogUsadoFI = Me.GenerarNombreFichero
            End If
            Return Me.campoNombreDeFicheroLogUsadoFI
        End Get
    End Property

    ''' <summary>
    ''' Set only by the parameterless Save, from the backup helper's result. It stays Nothing until
    ''' then, and the Save overload that takes a FileInfo does not change it.
    ''' </summary>
    Private campoNombreCompletoFicheroBackString As String

    ''' <summary>
    ''' NombreCompletoFicheroBackString con el nombre del fichero de backup despues de guardar el Log con Save.
    ''' </summary>
    Public ReadOnly Property NombreCompletoFicheroBackString As String _
    Implements ILogParaInformes2025.NombreCompletoFicheroBackString
        Get
            Return Me.campoNombreCompletoFicheroBackString
        End Get
    End Property

    ''' <summary>
    ''' Becomes True on the first Dispose(True); later calls find it set and do nothing.
    ''' </summary>
    Private campoDisposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean _
        Implements ILogParaInformes2025.IsDisposed
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Releases state only when called with True. The flag is set first; then the wrapper and the
    ''' buffer are closed and set to Nothing, and the counters are cleared and set to Nothing. After
    ''' this, the write methods, ToString and Save run into Nothing references and fail. Write
    ''' failures still come back wrapped in LogParaInformesBaseException2025.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                Me.campoDisposedValue = True
                If Me.ObjetoContenidoSynchronizedWriter IsNot Nothing Then
                    Me.ObjetoContenidoSynchronizedWriter.Close()
                    Me.ObjetoContenidoSynchronizedWriter = Nothing
                End If
                If Me.ObjetoContenidoStringWriter IsNot Nothing Then
                    Me.ObjetoContenidoStringWriter.Close()
                    Me.ObjetoContenidoStringWriter = Nothing
                End If
                If Me._Contadores IsNot Nothing Then
                    Me._Contadores.Clear()
                    Me._Contadores = Nothing
                End If

            Else
                'Aqui tu codigo para descargar recursos como elementos COM
            End If
        End If
    End Sub 'Dispose

    ''' <summary>
    ''' IDisposable entry point. It passes True so the managed state above is released, then tells
    ''' the garbage collector not to run a finalizer for this object.
    ''' </summary>
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        ' No tocar.  Pon el codigo de arriba en 'Dispose(paramQuienMeLLama as boolean)'.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    ''' <summary>
    ''' Async error entry with the same blank check, counting and wrapping as the synchronous
    ''' version; only the append is awaited. Line building and counting run synchronously before the
    ''' first Await. Because this is an Async Function, the wrapped exception is seen when the
    ''' returned task is awaited, not at the call.
    ''' </summary>
    Public Async Function WriteErrorAsync(paramTexto As String) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteErrorAsync

        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return

        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.Error)
            Contadores.SumarUnoTotalEventoError()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteErrorAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function


    ''' <summary>
    ''' Async format variant for errors. There is no blank check, and a String.Format failure ends
    ''' up in the returned task as a wrapped exception with an empty line.
    ''' </summary>
    Public Async Function WriteErrorAsync(
        paramFormato As String,
        ParamArray ParamArgs As Object()) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteErrorAsync


        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.Error)
            Contadores.SumarUnoTotalEventoError()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteErrorAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function


    ''' <summary>
    ''' Async warning entry; blank text completes the task at once without counting or writing.
    ''' </summary>
    Public Async Function WriteEntryWarningAsync(paramTexto As String) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteEntryWarningAsync


        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.Warning)
            Contadores.SumarUnoTotalEventoWarning()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryWarningAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function

    ''' <summary>
    ''' Async format variant for warnings; the warning counter goes up before the awaited append.
    ''' </summary>
    Public Async Function WriteEntryWarningAsync(
        paramFormato As String,
        ParamArray ParamArgs As Object()) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteEntryWarningAsync

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.Warning)
            Contadores.SumarUnoTotalEventoWarning()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryWarningAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function


    ''' <summary>
    ''' Async failure-audit entry; a failure while building the line leaves it empty in the wrapped
    ''' exception.
    ''' </summary>
    Public Async Function WriteEntryFailureAuditAsync(paramTexto As String) As Threading.Tasks.Task _
            Implements ILogParaInformes2025.WriteEntryFailureAuditAsync


        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.FailureAudit)
            Contadores.SumarUnoTotalEventoFailureAudit()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryFailureAuditAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function

    ''' <summary>
    ''' Async format variant for failure-audit events, formatted with the current culture before the
    ''' line is built.
    ''' </summary>
    Public Async Function WriteEntryFailureAuditAsync(
        paramFormato As String,
        ParamArray ParamArgs As Object()) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteEntryFailureAuditAsync

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.FailureAudit)
            Contadores.SumarUnoTotalEventoFailureAudit()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryFailureAuditAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function

    ''' <summary>
    ''' Async information entry; it counts under Information, the same counter the synchronous
    ''' WriteEntryInfo uses.
    ''' </summary>
    Public Async Function WriteEntryInformationAsync(paramTexto As String) As Threading.Tasks.Task _
            Implements ILogParaInformes2025.WriteEntryInformationAsync


        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.Information)
            Contadores.SumarUnoTotalEventoInformation()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryInformationAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function

    ''' <summary>
    ''' Async format variant for information events; a blank formatted result is still counted and
    ''' written.
    ''' </summary>
    Public Async Function WriteEntryInformationAsync(
        paramFormato As String,
        ParamArray ParamArgs As Object()) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteEntryInformationAsync

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.Information)
            Contadores.SumarUnoTotalEventoInformation()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryInformationAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function


    ''' <summary>
    ''' Async success-audit entry; blank text is skipped before any lock is taken.
    ''' </summary>
    Public Async Function WriteEntrySuccessAuditAsync(paramTexto As String) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteEntrySuccessAuditAsync


        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.SuccessAudit)
            Contadores.SumarUnoTotalEventoSuccessAudit()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntrySuccessAuditAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function

    ''' <summary>
    ''' Async format variant for success-audit events, with the same order as the others: format,
    ''' build line, count, await the append.
    ''' </summary>
    Public Async Function WriteEntrySuccessAuditAsync(
        paramFormato As String,
        ParamArray ParamArgs As Object()) As Threading.Tasks.Task _
       Implements ILogParaInformes2025.WriteEntrySuccessAuditAsync

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.SuccessAudit)
            Contadores.SumarUnoTotalEventoSuccessAudit()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntrySuccessAuditAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function


    ''' <summary>
    ''' Async plain entry with event type None. Blank text is skipped.
    ''' </summary>
    Public Async Function WriteEntryAsync(paramTexto As String) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteEntryAsync

        If String.IsNullOrWhiteSpace(Value:=paramTexto) Then Return
        Dim LineaLogResultante As String = String.Empty
        Try
            LineaLogResultante = Me.AuxMontarLinea(paramTexto:=paramTexto, paramEvenType:=MyEventLogEntryType.None)
            Contadores.SumarUnoTotalEventoNone()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)

        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function


    ''' <summary>
    ''' Async version of the typed overload. An event type outside the six handled members throws
    ''' from Case Else after the line is built. The method's own Catch then rethrows it wrapped, and
    ''' nothing is appended.
    ''' </summary>
    Public Async Function WriteEntryAsync(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object) As Threading.Tasks.Task _
        Implements ILogParaInformes2025.WriteEntryAsync

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                paramArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=paramEntryType)
            Select Case paramEntryType
                Case MyEventLogEntryType.None
                    Contadores.SumarUnoTotalEventoNone()
                Case MyEventLogEntryType.Error
                    Contadores.SumarUnoTotalEventoError()
                Case MyEventLogEntryType.FailureAudit
                    Contadores.SumarUnoTotalEventoFailureAudit()
                Case MyEventLogEntryType.Information
                    Contadores.SumarUnoTotalEventoInformation()
                Case MyEventLogEntryType.SuccessAudit
                    Contadores.SumarUnoTotalEventoSuccessAudit()
                Case MyEventLogEntryType.Warning
                    Contadores.SumarUnoTotalEventoWarning()
                Case Else
                    Throw New EnumeracionElseException2020(
                        variableLocalEnumeracion:=paramEntryType,
                        memberName:=NameOf(MyEventLogEntryType))
            End Select
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function


    ''' <summary>
    ''' Async format overload without a type; it counts under None.
    ''' </summary>
    Public Async Function WriteEntryAsync(paramFormato As String, ParamArray ParamArgs() As Object) As Threading.Tasks.Task _
       Implements ILogParaInformes2025.WriteEntryAsync

        Dim LineaLogResultante As String = String.Empty
        Try
            Dim FormatoEspecificacionFecha As IFormatProvider = Globalization.CultureInfo.CurrentCulture
            Dim TextoResultante As String = String.Format(
                FormatoEspecificacionFecha,
                paramFormato,
                ParamArgs)
            LineaLogResultante = Me.AuxMontarLinea(
                paramTexto:=TextoResultante,
                paramEvenType:=MyEventLogEntryType.None)
            Contadores.SumarUnoTotalEventoNone()
            Await Me.ObjetoContenidoSynchronizedWriter.WriteLineAsync(LineaLogResultante)
        Catch ex As Exception
            Throw New LogParaInformesBaseException2025(
                miLogParaInformesBase:=Me,
                miMetodoError:="WriteEntryAsync",
                miLinea:=LineaLogResultante,
                ex:=ex)
        End Try
    End Function


#Region "Guardo volcado de Log en disco"

    ''' <summary>
    ''' The write runs on the caller's thread: Save returns once the file is written, and a failed
    ''' write reaches the caller as FileSaveException.
    ''' </summary>
    Public Sub Save() _
        Implements ILogParaInformes2025.Save

        ' Nothing is written when ToString is blank, which happens when the buffer holds only
        ' whitespace or nothing.
        If String.IsNullOrWhiteSpace(Value:=Me.ToString) Then Return '********************************************

        ' The target is the cached name from NombreDeFicheroLogUsadoFI, generated on first use and
        ' reused by every later parameterless Save.
        Using ManejadorFichero As New FileSaveTxtGalvarel2024() With {
                .ValorEntradaNombreFicheroFI = Me.NombreDeFicheroLogUsadoFI
            }

            ' The backup helper is given the same target path and runs before the new text is
            ' assigned or written. The path it reports is kept for
            ' NombreCompletoFicheroBackString.
            Using salvaCopia As Varios.FileHacerCopiaDeSeguridad2025Galvarel =
                        Varios.FileHacerCopiaDeSeguridad2025Galvarel.CreateNew

                salvaCopia.NombreDeFicheroLogUsadoFI = ManejadorFichero.ValorEntradaNombreFicheroFI
                salvaCopia.ExecuteTrabajo()
                Me.campoNombreCompletoFicheroBackString = salvaCopia.NombreCompletoFicheroBackString
            End Using 'salvacopia as FileHacerCopiaDeSeguridadGalvarel
            ' ToString is called again here rather than reusing the earlier result, so the saved
            ' report carries a timestamp taken after the backup step.
            ManejadorFichero.ValorEntradaTextoQueSeGraba = Me.ToString

            ' The file-save helper writes only after both the target name and the text have been
            ' assigned.
            ManejadorFichero.ExecuteSaveFile()

        End Using 'ManejadorFichero 
    End Sub

    ''' <summary>
    ''' Same steps as the parameterless Save but to a file the caller chooses; this overload does
    ''' not record the backup path.
    ''' </summary>
    Public Sub Save(paramNombreFicheroFileInfo As System.IO.FileInfo) _
        Implements ILogParaInformes2025.Save

        ' Goes on only when the report is not blank and a FileInfo was given. A Nothing file or an
        ' empty log returns silently, without a backup or a write.
        If Not (Not String.IsNullOrWhiteSpace(Value:=Me.ToString) AndAlso paramNombreFicheroFileInfo IsNot Nothing) Then Return '********************************************

        Using ManejadorFichero As New FileSaveTxtGalvarel2024() With {
                .ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
            }

            Using salvaCopia As Varios.FileHacerCopiaDeSeguridad2025Galvarel =
                        Varios.FileHacerCopiaDeSeguridad2025Galvarel.CreateNew

                ' The backup runs on the caller's path before the write, just as the parameterless
                ' overload does for the cached name.
                salvaCopia.NombreDeFicheroLogUsadoFI = ManejadorFichero.ValorEntradaNombreFicheroFI
                salvaCopia.ExecuteTrabajo()
            End Using 'salvacopia as FileHacerCopiaDeSeguridadGalvarel
            ' The report is rendered again at this point, so its timestamp reflects the moment
            ' after the backup step.
            ManejadorFichero.ValorEntradaTextoQueSeGraba = Me.ToString

            ManejadorFichero.ExecuteSaveFile()

        End Using 'ManejadorFichero 
    End Sub


#End Region 'Guardo volcado de Log en disco


#End Region


End Class

End Namespace
