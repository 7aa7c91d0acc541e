' Provides a modal WPF dialog for choosing a font family, style, weight and size, and previews the
' choice on the sample text box TextBoxMuestra. The constructor fills the family, style and weight
' lists and selects defaults. Each list's SelectionChanged handler copies the chosen value onto
' the sample, and the public Z properties read their values back from it; their setters only
' select list items, so the handlers make the actual change. Callers set the Z properties before
' ShowDialog and read them after a True result, while window position, size, Topmost and state are
' loaded from an INI file on initialization and saved back on closing.
Imports Dll_Infraestructura2024.Util
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Lanzar

Public Class WindowFuentesDialog

    ''' <summary>
    ''' Restores the saved geometry when the window finishes initializing, so the stored size and
    ''' position are in place before it is first shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Saving on Closing covers Aceptar, Cancelar and any other close, because each of them ends in
    ''' Close and raises this event.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The INI file is named after the module holding this code, without its extension, and
            ' the section is the declaring class name. GuardarDatosVentanaEnIni derives both the
            ' same way, so reading and writing meet in one file and section.
            Dim NombreArchivoSinExtension As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim SeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using objFicheroIni As IniFile = New IniFile(NombreArchivoSinExtension)
                Dim PosicionLeft As Double = objFicheroIni.GetDouble(SeccionIni, "Left", 0)
                ' Left also marks whether data was saved. A stored Left of zero or less, including
                ' the default 0 when the key is missing, skips restoring both position and size
                ' and leaves the XAML values.
                If PosicionLeft > 0 Then
                    'Si el parametro [WindowStartupLocation] se ha puesto con el valor [CenterScreen]
                    '   NO modifiquemos los valores [Left] y [Top] ya que quedan cantelado por el propio sistema.
                    If Not Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen Then
                        Me.Left = objFicheroIni.GetDouble(SeccionIni, "Left", 0)
                        Me.Top = objFicheroIni.GetDouble(SeccionIni, "Top", 0)
                    End If
                    ' Width and Height are restored even for a centered window, so only the
                    ' location is left to the system.
                    Me.Width = objFicheroIni.GetDouble(SeccionIni, "Width", 0)
                    Me.Height = objFicheroIni.GetDouble(SeccionIni, "Height", 0)
                End If
                Me.Topmost = objFicheroIni.GetBoolean(SeccionIni, "Topmost", False)
                ' The stored integer is assigned straight to the WindowState enum, where 0 (the
                ' default) is Normal; the saving code never stores Minimized.
                Me.WindowState = objFicheroIni.GetInt32(SeccionIni, "WindowState", 0)
            End Using
        Catch ex As Exception
            ' Any failure while reading is shown in a message box and then swallowed, so a missing
            ' or damaged INI does not stop the window from opening. The message carries the
            ' module, class and method names, the UTC time and the exception message.
            Dim CaptionError As String = "Error"
            Dim TextoError As String
            Using swTextoError = New StringWriter()
                swTextoError.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                swTextoError.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                swTextoError.WriteLine("Error no previsto.")
                swTextoError.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                swTextoError.WriteLine("En principio, se puede ignorar este error ")
                swTextoError.WriteLine("Mensaje de error del sistema:")
                swTextoError.WriteLine("[{0}]", ex.Message)
                swTextoError.WriteLine("/Eof")
                swTextoError.Flush()
                TextoError = swTextoError.ToString
            End Using
            Dim Sm As MessageBoxResult = MessageBox.Show(TextoError, CaptionError, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim NombreArchivoSinExtension As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim SeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using objFicheroIni As IniFile = New IniFile(NombreArchivoSinExtension)

                'Con este truquito, ponemos SIEMPRE el WindowState a [Normal] en el archivo de INI, 
                'evitando los problemas que da, MINIMIZAR o MAXIMIZAR la ventana.
                If Me.WindowState = WindowState.Normal Then
                    ' In Normal state the live Left, Top, Width and Height are the bounds to keep.
                    objFicheroIni.WriteValue(SeccionIni, "Left", Me.Left)
                    objFicheroIni.WriteValue(SeccionIni, "Top", Me.Top)
                    objFicheroIni.WriteValue(SeccionIni, "Width", Me.Width)
                    objFicheroIni.WriteValue(SeccionIni, "Height", Me.Height)
                Else
                    ' When maximized or minimized, RestoreBounds supplies the rectangle the window
                    ' returns to in Normal state. For example, a maximized window saves its
                    ' pre-maximize bounds and state 2, so reopening sets those bounds first and
                    ' then maximizes.
                    objFicheroIni.WriteValue(SeccionIni, "Left", Me.RestoreBounds.Left)
                    objFicheroIni.WriteValue(SeccionIni, "Top", Me.RestoreBounds.Top)
                    objFicheroIni.WriteValue(SeccionIni, "Width", Me.RestoreBounds.Width)
                    objFicheroIni.WriteValue(SeccionIni, "Height", Me.RestoreBounds.Height)
                End If

                objFicheroIni.WriteValue(SeccionIni, "Topmost", Me.Topmost)
                ' Minimized (1) is written as Normal (0) and Maximized stays 2. The value is
                ' stored as the enum's integer text, which matches GetInt32 on reading.
                objFicheroIni.WriteValue(SeccionIni, "WindowState", CInt(If(Me.WindowState = WindowState.Minimized, WindowState.Normal, Me.WindowState)).ToString)
                objFicheroIni.Flush()

            End Using
        Catch ex As Exception
            ' Write failures are likewise only reported, so the window still closes.
            Dim CaptionError As String = "Error"
            Dim TextoError As String
            Using swTextoError = New StringWriter()
                swTextoError.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                swTextoError.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                swTextoError.WriteLine("Error no previsto.")
                swTextoError.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                swTextoError.WriteLine("En principio, se puede ignorar este error ")
                swTextoError.WriteLine("Mensaje de error del sistema:")
                swTextoError.WriteLine("[{0}]", ex.Message)
                swTextoError.WriteLine("/Eof")
                swTextoError.Flush()
                TextoError = swTextoError.ToString
            End Using
            Dim Sm As MessageBoxResult = MessageBox.Show(TextoError, CaptionError, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)
        ' Setting DialogResult gives ShowDialog its return value; True is the caller's signal to
        ' copy the Z properties back to its own control.
        Me.DialogResult = True
        Me.Close()
    End Sub
    Private Sub ButtonCancelar_Click(sender As Object, e As RoutedEventArgs)
        ' False tells the caller to keep its original font, and the Closing handler still saves
        ' the window geometry.
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds two help texts, a code sample for developers and a description for users, and hands
    ''' each in turn to WpfLanzarNotepad.MostarTextoToNotePad, the developer text first.
    ''' </summary>
    Private Sub MenuAyudaAyuda_Click(sender As Object, e As RoutedEventArgs)
        'Para el programador
        Using swAyudaDesarrolo = New StringWriter
            swAyudaDesarrolo.WriteLine("")
            swAyudaDesarrolo.WriteLine(" '   --------------------------- ")
            swAyudaDesarrolo.WriteLine(" '   [Ayuda para el programador] ")
            swAyudaDesarrolo.WriteLine(" '   --------------------------- ")
            ' The sample shows the required order: assign the Z properties before ShowDialog so
            ' the lists open on the caller's font, then read them back only when the result is
            ' True.
            swAyudaDesarrolo.WriteLine(" '        ' Instanciar el dialogo")
            swAyudaDesarrolo.WriteLine(" '        Dim objDialog As New WindowFuentesDialog")
            swAyudaDesarrolo.WriteLine(" '")
            swAyudaDesarrolo.WriteLine(" '        ' parar al dialogo los valores que se van a modificar en el TextBox")
            swAyudaDesarrolo.WriteLine(" '        objDialog.ZFontFamily = TextBoxOriginal.FontFamily")
            swAyudaDesarrolo.WriteLine(" '        objDialog.ZFontSize = TextBoxOriginal.FontSize")
            swAyudaDesarrolo.WriteLine(" '        objDialog.ZFontStyle = TextBoxOriginal.FontStyle")
            swAyudaDesarrolo.WriteLine(" '        objDialog.ZFontWeight = TextBoxOriginal.FontWeight")
            swAyudaDesarrolo.WriteLine(" '")
            swAyudaDesarrolo.WriteLine(" '        'Instanciar la respuesta del dialogo y mostrarlo")
            swAyudaDesarrolo.WriteLine(" '        Dim respuesta As Nullable(Of Boolean)")
            swAyudaDesarrolo.WriteLine(" '        respuesta = objDialog.ShowDialog()")
            swAyudaDesarrolo.WriteLine(" '")
            swAyudaDesarrolo.WriteLine(" '        ' si la respuesta es [Aceptar], modificar el TextBox Original")
            swAyudaDesarrolo.WriteLine(" '        If respuesta = True Then")
            swAyudaDesarrolo.WriteLine(" '            TextBoxOriginal.FontFamily = objDialog.ZFontFamily")
            swAyudaDesarrolo.WriteLine(" '            TextBoxOriginal.FontSize = objDialog.ZFontSize")
            swAyudaDesarrolo.WriteLine(" '            TextBoxOriginal.FontStyle = objDialog.ZFontStyle")
            swAyudaDesarrolo.WriteLine(" '            TextBoxOriginal.FontWeight = objDialog.ZFontWeight")
            swAyudaDesarrolo.WriteLine(" '        End If")
            swAyudaDesarrolo.WriteLine(" '")
            swAyudaDesarrolo.WriteLine(" '        ' cerrar y destruir la ventana de dialogo")
            swAyudaDesarrolo.WriteLine(" '        objDialog.Close()")
            swAyudaDesarrolo.WriteLine(" '        objDialog = Nothing")
            swAyudaDesarrolo.WriteLine(" ' ")
            swAyudaDesarrolo.WriteLine(" ' /Eof ")
            swAyudaDesarrolo.Flush()
            WpfLanzarNotepad.MostarTextoToNotePad(swAyudaDesarrolo.ToString)
        End Using

        'Para el usuario
        Using swAyudaUsuario = New StringWriter
            swAyudaUsuario.WriteLine("")
            swAyudaUsuario.WriteLine(" '   ----------------------- ")
            swAyudaUsuario.WriteLine(" '   [Ayuda para el usuario] ")
            swAyudaUsuario.WriteLine(" '   ----------------------- ")
            swAyudaUsuario.WriteLine(" ' ")
            swAyudaUsuario.WriteLine(" ' Esta ventana de dialogo, permite cambiar la fuente y sus valores ")
            swAyudaUsuario.WriteLine(" ' asociados (tamaño, grosor, estilos) de un TextBox.")
            swAyudaUsuario.WriteLine(" ' ")
            swAyudaUsuario.WriteLine(" ' Para ello, cuando se instancia se muestran (en el dialogo) los valores ")
            swAyudaUsuario.WriteLine(" ' iniciales del TextBox. Después se pueden modificar, y por último,")
            swAyudaUsuario.WriteLine(" ' al pulsar [Aceptar], los valores seleccionados, se mueven al TextBox inicial")
            swAyudaUsuario.WriteLine(" ' ")
            swAyudaUsuario.WriteLine(" ' /Eof ")
            swAyudaUsuario.Flush()
            WpfLanzarNotepad.MostarTextoToNotePad(swAyudaUsuario.ToString)
        End Using
    End Sub
    ''' <summary>
    ''' InitializeComponent must run first because CargaListBox_Fuentes uses the named list boxes it
    ''' creates. The default selections made there go through the SelectionChanged handlers and set
    ''' the sample's initial font.
    ''' </summary>
    Public Sub New()
        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        CargaListBox_Fuentes()
    End Sub

    Private Sub CargaListBox_Fuentes()
        'ListBox_Fuentes
        ListBox_Fuentes.Items.Clear()

        ' Every family from Fonts.SystemFontFamilies becomes an item, so SelectedItem holds a
        ' FontFamily object rather than a string.
        For Each itemFuente As FontFamily In Fonts.SystemFontFamilies
            ListBox_Fuentes.Items.Add(itemFuente)
        Next

        ' Courier New is selected through a fresh FontFamily instance, so it takes effect only if
        ' it matches a listed family. ScrollIntoView then reads SelectedIndex, which must point at
        ' a real item for GetItemAt.
        ListBox_Fuentes.SelectedItem = New FontFamily("Courier New")
        ListBox_Fuentes.ScrollIntoView(ListBox_Fuentes.Items.GetItemAt(ListBox_Fuentes.SelectedIndex))

        'ListBox_FontStyle
        ListBox_FontStyle.Items.Clear()

        ' FontStyle is a value type, so assigning FontStyles.Normal to SelectedItem matches the
        ' listed item by value.
        ListBox_FontStyle.Items.Add(FontStyles.Normal)
        ListBox_FontStyle.Items.Add(FontStyles.Italic)
        ListBox_FontStyle.Items.Add(FontStyles.Oblique)

        ListBox_FontStyle.SelectedItem = FontStyles.Normal
        ListBox_FontStyle.ScrollIntoView(ListBox_FontStyle.Items.GetItemAt(ListBox_FontStyle.SelectedIndex))

        'ListBox_FontWeight
        ListBox_FontWeight.Items.Clear()

        ' The ten weights are listed from lightest to heaviest, with FontWeights.Normal as the
        ' default selection.
        ListBox_FontWeight.Items.Add(FontWeights.Thin)
        ListBox_FontWeight.Items.Add(FontWeights.ExtraLight)
        ListBox_FontWeight.Items.Add(FontWeights.Light)
        ListBox_FontWeight.Items.Add(FontWeights.Normal)
        ListBox_FontWeight.Items.Add(FontWeights.Medium)
        ListBox_FontWeight.Items.Add(FontWeights.DemiBold)
        ListBox_FontWeight.Items.Add(FontWeights.Bold)
        ListBox_FontWeight.Items.Add(FontWeights.ExtraBold)
        ListBox_FontWeight.Items.Add(FontWeights.Black)
        ListBox_FontWeight.Items.Add(FontWeights.ExtraBlack)

        ListBox_FontWeight.SelectedItem = FontWeights.Normal
        ListBox_FontWeight.ScrollIntoView(ListBox_FontWeight.Items.GetItemAt(ListBox_FontWeight.SelectedIndex))

        'ListBox_Tamaño -> xaml

    End Sub

    ''' <summary>
    ''' The getter reports what the preview shows, so it reflects the last handled selection. The
    ''' setter rebuilds the family from its name so that it is compared against the listed system
    ''' families.
    ''' </summary>
    Public Property ZFontFamily As FontFamily
        Get
            Return Me.TextBoxMuestra.FontFamily
        End Get
        Set(value As FontFamily)
            ListBox_Fuentes.SelectedItem = New FontFamily(value.ToString)
            ListBox_Fuentes.ScrollIntoView(ListBox_Fuentes.Items.GetItemAt(ListBox_Fuentes.SelectedIndex))
        End Set
    End Property
    Public Property ZFontStyle As FontStyle
        Get
            Return Me.TextBoxMuestra.FontStyle
        End Get
        Set(value As FontStyle)
            ' Selecting the value triggers ListBox_FontStyle_SelectionChanged, which applies it to
            ' the preview that the getter reads.
            ListBox_FontStyle.SelectedItem = value
            ListBox_FontStyle.ScrollIntoView(ListBox_FontStyle.Items.GetItemAt(ListBox_FontStyle.SelectedIndex))
        End Set
    End Property
    Public Property ZFontWeight As FontWeight
        Get
            Return Me.TextBoxMuestra.FontWeight
        End Get
        Set(value As FontWeight)
            ' Weights compare by numeric weight, so aliases land on the listed entry:
            ' FontWeights.Regular selects Normal and FontWeights.UltraBold selects ExtraBold.
            ListBox_FontWeight.SelectedItem = value
            ListBox_FontWeight.ScrollIntoView(ListBox_FontWeight.Items.GetItemAt(ListBox_FontWeight.SelectedIndex))
        End Set
    End Property
    Public Property ZFontSize As Double
        Get
            Return Me.TextBoxMuestra.FontSize
        End Get
        Set(value As Double)

            Dim encontrado As Boolean = False

            ' The size items are ListBoxItem entries whose Content converts to Double, and the
            ' first one at least as large as the requested value wins. This picks the nearest size
            ' up only when the items are in ascending order: if they were 12 then 14, a value of
            ' 13 would select 14 and 12 would select 12.
            For Each itemTamaño As ListBoxItem In ListBox_Tamaño.Items
                Dim tamañoWPF As Double = itemTamaño.Content
                If tamañoWPF >= value Then
                    itemTamaño.IsSelected = True
                    encontrado = True
                    Exit For
                End If
            Next

            If Not encontrado Then
                ' The last index is the largest size. Any value above 36, such as 40, ends up as 36.
                ListBox_Tamaño.SelectedIndex = ListBox_Tamaño.Items.Count - 1
            End If

            ' Both branches leave SelectedIndex set, so GetItemAt receives a valid index as long
            ' as the list is not empty.
            ListBox_Tamaño.ScrollIntoView(ListBox_Tamaño.Items.GetItemAt(ListBox_Tamaño.SelectedIndex))
        End Set

    End Property

    ''' <summary>
    ''' Returns early while either target text box is still Nothing, which can occur when a
    ''' selection happens before all named elements exist.
    ''' </summary>
    Private Sub ListBox_Fuentes_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If TextBoxMuestra Is Nothing Then Return
        If TextBoxFuentes Is Nothing Then Return

        Dim miListBox As ListBox = CType(sender, ListBox)
        Dim miFuenteFamilia As FontFamily = miListBox.SelectedItem

        ' The preview gets a new FontFamily built from the name. TextBoxFuentes shows the family's
        ' Source and is itself drawn in that family.
        TextBoxMuestra.FontFamily = New FontFamily(miFuenteFamilia.ToString)
        TextBoxFuentes.Text = miFuenteFamilia.Source
        TextBoxFuentes.FontFamily = miListBox.SelectedItem

    End Sub

    ''' <summary>
    ''' Applies the chosen style to the preview and shows its name (Normal, Italic or Oblique) in
    ''' TextBoxFontStyle.
    ''' </summary>
    Private Sub ListBox_FontStyle_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If TextBoxMuestra Is Nothing Then Return
        If TextBoxFontStyle Is Nothing Then Return

        Dim miLB As ListBox = CType(sender, ListBox)
        Dim misFS As FontStyle = miLB.SelectedItem
        Dim miCadena As String = misFS.ToString

        TextBoxMuestra.FontStyle = misFS
        TextBoxFontStyle.Text = misFS.ToString
    End Sub

    ''' <summary>
    ''' Applies the chosen weight to the preview and shows its name in TextBoxFontWeight; for
    ''' aliases it shows the listed entry's name.
    ''' </summary>
    Private Sub ListBox_FontWeight_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If TextBoxMuestra Is Nothing Then Return
        If TextBoxFontWeight Is Nothing Then Return

        Dim miLB As ListBox = CType(sender, ListBox)
        Dim misFW As FontWeight = miLB.SelectedItem
        Dim miCadena As String = misFW.ToString

        TextBoxMuestra.FontWeight = misFW
        TextBoxFontWeight.Text = misFW.ToString

    End Sub

    ''' <summary>
    ''' Each size item's Content is read as a string and parsed with Double.Parse under the current
    ''' culture, so it must be text that culture accepts. Only the preview's FontSize changes here,
    ''' and the ZFontSize getter reads it back.
    ''' </summary>
    Private Sub ListBox_Tamaño_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If TextBoxMuestra Is Nothing Then Return
        If TextBoxTamaño Is Nothing Then Return

        Dim miLB As ListBox = CType(sender, ListBox)
        Dim misFI As ListBoxItem = miLB.SelectedItem
        Dim miCadena As String = misFI.Content
        Dim miDouble As Double = Double.Parse(miCadena)

        TextBoxMuestra.FontSize = miDouble

    End Sub

End Class
