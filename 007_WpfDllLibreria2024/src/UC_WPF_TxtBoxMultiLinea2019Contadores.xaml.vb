' Wraps an inner text box, ControlLocalTextBox, and exposes it through IMyTextBox by forwarding
' most properties and methods to it. Each time the inner box reports a value change, the control
' recounts the characters, words and lines of the text and writes them into three text blocks.
' When ZColorearContadores is set, it also colours those blocks by size thresholds. It then raises
' its own bubbling ZValueChanged routed event, so outer code listens to this control rather than
' to the inner box.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Text.RegularExpressions
Partial Public Class Uc_Wpf_TxtBoxMultiLinea2019Contadores
    Inherits UserControl
    Implements IMyTextBox

	''' <summary>
	''' The event is registered once per type, with this control as owner and bubbling routing, so
	''' handlers on ancestor elements also receive it.
	''' </summary>
	Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxMultiLinea2019Contadores))

	''' <summary>
	''' When False, ContadorDeCaracteres leaves the counter backgrounds untouched and only refreshes
	''' text and tooltips.
	''' </summary>
	Public Property ZColorearContadores As Boolean = False

	Public Sub ZAppendLine(paramTextoQueSeAñade As String)
		If ControlLocalTextBox Is Nothing Then
			Exit Sub
		End If
		ControlLocalTextBox.ZAppendLine(paramTextoQueSeAñade)
	End Sub

	''' <summary>
	''' Adding and removing handlers goes through the routed-event store of the base element. The
	''' RaiseEvent block is empty, so the event is raised through OnValueChanged.
	''' </summary>
	Public Custom Event ZValueChanged As RoutedEventHandler Implements IMyTextBox.ZValueChanged
		AddHandler(value As RoutedEventHandler)
			MyBase.AddHandler(ZValueChangedEventArgs, value)
		End AddHandler
		RemoveHandler(value As RoutedEventHandler)
			MyBase.RemoveHandler(ZValueChangedEventArgs, value)
		End RemoveHandler
		RaiseEvent(sender As Object, e As EventArgs)
		End RaiseEvent
	End Event

	Protected Sub OnValueChanged()
		MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
	End Sub

	''' <summary>
	''' The counters are refreshed before the outer event is raised, so listeners already see
	''' updated counts. Setting Handled stops the inner event from bubbling further up the tree.
	''' </summary>
	Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
		ContadorDeCaracteres()
		OnValueChanged()
		e.Handled = True
	End Sub

	Private Sub ContadorDeCaracteres()
		If ControlLocalTextBox Is Nothing Then
			Exit Sub
		End If
		' 1) Contador de caracteres:
		Dim lCaracteres As Integer = ZText.Length

		' 2) Contador de palabras
		' 2.1) Metodo 1 
		Dim lPalabras As Integer = Regex.Matches(ZText, "[\w]+").Count '  ---> Es mas preciso
		If lPalabras < 0 Then
			lPalabras = 0
		End If

		' 3) Contador de lineas			

		Dim Delimitador = New String() {Environment.NewLine}
		' Blank lines are dropped by RemoveEmptyEntries, so "a" + NewLine + NewLine + "b" counts 2
		' lines.
		Dim lLineas As Integer = Me.ControlLocalTextBox.ZText.Split(Delimitador, StringSplitOptions.RemoveEmptyEntries).Length
		' Empty text is forced to zero lines.
		If ZText.Length = 0 Then
			lLineas = 0
		End If
		If lLineas < 0 Then
			lLineas = 0
		End If

		' 4) Volcar informacion sobre la interface del usuario ( lo que ve en pantalla)

		TextBlockContadorCaracteres.ToolTip = "Número de caracteres del cuadro de texto"
		TextBlockContadorPalabras.ToolTip = "Número de palabras del cuadro de texto"
		TextBlockContadorLineas.ToolTip = "Número de líneas del cuadro de texto"

		If ZColorearContadores = True Then

			' The background is reset to white first, so a colour from a larger earlier count is
			' cleared when the count drops.
			TextBlockContadorCaracteres.Background = Brushes.White
			TextBlockContadorCaracteres.ToolTip = "Número de caracteres del cuadro de texto"


			' The checks run in rising order and are not exclusive, so the last threshold passed
			' wins. For example, 130 characters turns PaleGreen and then Yellow, and keeps the 125
			' tooltip. With 260 characters the background ends DarkOrange, but the tooltip stays
			' the one set above 200, because the 250 and 350 checks change only the colour.
			If lCaracteres > 55 Then
				TextBlockContadorCaracteres.Background = Brushes.PaleGreen
				TextBlockContadorCaracteres.ToolTip = "Sobrepasa el numero de caracteres recomendado por Google (55)"

			End If
			If lCaracteres > 125 Then
				TextBlockContadorCaracteres.Background = Brushes.Yellow
				TextBlockContadorCaracteres.ToolTip = "Sobrepasa el numero de caracteres recomendado por Google (125)"

			End If
			If lCaracteres > 200 Then
				TextBlockContadorCaracteres.Background = Brushes.Cyan
				TextBlockContadorCaracteres.ToolTip = "Número de caracteres excesivo"
			End If
			If lCaracteres > 250 Then
				TextBlockContadorCaracteres.Background = Brushes.DarkOrange

			End If
			If lCaracteres > 350 Then
				TextBlockContadorCaracteres.Background = Brushes.Red

			End If


			TextBlockContadorPalabras.Background = Brushes.White
			TextBlockContadorPalabras.ToolTip = "Número de palabras del cuadro de texto"


			' The same limits as for characters are used here. The word tooltip changes only above
			' 250.
			If lPalabras > 55 Then
				TextBlockContadorPalabras.Background = Brushes.PaleGreen

			End If
			If lPalabras > 125 Then
				TextBlockContadorPalabras.Background = Brushes.Yellow

			End If
			If lPalabras > 200 Then
				TextBlockContadorPalabras.Background = Brushes.Cyan
			End If
			If lPalabras > 250 Then
				TextBlockContadorPalabras.Background = Brushes.DarkOrange
				TextBlockContadorPalabras.ToolTip = "Número de palabras Excesivo"

			End If
			If lPalabras > 350 Then
				TextBlockContadorPalabras.Background = Brushes.Red

			End If

		End If

		' The count is right-aligned in a fixed width with group separators, so 1234 shows as "
		' 1,234 ", using the current culture's separator.
		TextBlockContadorCaracteres.Text = String.Format(" {0,5:#,##0} ", lCaracteres)
		TextBlockContadorPalabras.Text = String.Format(" {0,4:#,##0} ", lPalabras)
		' The line count has no group separator and pads to three places, so 0 shows as "  0".
		TextBlockContadorLineas.Text = String.Format(" {0,3:##0} ", lLineas)

	End Sub

	Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
		Get
			Return ControlLocalTextBox.ZSpellCheck
		End Get
		Set(value As Boolean)
			ControlLocalTextBox.ZSpellCheck = value
		End Set
	End Property

	Public Property ZText As String Implements IMyTextBox.ZText
		Get
			' When the inner box does not exist, the guarded members return neutral defaults
			' (empty text, False, 0, NoWrap) and their setters do nothing.
			If ControlLocalTextBox Is Nothing Then
				Return String.Empty
			End If
			Return ControlLocalTextBox.ZText

		End Get
		Set(value As String)
			If ControlLocalTextBox Is Nothing Then
				Exit Property
			End If
			ControlLocalTextBox.ZText = value
		End Set
	End Property

	Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
		Get
			If ControlLocalTextBox Is Nothing Then
				Return False
			End If
			Return ControlLocalTextBox.ZIsReadOnly
		End Get
		Set(value As Boolean)
			If ControlLocalTextBox Is Nothing Then
				Exit Property
			End If
			ControlLocalTextBox.ZIsReadOnly = value
		End Set
	End Property

	Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
		Get
			Return ControlLocalTextBox.ZBackground
		End Get
		Set(value As Brush)
			ControlLocalTextBox.ZBackground = value
		End Set
	End Property

	Public Property ZForeground As Brush Implements IMyTextBox.ZForeground
		Get
			Return ControlLocalTextBox.ZForeground
		End Get
		Set(value As Brush)
			ControlLocalTextBox.ZForeground = value
		End Set
	End Property

	Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
		Get
			Return ControlLocalTextBox.ZSelectedText
		End Get
		Set(value As String)
			ControlLocalTextBox.ZSelectedText = value
		End Set
	End Property

	Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
		Get
			If ControlLocalTextBox Is Nothing Then
				Return 0
			End If
			Return ControlLocalTextBox.ZSelectionStart
		End Get
		Set(value As Integer)
			ControlLocalTextBox.ZSelectionStart = value
		End Set
	End Property

	Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
		Get
			If ControlLocalTextBox Is Nothing Then
				Return 0
			End If
			Return ControlLocalTextBox.ZSelectionLength
		End Get
		Set(value As Integer)
			ControlLocalTextBox.ZSelectionLength = value
		End Set
	End Property

	Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
		Get
			If ControlLocalTextBox Is Nothing Then
				Return TextWrapping.NoWrap
			End If
			Return ControlLocalTextBox.ZTextWrapping
		End Get
		Set(value As TextWrapping)
			ControlLocalTextBox.ZTextWrapping = value
		End Set
	End Property

	Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
		If ControlLocalTextBox Is Nothing Then
			Exit Sub
		End If
		ControlLocalTextBox.ZScrollToEnd()
	End Sub

	Public Sub ZClear() Implements IMyTextBox.ZClear
		If ControlLocalTextBox Is Nothing Then
			Exit Sub
		End If
		ControlLocalTextBox.ZClear()
	End Sub

	Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
		ControlLocalTextBox.ZCopyAll()

	End Sub

	Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
		If ControlLocalTextBox Is Nothing Then
			Exit Sub
		End If
		ControlLocalTextBox.ZSelectAll()
	End Sub

	''' <summary>
	''' Clears the text. This goes through the inner box's ZClear, so any change notification comes
	''' from that box.
	''' </summary>
	Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
		ControlLocalTextBox.ZClear()
	End Sub
	''' <summary>
	''' The delete command is enabled only while the text is non-empty.
	''' </summary>
	Private Sub MenuEdicionDeleteCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
		If Me.ZText.Length > 0 Then
			e.CanExecute = True
		Else
			e.CanExecute = False
		End If

	End Sub

End Class
