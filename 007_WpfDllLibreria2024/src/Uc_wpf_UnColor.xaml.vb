' Combines four single-channel editors for alpha, red, green and blue into one colour picker with
' a sample box, an #AARRGGBB text box and a combo box of named colours. A change in any channel
' bubbles up to ComponenteBaseColor_ZValueChanged, which repaints the sample, rewrites the hex
' text and raises this control's own ZValueChanged. The hex text selects a matching combo entry,
' and picking an entry writes red, green and blue back into the channels. The ARGB, RGB and brush
' properties read or set the whole colour as text or as a brush.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Public Class Uc_Wpf_UnColor
    Inherits UserControl

    ''' <summary>
    ''' Index of the combo entry that means no named colour; it stays 0 unless the constructor finds
    ''' an entry named "unnamed".
    ''' </summary>
    Private ReadOnly campoIndiceColorPorDefectoEnElComboBox As Integer = 0

    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_UnColor))

    Public Custom Event ZValueChanged As RoutedEventHandler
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
        ' Dispara el evento ZValueChanged
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' The null checks skip change notifications that arrive before every named element has been
    ''' assigned.
    ''' </summary>
    Private Sub ComponenteBaseColor_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ComponenteTrasparente.ZValueChanged, ComponenteRojo.ZValueChanged, ComponenteVerde.ZValueChanged, ComponenteAzul.ZValueChanged
        If ComponenteTrasparente Is Nothing Then Return
        If ComponenteRojo Is Nothing Then Return
        If ComponenteVerde Is Nothing Then Return
        If ComponenteAzul Is Nothing Then Return
        If TextBoxMuestraDeColor Is Nothing Then Return
        If TextBoxColorHexadecimal Is Nothing Then Return
        ' Each channel is rebuilt from its editor's hex text and the parts are joined in A, R, G,
        ' B order, so channels FF, FF, 00, 00 give #FFFF0000.
        Dim Trasparencia As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(ComponenteTrasparente.ZValueHexadecimal)
        Dim Rojo As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(ComponenteRojo.ZValueHexadecimal)
        Dim Verde As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(ComponenteVerde.ZValueHexadecimal)
        Dim Azul As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(ComponenteAzul.ZValueHexadecimal)

        TextBoxMuestraDeColor.Background = ZColorBrocha
        TextBoxColorHexadecimal.Text = $"#{Trasparencia.ZValueHexadecimalDosCaracteres}{Rojo.ZValueHexadecimalDosCaracteres}{Verde.ZValueHexadecimalDosCaracteres}{Azul.ZValueHexadecimalDosCaracteres}"
        ' Llama al método para disparar el evento
        OnValueChanged()
        ' Marking the child's event handled keeps it from bubbling further, so ancestors see only
        ' this control's ZValueChanged.
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Choosing the default entry keeps the current colour. Any other entry sets red, green and
    ''' blue but leaves alpha alone; each assignment moves a scroll bar and cascades back through
    ''' ComponenteBaseColor_ZValueChanged.
    ''' </summary>
    Private Sub ComboBoxNombresColores_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim combo As ComboBox = e.Source
        Dim colorSeleccionado As UnColor = combo.SelectedItem
        If Not combo.SelectedIndex = campoIndiceColorPorDefectoEnElComboBox Then
            ComponenteRojo.ZValueNumeroDouble = colorSeleccionado.ValorDecimalRojo
            ComponenteVerde.ZValueNumeroDouble = colorSeleccionado.ValorDecimalVerde
            ComponenteAzul.ZValueNumeroDouble = colorSeleccionado.ValorDecimalAzul
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Matches the text against each entry's ARGB hex while ignoring case, so #ffff0000 matches
    ''' #FFFF0000. The first item is skipped, and with no match the default index is selected.
    ''' </summary>
    Private Sub TextBoxColorHexadecimal_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim textBoxOrigen As TextBox = e.Source
        If textBoxOrigen IsNot Nothing Then
            Dim ValorTextoComboBox As String = textBoxOrigen.Text
            Dim encontrado As Boolean = False
            Dim indice As Integer = -1
            For Each colorDeLista As UnColor In ComboBoxNombresColores.Items
                indice += 1
                If indice > 0 AndAlso String.Equals(colorDeLista.ValorHexadecimalARgb.ToUpper, ValorTextoComboBox.ToUpper) Then
                    ComboBoxNombresColores.SelectedIndex = indice
                    encontrado = True
                    Exit For
                End If
            Next
            If Not encontrado Then ComboBoxNombresColores.SelectedIndex = campoIndiceColorPorDefectoEnElComboBox
        End If
    End Sub
    Property ZValorHexadecimalARGB As String
        Get
            If ComponenteTrasparente Is Nothing Then Return "0"
            If ComponenteRojo Is Nothing Then Return "0"
            If ComponenteVerde Is Nothing Then Return "0"
            If ComponenteAzul Is Nothing Then Return "0"
            If TextBoxColorHexadecimal Is Nothing Then Return "0"
            Return TextBoxColorHexadecimal.Text
        End Get
        Set(value As String)
            ' Blank input is ignored and a missing # is added, so 80FF0000 becomes #80FF0000.
            If String.IsNullOrWhiteSpace(value) Then Return
            If Not value.StartsWith("#"c) Then
                value = "#" & value
            End If
            Try
                value = value.ToUpper
                ' Only nine characters are accepted; the pairs starting at positions 1, 3, 5 and 7
                ' are alpha, red, green and blue, so #80FF0000 gives 80, FF, 00, 00.
                If value.Length = 9 Then
                    Dim Trasparencia As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(value.Substring(1, 2))
                    Dim Rojo As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(value.Substring(3, 2))

                    Dim Verde As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(value.Substring(5, 2))

                    Dim Azul As New Dll_Infraestructura2024.Util.Converter.ColorHexadecimalDecimalEstructura(value.Substring(7, 2))
                    value = $"#{Trasparencia.ZValueHexadecimalDosCaracteres}{Rojo.ZValueHexadecimalDosCaracteres}{Verde.ZValueHexadecimalDosCaracteres}{Azul.ZValueHexadecimalDosCaracteres}"
                    If ComponenteTrasparente Is Nothing Then Return
                    If ComponenteRojo Is Nothing Then Return
                    If ComponenteVerde Is Nothing Then Return
                    If ComponenteVerde Is Nothing Then Return
                    ' Writing each editor's hex text makes that editor normalise it, move its
                    ' scroll bar and bubble a change back here.
                    ComponenteTrasparente.ZValueHexadecimal = Trasparencia.ZValueHexadecimal
                    ComponenteRojo.ZValueHexadecimal = Rojo.ZValueHexadecimal
                    ComponenteVerde.ZValueHexadecimal = Verde.ZValueHexadecimal
                    ComponenteAzul.ZValueHexadecimal = Azul.ZValueHexadecimal
                    TextBoxMuestraDeColor.Background = ZColorBrocha
                    TextBoxColorHexadecimal.Text = $"#{Trasparencia.ZValueHexadecimalDosCaracteres}{Rojo.ZValueHexadecimalDosCaracteres}{Verde.ZValueHexadecimalDosCaracteres}{Azul.ZValueHexadecimalDosCaracteres}"
                Else
                    ' A wrong length, or a converter's exception message, is shown in the hex box
                    ' and its tooltip in place of a colour.
                    value = "Dato Erróneo [Se esperan 9 caracteres ARGB]"
                End If
            Catch ex As Exception
                value = ex.Message
            End Try
            TextBoxColorHexadecimal.Text = value
            TextBoxColorHexadecimal.ToolTip = value
        End Set
    End Property
    ''' <summary>
    ''' Strips the # and the two alpha digits and then restores the #, so #80FF0000 reads as
    ''' #FF0000; it expects the box to hold an #AARRGGBB string.
    ''' </summary>
    Property ZValorHexadecimalRGB As String
        Get
            Dim ValorRGB As String = TextBoxColorHexadecimal.Text
            ValorRGB = ValorRGB.Remove(0, 3)
            ValorRGB = "#" + ValorRGB
            Return ValorRGB
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then Return
            If Not value.StartsWith("#"c) Then
                value = "#" & value
            End If
            ' Seven characters mean #RRGGBB and get an opaque FF alpha inserted after the #, so
            ' #00FF00 becomes #FF00FF00; nine pass through unchanged; any other length only shows
            ' a message.
            Select Case value.Length
                Case 7
                    value = value.Insert(1, "FF")
                    ZValorHexadecimalARGB = value
                Case 9
                    ZValorHexadecimalARGB = value
                Case Else
                    TextBoxColorHexadecimal.Text = "Tamaño Erróneo"
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Built from the four scroll bar values; CByte rounds each double to a whole number and throws
    ''' outside 0 to 255.
    ''' </summary>
    Property ZColorBrocha As Brush
        Get
            Dim ColorBrocha As New SolidColorBrush
            Dim colorResultante As Color = Color.FromArgb(CByte(ComponenteTrasparente.ZValueNumeroDouble), CByte(ComponenteRojo.ZValueNumeroDouble), CByte(ComponenteVerde.ZValueNumeroDouble), CByte(ComponenteAzul.ZValueNumeroDouble))
            ColorBrocha.Color = colorResultante
            Return ColorBrocha
        End Get
        Set(value As Brush)
            ' A SolidColorBrush's ToString gives #AARRGGBB, nine characters, which the RGB setter
            ' hands on to the ARGB setter.
            ZValorHexadecimalRGB = value.ToString
        End Set
    End Property
    Public Sub New()

        InitializeComponent()
        ' The combo is refilled from ColeccionColores, then the default index is found by a
        ' case-insensitive match on the English name "unnamed"; with no such entry it stays 0.
        ComboBoxNombresColores.Items.Clear()
        Dim coleccionColores As New ColeccionColores
        For Each colorDeColeccion As UnColor In coleccionColores
            ComboBoxNombresColores.Items.Add(colorDeColeccion)
        Next colorDeColeccion
        ComboBoxNombresColores.SelectedIndex = 0
        Dim indice As Integer = -1
        For Each colorDeLista As UnColor In ComboBoxNombresColores.Items
            indice += 1
            If colorDeLista.NombreIngles.ToLower = "unnamed" Then
                campoIndiceColorPorDefectoEnElComboBox = indice
                ComboBoxNombresColores.SelectedIndex = campoIndiceColorPorDefectoEnElComboBox
                Exit For
            End If
        Next
        ' The scroll bar starts at 0, so setting 0 alone would raise nothing; going to 1 and back
        ' forces one change cascade that fills the sample and the hex text.
        ComponenteRojo.ZValueNumeroDouble = 1
        ComponenteRojo.ZValueNumeroDouble = 0
    End Sub
End Class
