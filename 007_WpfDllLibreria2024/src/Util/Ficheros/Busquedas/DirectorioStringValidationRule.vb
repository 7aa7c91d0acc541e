' Checks a directory path against a set of search options and reports the outcome as a
' ResultadoValidacionPersonalizada instead of throwing. A caller supplies the path and an
' OpcionesDeBusquedaVO, through a constructor or the properties, and then calls one of the
' Validate overloads. Every overload ends in the parameterless Validate. That method checks
' existence, emptiness and the read-only, hidden and system attributes in that order. Each check
' adds one line built by ComponerMensajeParaErrorContent, and a Finally block joins those lines
' into the result message. The last result stays in ResultadoValidacion, DirectorioQueSeAnalizaDI
' is set only when the path passes, and Dispose releases the result, the directory and the options
' object.
Imports System.IO
Imports System.Reflection
Namespace Util.Ficheros.Busquedas
Public Class DirectorioStringValidationRule
	Implements IDisposable


#Region "Propiedades"

	''' <summary>
	''' Replaced by a new object at the start of every Validate call, and set to Nothing by Dispose.
	''' </summary>
	Private _ResultadoValidacion As ResultadoValidacionPersonalizada
	Public ReadOnly Property ResultadoValidacion As ResultadoValidacionPersonalizada
		Get
			Return _ResultadoValidacion
		End Get
	End Property
	''' <summary>
	''' Reads through ResultadoValidacion, so it throws NullReferenceException once Dispose has set
	''' the result to Nothing.
	''' </summary>
	Public ReadOnly Property IsValid() As Boolean
		Get
			Return ResultadoValidacion.IsValid
		End Get
	End Property

	''' <summary>
	''' Validate needs this to be non-Nothing. Dispose disposes it, so the rule owns the options
	''' object it is given, and an options object shared by several rules is disposed by whichever
	''' rule is disposed first.
	''' </summary>
	Private _OpcionesDeBusqueda As OpcionesDeBusquedaVO
	Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO
		Get
			Return _OpcionesDeBusqueda
		End Get
		Set(value As OpcionesDeBusquedaVO)
			_OpcionesDeBusqueda = value
		End Set
	End Property

	''' <summary>
	''' Input path for the parameterless Validate. Validate(String) and Validate(DirectoryInfo)
	''' overwrite it, so after either of those calls it holds the path they were given.
	''' </summary>
	Private _DirectorioQueSeAnalizaString As String
	Public Property DirectorioQueSeAnalizaString As String
		Get
			Return _DirectorioQueSeAnalizaString
		End Get
		Set(value As String)
			_DirectorioQueSeAnalizaString = value
		End Set
	End Property

	''' <summary>
	''' Assigned only when a Validate call reaches the success step with a True flag. Validate does
	''' not clear it first, so after a failed call it still holds the directory from the last
	''' successful one.
	''' </summary>
	Private _DirectorioQueSeAnalizaDI As DirectoryInfo
	Public ReadOnly Property DirectorioQueSeAnalizaDI As DirectoryInfo
		Get
			Return _DirectorioQueSeAnalizaDI
		End Get
	End Property

#End Region 'Propiedades


#Region "Constructores"
	''' <summary>
	''' Leaves OpcionesDeBusqueda at Nothing, so Validate returns an ArgumentNullException result
	''' until the options are set.
	''' </summary>
	Public Sub New()
		_ResultadoValidacion = New ResultadoValidacionPersonalizada()
	End Sub

	Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO, paramDirectorioQueSeAnalizaString As String)
		Me.New()
		OpcionesDeBusqueda = paramOpcionesBusqueda
		DirectorioQueSeAnalizaString = paramDirectorioQueSeAnalizaString
	End Sub

	Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
		' With an empty path, Validate returns an ArgumentException result until a path comes
		' through the property or through Validate(String).
		Me.New(paramOpcionesBusqueda, String.Empty)
	End Sub
#End Region 'Constructores


#Region "Metodos"

	''' <summary>
	''' Builds one report line: a fixed prefix with the flag left-aligned in five characters, then
	''' the problem type when it is not None and otherwise the directory name, then the description
	''' if there is one. For example, (False, "C:\d", DirectoryEmpty, "ERROR - El directorio esta
	''' vacío") gives " ** Ruta IsValid False | DirectoryEmpty | ERROR - El directorio esta vacío
	''' ", and (True, "C:\d", None, Nothing) gives " ** Ruta IsValid True  | C:\d | ".
	''' </summary>
	Private Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
													 paramNombreDirectorio As String,
													 paramTipoProblema As TipoProblemaValidacionE,
													 paramDescripcionDelProblema As String) As String
		Using sw As New StringWriter
			sw.Write(" ** Ruta IsValid {0,-5} |", Convert.ToString(paramIsValid))
			' The name is written only when the type is None, so the method name passed by the
			' early returns and by the argument catches does not appear in their messages.
			If paramTipoProblema <> TipoProblemaValidacionE.None Then
				sw.Write(" {0} |", paramTipoProblema.ToString)
			ElseIf Not String.IsNullOrWhiteSpace(paramNombreDirectorio) Then
				sw.Write(" {0} |", paramNombreDirectorio)
			End If
			If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
				sw.Write(" {0} ", paramDescripcionDelProblema)
			End If
			sw.Write(" ")
			sw.Flush()
			Return sw.ToString()
		End Using
	End Function

	Public Function Validate(paramNombreDirectorioString As String) As ResultadoValidacionPersonalizada
		Me.DirectorioQueSeAnalizaString = paramNombreDirectorioString
		Return Validate()
	End Function

	''' <summary>
	''' A Nothing argument fails on FullName with a NullReferenceException before any check runs.
	''' </summary>
	Public Function Validate(paramNombreDirectorioFileInfo As DirectoryInfo) As ResultadoValidacionPersonalizada
		Return Validate(paramNombreDirectorioFileInfo.FullName)
	End Function

	''' <summary>
	''' The flag starts True, and each failing check sets it False without stopping the checks after
	''' it. Every check that fires overwrites the problem type, so the type names the last condition
	''' met, which is not always the one that failed. For example, a directory that is read-only
	''' with read-only not allowed, and hidden with hidden allowed, ends with flag False and type
	''' DirectoryHidden.
	''' </summary>
	Public Function Validate() As ResultadoValidacionPersonalizada
		_ResultadoValidacion = New ResultadoValidacionPersonalizada()

		Dim resultadoValidacionBoolean As Boolean = True
		Dim resultadoValidacionTipoProblema As TipoProblemaValidacionE = TipoProblemaValidacionE.None
		Dim resultadoValidacionMensaje As String = String.Empty
		Dim resultadoValidacionListaMensajes As New List(Of String)

		Dim str_DirectorioQueSeAnalizaString As String = Me.DirectorioQueSeAnalizaString

		' This guard and the next one return before the Try, so their message is a single line and
		' the Finally joining step does not run.
		If String.IsNullOrWhiteSpace(str_DirectorioQueSeAnalizaString) Then
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.ArgumentException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																		 MethodInfo.GetCurrentMethod.Name,
																		 resultadoValidacionTipoProblema,
																		 "La cadena de entrada que debería contener un objeto [String], tiene un valor [Empty] o [WhiteSpace]")
			_ResultadoValidacion = New ResultadoValidacionPersonalizada(resultadoValidacionBoolean, resultadoValidacionTipoProblema, resultadoValidacionMensaje)
			Return _ResultadoValidacion
		End If

		If Me.OpcionesDeBusqueda Is Nothing Then
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.ArgumentNullException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																		 MethodInfo.GetCurrentMethod.Name,
																		 resultadoValidacionTipoProblema,
																		 "El objeto que contiene las opciones de búsqueda, tiene un valor [NULL]")
			_ResultadoValidacion = New ResultadoValidacionPersonalizada(resultadoValidacionBoolean, resultadoValidacionTipoProblema, resultadoValidacionMensaje)
			Return _ResultadoValidacion
		End If

		Try
			' Whitespace paths and missing options are already turned away above, so the argument
			' catches below only see paths that DirectoryInfo itself rejects.
			Dim tmpFiDirectorioQueSeAnalizaDI As New DirectoryInfo(str_DirectorioQueSeAnalizaString)

			' A rejected missing directory jumps to Fin_Try and skips the success step, so
			' DirectorioQueSeAnalizaDI stays unchanged. An allowed missing directory jumps to
			' Comprobar_Resultado and skips the remaining checks, which need the directory to
			' exist. It is then accepted with an observation line and the success line.
			If Not tmpFiDirectorioQueSeAnalizaDI.Exists Then
				resultadoValidacionTipoProblema = TipoProblemaValidacionE.DirectoryNotFoundException
				If Not Me.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco Then
					resultadoValidacionBoolean = False
					resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																				 str_DirectorioQueSeAnalizaString,
																				 resultadoValidacionTipoProblema,
																				 "ERROR - El directorio no existe en el disco")
					resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
					GoTo Fin_Try
				Else
					resultadoValidacionMensaje = ComponerMensajeParaErrorContent(True,
																				 str_DirectorioQueSeAnalizaString,
																				 resultadoValidacionTipoProblema,
																				 "OBSERVACION - Se permiten nombres de directorio que no existen en disco, pero este directorio no existe en el disco")
					resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
					GoTo Comprobar_Resultado
				End If
			End If

			' Listing the contents can throw, for example UnauthorizedAccessException for a
			' directory the process cannot read. The matching catch keeps the lines already
			' collected and adds its own.
			If tmpFiDirectorioQueSeAnalizaDI.GetDirectories.Count = 0 AndAlso tmpFiDirectorioQueSeAnalizaDI.GetFiles.Count = 0 Then
				resultadoValidacionTipoProblema = TipoProblemaValidacionE.DirectoryEmpty
				If Not Me.OpcionesDeBusqueda.PermitirDirectoriosVacios Then
					resultadoValidacionBoolean = False
					resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																				 str_DirectorioQueSeAnalizaString,
																				 resultadoValidacionTipoProblema,
																				 "ERROR - El directorio esta vacío")
					resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
				Else
					resultadoValidacionMensaje = ComponerMensajeParaErrorContent(True,
																				 str_DirectorioQueSeAnalizaString,
																				 resultadoValidacionTipoProblema,
																				 "OBSERVACION - Se permiten directorios vacíos, pero este directorio esta vacío")
					resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
				End If
			End If

			' Bit test on Attributes: true whenever the ReadOnly flag is set, whatever other flags
			' are also present.
			If (tmpFiDirectorioQueSeAnalizaDI.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
				resultadoValidacionTipoProblema = TipoProblemaValidacionE.DirectoryReadOnly
				If Not Me.OpcionesDeBusqueda.PermitirDirectoriosReadOnly Then
					resultadoValidacionBoolean = False
					resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																				 str_DirectorioQueSeAnalizaString,
																				 resultadoValidacionTipoProblema,
																				 "ERROR - El directorio es ReadOnly")
					resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
				Else
					resultadoValidacionMensaje = ComponerMensajeParaErrorContent(True,
																				 str_DirectorioQueSeAnalizaString,
																				 resultadoValidacionTipoProblema,
																				 "OBSERVACION - Se permiten usar directorios ReadOnly, pero el directorio es ReadOnly")
					resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
				End If
			End If


			' Set when the hidden branch has already judged the System attribute, so the
			' system-only block below does not add a second line for the same directory.
			Dim tmpEstaYaAnalizado As Boolean = False
			If (tmpFiDirectorioQueSeAnalizaDI.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
				' Provisional type, replaced by DirectoryHidden in the Else branch when the System
				' flag is absent.
				resultadoValidacionTipoProblema = TipoProblemaValidacionE.DirectorySystem
				If (tmpFiDirectorioQueSeAnalizaDI.Attributes And FileAttributes.System) = FileAttributes.System Then 'esstá oculto y es de sistema
					tmpEstaYaAnalizado = True
					' The root test compares the path as given with the drive Name, both
					' upper-cased. So "c:\" matches Name "C:\", while "C:\Windows" does not match
					' its drive Name "C:\" and is refused here.
					Dim rootDirectoryInfo As DriveInfo = New DriveInfo(str_DirectorioQueSeAnalizaString)
					If Me.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades AndAlso String.Equals(rootDirectoryInfo.Name.ToUpper(), str_DirectorioQueSeAnalizaString.ToUpper()) Then
						' The flag is left as it is here, and in the other allowed branches below,
						' so any False left by the empty or read-only checks still stands.
						resultadoValidacionMensaje = ComponerMensajeParaErrorContent(True,
																				 str_DirectorioQueSeAnalizaString,
																				 resultadoValidacionTipoProblema,
																				 "Se permite la exploración de directorio raíz de unidades (Hidden + System)")
						resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
					Else
						resultadoValidacionBoolean = False
						resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																				 str_DirectorioQueSeAnalizaString,
																				 resultadoValidacionTipoProblema,
																				 "No se permite la exploración de directorios de sistema ")
						resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
					End If
				Else
					resultadoValidacionTipoProblema = TipoProblemaValidacionE.DirectoryHidden
					If Not Me.OpcionesDeBusqueda.PermitirDirectoriosOcultos Then
						resultadoValidacionBoolean = False
						resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																					 str_DirectorioQueSeAnalizaString,
																					 resultadoValidacionTipoProblema,
																					 "ERROR - El directorio es oculto (Hidden)")
						resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
					Else
						resultadoValidacionMensaje = ComponerMensajeParaErrorContent(True,
																					 str_DirectorioQueSeAnalizaString,
																					 resultadoValidacionTipoProblema,
																					 "OBSERVACION - Se permiten directorios ocultos, y El directorio es oculto (Hidden)")
						resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
					End If
				End If
			End If

			' Handles System without Hidden. The test is the same, except the options flag is
			' checked before the DriveInfo is built, so without PermitirDirectoriosRaizDeUnidades
			' any system directory fails directly.
			If Not tmpEstaYaAnalizado Then
				If (tmpFiDirectorioQueSeAnalizaDI.Attributes And FileAttributes.System) = FileAttributes.System Then
					resultadoValidacionTipoProblema = TipoProblemaValidacionE.DirectorySystem
					If Me.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades Then
						Dim rootDirectoryInfo As DriveInfo = New DriveInfo(str_DirectorioQueSeAnalizaString)
						If String.Equals(rootDirectoryInfo.Name.ToUpper(), str_DirectorioQueSeAnalizaString.ToUpper()) Then
							resultadoValidacionMensaje = ComponerMensajeParaErrorContent(True,
																						 str_DirectorioQueSeAnalizaString,
																						 resultadoValidacionTipoProblema,
																						 "Se permite la exploración de directorio raíz de unidades")
							resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
						Else
							resultadoValidacionBoolean = False
							resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																					 str_DirectorioQueSeAnalizaString,
																					 resultadoValidacionTipoProblema,
																					 "No se permite la exploración de directorio raíz de unidades ERROR - El directorio es oculto (Hidden)")
							resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
						End If
					Else
						resultadoValidacionBoolean = False
						resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																					 str_DirectorioQueSeAnalizaString,
																					 resultadoValidacionTipoProblema,
																					 "No se permite la exploración de directorio de sistema")
						resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
					End If
				End If
			End If

