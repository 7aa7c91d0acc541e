' Backs a modeless find-and-replace dialog that does no searching itself: its commands only raise
' events, and the listener reads the search text, replacement text, direction and case option
' through the public properties. On initialization it restores size, position, topmost and window
' state from an INI file, and on closing it writes them back. The INI file is named after the
' running module without its extension, and the section is named after this class. The cancel
' command hides the window instead of closing it, so the same instance can be shown again with its
' fields intact.
Imports Dll_Infraestructura2024.Util
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports Dll_Infraestructura2024.Util.Ini

	Public Class WindowMenuEdicionBuscarDialog
		Sub New()

			MyBase.New()
			InitializeComponent()
		End Sub

		'**********************************************************************************************************************************************************
		'** 1.1.000.030: Código de inicio/cierre y lectura/grabación de datos de ventana en ".ini"
		'**********************************************************************************************************************************************************
		Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

			'*******************************************************************************************************************************
			' Inicialización controles
			'*******************************************************************************************************************************
			InicializacionCamposFormulario()

			'*******************************************************************************************************************************
			' Lee datos ventana de ini
			'*******************************************************************************************************************************
			LeerDatosVentanaDeIni()

		End Sub

		Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

			GuardarDatosVentanaEnIni()

		End Sub

		''' <summary>
		''' Runs before the INI values are read, so anything set here can still be overridden by the
		''' saved window data.
		''' </summary>
		Private Sub InicializacionCamposFormulario()
		End Sub

		''' <summary>
		''' Restores the window from the INI section of this class. A missing key falls back to the
		''' default given to each getter. Any exception is reported in a message box and swallowed,
		''' so the window still opens with its XAML layout.
		''' </summary>
		Private Sub LeerDatosVentanaDeIni()

			Try

				' GetCurrentMethod().Module.Name is the module's file name, so a module file
				' "X.dll" gives the INI name "X". The save method builds the same pair, so both
				' read and write one file and section.
				Dim ZIniName As String = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod().Module.Name)
				Dim ZZTAG As String = MethodInfo.GetCurrentMethod().DeclaringType.Name

				Using LNewIniFile As New IniFile(ZIniName)

					' Left defaults to 0, so a missing entry or a saved Left of 0 or less keeps
					' the XAML size and position untouched.
					If LNewIniFile.GetDouble(ZZTAG, "Left", 0) > 0 Then
						' When the dialog is centred on its owner, WPF's centring wins and only
						' the saved size is applied.
						If Not MyBase.WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner Then
							MyBase.Left = LNewIniFile.GetDouble(ZZTAG, "Left", 0)
							MyBase.Top = LNewIniFile.GetDouble(ZZTAG, "Top", 0)
						End If

						MyBase.Width = LNewIniFile.GetDouble(ZZTAG, "Width", 0)
						MyBase.Height = LNewIniFile.GetDouble(ZZTAG, "Height", 0)

					End If

					' Topmost and WindowState are applied even when no position was saved. The
					' stored integer maps onto WindowState: 0 Normal, 1 Minimized, 2 Maximized.
					MyBase.Topmost = LNewIniFile.GetBoolean(ZZTAG, "Topmost", False)
					MyBase.WindowState = CType(LNewIniFile.GetInt32(ZZTAG, "WindowState", 0), WindowState)

				End Using

			Catch ex As Exception

				Dim ZErrTitle As String = "Error"
				Dim ZErrMsg As String

				Using LSWriter As New System.IO.StringWriter()

					' The header names module, class and method, so the message identifies which
					' of the two INI routines failed.
					LSWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodInfo.GetCurrentMethod().Module.Name, MethodInfo.GetCurrentMethod().DeclaringType.Name, MethodInfo.GetCurrentMethod().Name)
					LSWriter.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
					LSWriter.WriteLine("Error no previsto.")
					LSWriter.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
					LSWriter.WriteLine("En principio, se puede ignorar este error ")
					LSWriter.WriteLine("Mensaje de error del sistema:")
					LSWriter.WriteLine("[{0}]", ex.Message)

					LSWriter.WriteLine("/Eof")
					LSWriter.Flush()
					ZErrMsg = LSWriter.ToString()

				End Using

				Dim ZErrButton As MessageBoxButton = MessageBoxButton.OK
				Dim ZErrIcon As MessageBoxImage = MessageBoxImage.Error
				Dim ZErrResult As MessageBoxResult = MessageBoxResult.OK
				Dim ZErrOptions As MessageBoxOptions = MessageBoxOptions.None

				Dim ZErrBoxResult As MessageBoxResult = MessageBox.Show(ZErrMsg, ZErrTitle, ZErrButton, ZErrIcon, ZErrResult, ZErrOptions)

			End Try

		End Sub

		''' <summary>
		''' Writes the window geometry to the same file and section the load routine reads. It is
		''' called only from Closing. Hide does not raise Closing, so a cancelled dialog writes
		''' nothing until it is really closed. Failures are shown and swallowed, so closing is never
		''' blocked.
		''' </summary>
		Private Sub GuardarDatosVentanaEnIni()

			Try

				Dim ZIniName As String = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod().Module.Name)
				Dim ZZTAG As String = MethodInfo.GetCurrentMethod().DeclaringType.Name

				Using LNewFileIni As New IniFile(ZIniName)

					' Outside the Normal state, Left/Top/Width/Height describe the maximized or
					' minimized window. RestoreBounds holds the normal-state rectangle instead, so
					' a maximized window saves the size it will return to when restored.
					If MyBase.WindowState = WindowState.Normal Then
						LNewFileIni.WriteValue(ZZTAG, "Left", MyBase.Left)
						LNewFileIni.WriteValue(ZZTAG, "Top", MyBase.Top)
						LNewFileIni.WriteValue(ZZTAG, "Width", MyBase.Width)
						LNewFileIni.WriteValue(ZZTAG, "Height", MyBase.Height)
					Else
						LNewFileIni.WriteValue(ZZTAG, "Left", MyBase.RestoreBounds.Left)
						LNewFileIni.WriteValue(ZZTAG, "Top", MyBase.RestoreBounds.Top)
						LNewFileIni.WriteValue(ZZTAG, "Width", MyBase.RestoreBounds.Width)
						LNewFileIni.WriteValue(ZZTAG, "Height", MyBase.RestoreBounds.Height)
					End If

					LNewFileIni.WriteValue(ZZTAG, "Topmost", MyBase.Topmost)
					' Minimized is stored as Normal, so the next load never opens the dialog
					' minimized; Maximized (2) is kept as is.
					LNewFileIni.WriteValue(ZZTAG, "WindowState", CInt(If(MyBase.WindowState = WindowState.Minimized, WindowState.Normal, MyBase.WindowState)).ToString())

					' Flush is called before the Using block disposes the IniFile.
					LNewFileIni.Flush()

				End Using

			Catch ex As Exception

				Dim ZErrTitle As String = "Error"
				Dim ZErrMsg As String

				Using LSWriter As New System.IO.StringWriter()

					LSWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodInfo.GetCurrentMethod().Module.Name, MethodInfo.GetCurrentMethod().DeclaringType.Name, MethodInfo.GetCurrentMethod().Name)
					LSWriter.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
					LSWriter.WriteLine("Error no previsto.")
					LSWriter.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
					LSWriter.WriteLine("En principio, se puede ignorar este error ")
					LSWriter.WriteLine("Mensaje de error del sistema:")
					LSWriter.WriteLine("[{0}]", ex.Message)
					LSWriter.WriteLine("/Eof")
					LSWriter.Flush()
					ZErrMsg = LSWriter.ToString()

				End Using

				Dim ZErrButton As MessageBoxButton = MessageBoxButton.OK
				Dim ZErrIcon As MessageBoxImage = MessageBoxImage.Error
				Dim ZErrResult As MessageBoxResult = MessageBoxResult.OK
				Dim ZErrOptions As MessageBoxOptions = MessageBoxOptions.None

				Dim ZErrBoxResult As MessageBoxResult = MessageBox.Show(ZErrMsg, ZErrTitle, ZErrButton, ZErrIcon, ZErrResult, ZErrOptions)

			End Try

		End Sub

		'**********************************************************************************************************************************************************
		'** 1.1.000.030: Control eventos de interface usuario
		'**********************************************************************************************************************************************************
		Public Event ZButtonBuscarSiguientePulsado As EventHandler(Of EventArgs)
		''' <summary>
		''' Both overloads raise the same event. The parameterless one, used by the command
		''' handlers, sends Me with an empty EventArgs.
		''' </summary>
		Protected Sub ZOnButtonBuscarSiguientePulsado(ByVal sender As Object, ByVal e As TextChangedEventArgs)
			RaiseEvent ZButtonBuscarSiguientePulsado(sender, e)
		End Sub
		Protected Sub ZOnButtonBuscarSiguientePulsado()
			RaiseEvent ZButtonBuscarSiguientePulsado(Me, New EventArgs())
		End Sub

		Public Event ZButtonCancelarPulsado As EventHandler(Of EventArgs)
		Protected Sub ZOnButtonCancelarPulsado(ByVal sender As Object, ByVal e As TextChangedEventArgs)
			RaiseEvent ZButtonCancelarPulsado(sender, e)
		End Sub
		Protected Sub ZOnButtonCancelarPulsado()
			RaiseEvent ZButtonCancelarPulsado(Me, New EventArgs())
		End Sub

		Public Event ZButtonReemplazarPulsado As EventHandler(Of EventArgs)
		Protected Sub ZOnButtonReemplazarPulsado(ByVal sender As Object, ByVal e As TextChangedEventArgs)
			RaiseEvent ZButtonReemplazarPulsado(sender, e)
		End Sub
		Protected Sub ZOnButtonReemplazarPulsado()
			RaiseEvent ZButtonReemplazarPulsado(Me, New EventArgs())
		End Sub

		Public Event ZButtonReemplazarTodoPulsado As EventHandler(Of EventArgs)
		Protected Sub ZOnButtonReemplazarTodoPulsado(ByVal sender As Object, ByVal e As TextChangedEventArgs)
			RaiseEvent ZButtonReemplazarTodoPulsado(sender, e)
		End Sub
		Protected Sub ZOnButtonReemplazarTodoPulsado()
			RaiseEvent ZButtonReemplazarTodoPulsado(Me, New EventArgs())
		End Sub

		'**********************************************************************************************************************************************************
		'** 1.1.000: Gestion propiedades ventana
		'**********************************************************************************************************************************************************

		Public Enum DireccionDeBusquedaEnum

			Arriba

			Abajo

		End Enum

		''' <summary>
		''' Reflects the two radio buttons; only RadioButtonArriba is read.
		''' </summary>
		Public Property ZDireccionDeBusqueda() As DireccionDeBusquedaEnum

			Get
				' IsChecked is a Boolean?, so only True selects Arriba. False or Nothing both
				' report Abajo.
				Select Case RadioButtonArriba.IsChecked
					Case True
						Return DireccionDeBusquedaEnum.Arriba
					Case Else
						Return DireccionDeBusquedaEnum.Abajo
				End Select
			End Get
			Set(value As DireccionDeBusquedaEnum)
				' Each branch sets both buttons explicitly, so they stay consistent even if they
				' do not share a group. A value outside the enum matches no Case and leaves them
				' unchanged.
				Select Case value
					Case DireccionDeBusquedaEnum.Arriba
						RadioButtonArriba.IsChecked = True
						RadioButtonAbajo.IsChecked = False
					Case DireccionDeBusquedaEnum.Abajo
						RadioButtonArriba.IsChecked = False
						RadioButtonAbajo.IsChecked = True
				End Select
			End Set

		End Property

		''' <summary>
		''' Getter and setter both trim and map whitespace-only text to String.Empty. For example "
		''' casa " becomes "casa" and "   " becomes "". Leading or trailing spaces can therefore
		''' never be part of the searched text.
		''' </summary>
		Public Property ZTextoABuscar() As String

			Get
				If String.IsNullOrWhiteSpace(TextBoxBuscar.Text) Then
					Return String.Empty
				End If

				Return TextBoxBuscar.Text.Trim()
			End Get
			Set(value As String)
				If String.IsNullOrWhiteSpace(value) Then
					TextBoxBuscar.Text = String.Empty
				Else
					TextBoxBuscar.Text = value.Trim()
				End If
			End Set

		End Property

		''' <summary>
		''' Same trimming rules as the search text, so an empty replacement is reported as
		''' String.Empty, never Nothing.
		''' </summary>
		Public Property ZTextoAReemplazar() As String

			Get
				If String.IsNullOrWhiteSpace(TextBoxReemplazar.Text) Then
					Return String.Empty
				End If

				Return TextBoxReemplazar.Text.Trim()
			End Get
			Set(value As String)
				If String.IsNullOrWhiteSpace(value) Then
					TextBoxReemplazar.Text = String.Empty
				Else
					TextBoxReemplazar.Text = value.Trim()
				End If
			End Set

		End Property

		''' <summary>
		''' Nullable so the check box's indeterminate state passes through unchanged; callers must
		''' decide how Nothing is treated.
		''' </summary>
		Public Property ZCoincidirMayusculasYMinusculas() As Boolean?

			Get
				Return CheckBoxCoincidirMayusculasYMinusculas.IsChecked
			End Get
			Set(value As Boolean?)
				CheckBoxCoincidirMayusculasYMinusculas.IsChecked = value
			End Set

		End Property

		'**********************************************************************************************************************************************************
		'** 1.1.000.080: Control manejadores comandos
		'**********************************************************************************************************************************************************

		' -----------*********************************************************************************************************************
		' ---------** buscar siguiente
		' -----------*********************************************************************************************************************
		Private Sub MenuEdicionBuscarSiguienteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

			' Only notifies the listener; the search itself and any use of direction or case
			' option happen in the event handler.
			ZOnButtonBuscarSiguientePulsado()
			e.Handled = True

		End Sub

		Private Sub MenuEdicionBuscarSiguienteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

			' Enabled only when the raw search box holds a non-whitespace character, matching the
			' point at which ZTextoABuscar stops returning String.Empty.
			e.CanExecute = Not String.IsNullOrWhiteSpace(TextBoxBuscar.Text)
			e.Handled = True

		End Sub

		' -----------*********************************************************************************************************************
		' ---------** reemplazar
		' -----------*********************************************************************************************************************
		Private Sub MenuEdicionReemplazarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

			ZOnButtonReemplazarPulsado()
			e.Handled = True

		End Sub

		Private Sub MenuEdicionReemplazarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

			' Requires both boxes to be non-blank, so a replace with empty replacement text cannot
			' be triggered through this command.
			If Not String.IsNullOrWhiteSpace(TextBoxReemplazar.Text) AndAlso Not String.IsNullOrWhiteSpace(TextBoxBuscar.Text) Then
				e.CanExecute = True
			Else
				e.CanExecute = False
			End If
			e.Handled = True

		End Sub

		' -----------*********************************************************************************************************************
		' ---------** reemplazar todo
		' -----------*********************************************************************************************************************
		Private Sub MenuEdicionReemplazarTodoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

			ZOnButtonReemplazarTodoPulsado()
			e.Handled = True

		End Sub

		Private Sub MenuEdicionReemplazarTodoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

			' Same condition as the single replace, so both replace commands are enabled and
			' disabled together.
			If Not String.IsNullOrWhiteSpace(TextBoxReemplazar.Text) AndAlso Not String.IsNullOrWhiteSpace(TextBoxBuscar.Text) Then
				e.CanExecute = True
			Else
				e.CanExecute = False
			End If
			e.Handled = True

		End Sub

		' -----------*********************************************************************************************************************
		' ---------** cancelar
		' -----------*********************************************************************************************************************
		Private Sub MenuEdicionCancelarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

			' The event is raised before Hide, so listeners still see the dialog visible and can
			' read its properties. Hide keeps the instance alive for reuse, and Closing is not
			' raised.
			ZOnButtonCancelarPulsado()
			Me.Hide()

			e.Handled = True

		End Sub

		Private Sub MenuEdicionCancelarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

			' Always enabled, so Esc and the cancel button work even with empty fields.
			e.CanExecute = True

		End Sub

		' -----------*********************************************************************************************************************
		' ---------** ayuda
		' -----------*********************************************************************************************************************
		Private Sub MenuEdicionAyudaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

			Dim ZCaption As String = "Ayuda ventana buscar"
			Dim ZMsg As String

			Using LSWriter As New StringWriter()
				' {0,-20} left-aligns the action name in 20 characters and {1,10} right-aligns the
				' keys in 10. For example "Buscar" is padded with 14 spaces, and " [F3]" (5
				' characters) gets 5 leading spaces. Lines line up only in a fixed-width font.
				LSWriter.WriteLine("{0,-20} - {1,10}", "Buscar", " [Ctrl + F]")
				LSWriter.WriteLine("{0,-20} - {1,10}", "Buscar Siguiente", " [F3]")
				LSWriter.WriteLine("{0,-20} - {1,10}", "Buscar anterior", " [Shift + F3]")
				LSWriter.WriteLine("{0,-20} - {1,10}", "Reemplazar(uno)", " [Ctrl + H]")
				LSWriter.WriteLine("{0,-20} - {1,10}", "Reemplazar todo", " [Ctrl + Shift + H]")
				LSWriter.WriteLine("{0,-20} - {1,10}", "Cancelar", " [Alt + F4] [Esc]")
				LSWriter.Flush()
				ZMsg = LSWriter.ToString()
			End Using

			Dim button As MessageBoxButton = MessageBoxButton.OK
			Dim icon As MessageBoxImage = MessageBoxImage.Information
			Dim [Result] As MessageBoxResult = System.Windows.MessageBoxResult.OK
			Dim ZZOptions As MessageBoxOptions = MessageBoxOptions.None

			Dim messageBoxResult As MessageBoxResult = MessageBox.Show(ZMsg, ZCaption, button, icon, [Result], ZZOptions)

			' The modal message box takes focus away, so focus is handed back to the dialog before
			' the command is marked handled.
			Me.Focus()
			e.Handled = True

		End Sub

		Private Sub MenuEdicionAyudaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

			' Always available, independent of the text fields.
			e.CanExecute = True

		End Sub


	End Class
