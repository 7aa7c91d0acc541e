' Wraps a WPF MediaPlayer so that one audio file, held in NombreCompletoFicheroFI, can be opened,
' played, paused and stopped, with the playing and paused state kept in two flags. Both the public
' calls and the player's events update those flags. Play reopens the file through Open unless the
' player is paused, and Open runs Validate first. Validate stores its ValidationResult, and Pause
' and Play read that stored result before they touch the player. Dispose closes the player and
' sets it to Nothing, so a later Validate reports the missing player.
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Interfaces
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace Global.Dll_Infraestructura2024.LayerAccesoDatos
Public Class UtilMediaPlayer
	Implements IDisposable

	Private WithEvents CampoMediaPlayer As MediaPlayer
	''' <summary>
	''' Only Play sets this to True. Open, Pause, Stop, Close, MediaEnded, MediaFailed and Dispose
	''' clear it.
	''' </summary>
	Private campoSemaforoEstaReproduciendoSonido As Boolean
	''' <summary>
	''' Only Pause sets this to True. While it is set, the next Play resumes the loaded media
	''' instead of calling Open again.
	''' </summary>
	Private campoSemaforoPausa As Boolean
	Public Property NombreCompletoFicheroFI As System.IO.FileInfo

#Region "Constructores"

	Protected Sub New() 'Constructor de inicialización "protegido", usar la interfaz para definir que variables son las que cuentan
		MyBase.New()
		' The result starts out invalid, so Pause and Play do nothing until Open has run Validate
		' successfully.
		ResultadoValidacion = New System.Windows.Controls.ValidationResult(False, "Proceso [Validate] no ejecutado")
		CampoMediaPlayer = New MediaPlayer()
		NombreCompletoFicheroFI = Nothing
		campoSemaforoEstaReproduciendoSonido = False
		campoSemaforoPausa = False
	End Sub

	''' <summary>
	''' The instance has no file, so validation fails until NombreCompletoFicheroFI is assigned.
	''' </summary>
	Public Shared Function CreateNew() As UtilMediaPlayer

		Return New UtilMediaPlayer()

	End Function

	''' <summary>
	''' Unlike the public constructor, this accepts a Nothing file, and the problem only shows up
	''' when Validate runs.
	''' </summary>
	Public Shared Function Create(ByVal paramNombreFicheroFI As System.IO.FileInfo) As UtilMediaPlayer

		Dim laInstancia As UtilMediaPlayer
		laInstancia = New UtilMediaPlayer() With {
			.NombreCompletoFicheroFI = paramNombreFicheroFI
		}

		Return laInstancia

	End Function

	Public Sub New(paramNombreFicheroFI As System.IO.FileInfo)

		Me.New()

		' The parameterless constructor has already created the player when this throws.
		ArgumentNullException.ThrowIfNull(paramNombreFicheroFI, NameOf(paramNombreFicheroFI))
		Me.NombreCompletoFicheroFI = paramNombreFicheroFI

	End Sub

#End Region

#Region "Interface XXXX - Properties"

	''' <summary>
	''' This is also True before Play has ever run, not only after the media has ended.
	''' </summary>
	Public ReadOnly Property HaTerminado As Boolean
		Get
			Return Not (campoSemaforoEstaReproduciendoSonido)
		End Get
	End Property

	Public ReadOnly Property EstaReproduciendo As Boolean
		Get
			Return campoSemaforoEstaReproduciendoSonido
		End Get
	End Property

#End Region

#Region "Interface XXXX - Functions"

	Public Sub Open()

		' If validation fails, nothing is opened and both flags keep their values.
		Me.Validate()

		If (Me.ResultadoValidacion.IsValid) Then

			' FullName is an absolute path, so the Uri becomes a file URI.
			Dim elFichero As New Uri(Me.NombreCompletoFicheroFI.FullName)
			CampoMediaPlayer.Open(elFichero)
			' Play sets the playing flag.
			campoSemaforoEstaReproduciendoSonido = False
			campoSemaforoPausa = False

		End If

	End Sub

	Public Sub Pause()

		' Pause checks the last stored result and does not validate again.
		If (Me.ResultadoValidacion.IsValid) Then
			Me.CampoMediaPlayer.Pause()
			campoSemaforoEstaReproduciendoSonido = False
			campoSemaforoPausa = True
		End If

	End Sub

	Public Sub Play()

		' Playing from a fresh instance, or after Stop, Close or the end of the media, loads the
		' file again through Open.
		If (Not (campoSemaforoPausa = True)) Then
			Me.Open()
		End If

		' Runs only when Open passed validation.
		If (Me.ResultadoValidacion.IsValid) Then
			' After a Pause, the player resumes from the position where it was paused.
			Me.CampoMediaPlayer.Play()
			campoSemaforoEstaReproduciendoSonido = True
			campoSemaforoPausa = False
		End If

	End Sub

	Public Sub [Stop]()

		Me.CampoMediaPlayer.Stop()
		campoSemaforoEstaReproduciendoSonido = False
		campoSemaforoPausa = False

	End Sub

	Public Sub Close()

		' Close also clears the pause flag, so the next Play reopens the file.
		Me.CampoMediaPlayer.Stop()
		Me.CampoMediaPlayer.Close()
		campoSemaforoEstaReproduciendoSonido = False
		campoSemaforoPausa = False

	End Sub

#End Region