Comprobar_Resultado:
			' A True flag here also covers allowed missing directories, so
			' DirectorioQueSeAnalizaDI can point to a directory that does not exist. The type is
			' reset to None, so a passing result reports None even after observation lines, and a
			' success line naming the path is appended.
			If resultadoValidacionBoolean Then 'Si hasta aquí no ha habido errores, procedo a asignar la propiedad _DirectorioQueSeAnalizaDI
				_DirectorioQueSeAnalizaDI = tmpFiDirectorioQueSeAnalizaDI
				resultadoValidacionTipoProblema = TipoProblemaValidacionE.None
				resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 str_DirectorioQueSeAnalizaString,
																	 resultadoValidacionTipoProblema,
																	 Nothing)
				resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
			End If
Fin_Try:

		Catch ex As ArgumentNullException
			' Catch clauses are tried in order. That is why ArgumentNullException stays ahead of
			' its base ArgumentException, and PathTooLongException ahead of its base IOException;
			' otherwise the base clause would take them first.
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.ArgumentNullException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 MethodInfo.GetCurrentMethod.Name,
																	 resultadoValidacionTipoProblema,
																	 "ERROR - La cadena de entrada tiene un valor [Nothing]")
			resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
		Catch ex As ArgumentException
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.ArgumentException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 MethodInfo.GetCurrentMethod.Name,
																	 resultadoValidacionTipoProblema,
																	 "ERROR - La cadena de entrada tiene un valor [Empty] o [WhiteSpace]")
			resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
		Catch ex As System.UnauthorizedAccessException
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.UnauthorizedAccessException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 str_DirectorioQueSeAnalizaString,
																	 resultadoValidacionTipoProblema,
																	 "Acceso a FileName denegado " & ex.Message)
			resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
		Catch ex As System.Security.SecurityException
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.SecurityException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 str_DirectorioQueSeAnalizaString,
																	 resultadoValidacionTipoProblema,
																	 "El llamador no dispone del permiso requerido " & ex.Message)
			resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
		Catch ex As PathTooLongException
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.PathTooLongException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 str_DirectorioQueSeAnalizaString,
																	 resultadoValidacionTipoProblema,
																	 "Ruta demasiado larga " & ex.Message)
			resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
		Catch ex As IOException
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.IOException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 str_DirectorioQueSeAnalizaString,
																	 resultadoValidacionTipoProblema,
																	 "Error no determinado de entrada / salida " & ex.Message)
			resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
		Catch ex As NotSupportedException
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.NotSupportedException
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 str_DirectorioQueSeAnalizaString,
																	 resultadoValidacionTipoProblema,
																	 "FileName con cráteres extraños " & ex.Message)
			resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
		Catch ex As Exception
			' Any other exception type ends up here, so no exception raised inside the Try block
			' leaves Validate.
			resultadoValidacionBoolean = False
			resultadoValidacionTipoProblema = TipoProblemaValidacionE.Exception
			resultadoValidacionMensaje = ComponerMensajeParaErrorContent(resultadoValidacionBoolean,
																	 str_DirectorioQueSeAnalizaString,
																	 resultadoValidacionTipoProblema,
																	 "Error indeterminado " & ex.Message)
			resultadoValidacionListaMensajes.Add(resultadoValidacionMensaje)
		Finally
			' Runs on every path through the Try, including the GoTo jumps and the caught
			' exceptions. It replaces the last single line with all collected lines joined by
			' newlines; for example, an observation line and the success line become a two-line
			' message.
			Dim i_Counter As Integer = 0
			Using sw As New StringWriter
				For Each strMsg In resultadoValidacionListaMensajes
					If i_Counter > 0 Then
						sw.WriteLine()
					End If
					sw.Write(strMsg)
					i_Counter += 1
				Next
				sw.Flush()
				resultadoValidacionMensaje = sw.ToString()
			End Using
			' The join puts newlines only between lines, so this trim applies only when a
			' collected line itself ends with a newline. It cuts two characters, the length of a
			' carriage-return line-feed pair.
			If resultadoValidacionMensaje.EndsWith(Environment.NewLine) Then
				resultadoValidacionMensaje = resultadoValidacionMensaje.Remove(resultadoValidacionMensaje.Length - 2)
			End If


		End Try
		' Built after the Try, so the flag, the last type and the joined message from any path, a
		' catch included, go into one new result object.
		_ResultadoValidacion = New ResultadoValidacionPersonalizada(resultadoValidacionBoolean, resultadoValidacionTipoProblema, resultadoValidacionMensaje)
		Return Me._ResultadoValidacion
	End Function

#End Region 'Metodos


#Region "IDisposable Support"
	' Para detectar llamadas redundantes
	Private campoDisposedValue As Boolean
	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return campoDisposedValue
		End Get
	End Property

	''' <summary>
	''' The disposed flag is set before anything is released, so a second call does nothing. With
	''' paramQuienMeLLama True it drops the result and the directory and disposes the options
	''' object; the path string is cleared in both cases.
	''' </summary>
	Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
		If Not Me.campoDisposedValue Then
			campoDisposedValue = True
			If paramQuienMeLLama Then
				'//************************************************************
				'// Libere otros estados (objetos gestionados).
				'//************************************************************
				If Me.ResultadoValidacion IsNot Nothing Then
					_ResultadoValidacion = Nothing
				End If
				If Me.OpcionesDeBusqueda IsNot Nothing Then
					Me.OpcionesDeBusqueda.Dispose()
					Me.OpcionesDeBusqueda = Nothing
				End If
				If Me.DirectorioQueSeAnalizaDI IsNot Nothing Then
					_DirectorioQueSeAnalizaDI = Nothing
				End If
			End If

			'//************************************************************
			'// Libere sus propios estados (objetos no administrados).
			'// Establece campos grandes en NULL.
			'//************************************************************
			Me.DirectorioQueSeAnalizaString = Nothing
		End If
	End Sub

	' Visual Basic agregó este código para implementar correctamente el modelo descartable.
	Public Sub Dispose() Implements IDisposable.Dispose
		' No cambie este código. Coloque el código de limpieza en Dispose(paramAdmin As Boolean).
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region 'IDisposable Support
End Class
End Namespace