#Region "Funciones de gestión de eventos"

	Private Sub CampoMediaPlayer_MediaEnded(sender As Object, e As EventArgs) Handles CampoMediaPlayer.MediaEnded
		campoSemaforoEstaReproduciendoSonido = False
	End Sub

	''' <summary>
	''' Any Changed notification clears the pause flag, so the next Play reopens the file instead of
	''' resuming.
	''' </summary>
	Private Sub CampoMediaPlayer_Changed(sender As Object, e As EventArgs) Handles CampoMediaPlayer.Changed
		campoSemaforoPausa = False
	End Sub

	Private Sub CampoMediaPlayer_MediaFailed(sender As Object, e As ExceptionEventArgs) Handles CampoMediaPlayer.MediaFailed
		campoSemaforoEstaReproduciendoSonido = False
		campoSemaforoPausa = False
	End Sub

	''' <summary>
	''' Playing is set only by Play, so opening the file alone does not mark the player as playing.
	''' </summary>
	Private Sub CampoMediaPlayer_MediaOpened(sender As Object, e As EventArgs) Handles CampoMediaPlayer.MediaOpened
		' Leaves the playing flag to Play, so loading alone does not mark the player as playing.
		campoSemaforoPausa = False
	End Sub

#End Region

#Region "Interface IDataErrorInfo - Properties"

	''' <summary>
	''' Holds the result of the last Validate call, and Open replaces it each time it runs.
	''' </summary>
	Public Property ResultadoValidacion As ValidationResult

	Public Function Validate() As ValidationResult
		Me.ResultadoValidacion = AuxFuncionValidadora()
		Return Me.ResultadoValidacion
	End Function

	''' <summary>
	''' Reads the stored result without running Validate again.
	''' </summary>
	Public ReadOnly Property IsValid As Boolean
		Get
			If (Me.ResultadoValidacion Is Nothing) Then
				Return False
			Else
				Return Me.ResultadoValidacion.IsValid()
			End If
		End Get
	End Property

#End Region

#Region "Interface IDataErrorInfo - Functions"

	''' <summary>
	''' Collects one message per broken rule: a Nothing file, a blank FullName, or a missing player.
	''' With no messages it returns the shared ValidResult.
	''' </summary>
	Private Function AuxFuncionValidadora() As ValidationResult

		Dim listaErrores As List(Of String)
		listaErrores = New List(Of String)

		If (Me.NombreCompletoFicheroFI Is Nothing) Then
			listaErrores.Add($"Parámetro - Texto a [Buscar] -- ERROR - Regla de negocio, El [Nombre del fichero de música] No puede tener un valor [NULL]")
		Else
			If (String.IsNullOrWhiteSpace(Me.NombreCompletoFicheroFI.FullName)) Then
				listaErrores.Add($"Parámetro - Texto a [Buscar] -- ERROR - Regla de negocio, El [Nombre del fichero de música] No puede tener un valor [NULL], [Empty], o [WhiteSpace]")
			End If
		End If

		If (Me.CampoMediaPlayer Is Nothing) Then
			listaErrores.Add($"Parámetro - Texto a [Buscar] -- ERROR - Regla de negocio, El [Objeto interno MediaPlayer] No puede tener un valor [NULL]")
		End If


		Dim resultadoValidacion As ValidationResult
		resultadoValidacion = ValidationResult.ValidResult

		If (listaErrores.Count > 0) Then
			Dim mensajeError As String
			Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
				sw.WriteLine("----")
				' GetCurrentMethod runs inside this function, so the line names this class and
				' AuxFuncionValidadora.
				sw.WriteLine("{0} / {1} ", System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name)
				' The "F" pattern is the full date and long time in the current culture.
				sw.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))

				sw.WriteLine("----")

				sw.WriteLine($"PROBLEMAS DE VALIDACION ")

				' The count line is written only when there are several errors, for example
				' "Encontrados  2" for a Nothing file on a disposed player.
				If (listaErrores.Count > 1) Then
					sw.WriteLine("Encontrados  {0}", listaErrores.Count)
				End If

				For Each error1 In listaErrores
					sw.WriteLine(error1)
				Next

				sw.Flush()
				mensajeError = sw.ToString()
			End Using

			' The whole multi-line report becomes the ErrorContent of an invalid result.
			resultadoValidacion = New ValidationResult(False, mensajeError)
		End If

		Return resultadoValidacion

	End Function

#End Region

#Region "IDisposable Support"

	Private campoDisposedValue As Boolean

	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return campoDisposedValue
		End Get
	End Property

	''' <summary>
	''' The flag is set first, so cleanup runs once. The player is closed only for explicit
	''' disposal, but both state flags are reset in either case.
	''' </summary>
	Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

		'Está código está funcionando como una especie de Destructor, con la liberación de memoria
		If (Not (Me.campoDisposedValue)) Then

			Me.campoDisposedValue = True

			If (paramQuienMeLLama) Then

				If (Me.CampoMediaPlayer IsNot Nothing) Then
					Me.CampoMediaPlayer.Close()
					' From here on, Validate fails on the missing player, so Open and Play do
					' nothing.
					Me.CampoMediaPlayer = Nothing
				End If

				If (Me.NombreCompletoFicheroFI IsNot Nothing) Then
					Me.NombreCompletoFicheroFI = Nothing
				End If
			End If

			campoSemaforoEstaReproduciendoSonido = False
			campoSemaforoPausa = False

		End If

	End Sub

	' Visual Basic agregó este código para implementar correctamente el modelo descartable.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Ejecute el código de limpieza en el método Dispose(paramQuienMeLLama As Boolean) definido arriba.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class
End Namespace
