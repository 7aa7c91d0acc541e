' A WPF dialog that shows word, character, paragraph and line counts for a text, and that
' remembers its position, size, topmost flag and window state between sessions in an INI file.
' When the window is initialized it reads these values, and when it closes it writes them back.
' Both steps use an INI file named after the module, without extension, and a section named after
' the declaring class. The count can be started from a TextBox or from a string; the string
' overload wraps the text in a new TextBox and delegates to the first. Results go into six text
' boxes of the dialog.
Imports Dll_Infraestructura2024.Util
Imports System.ComponentModel
Imports Dll_Infraestructura2024.Util.Ini
Imports System.Reflection
Imports System.Text.RegularExpressions

Public Class WindowMenuHerramientasContarPalabrasDialog

    Sub New()

        ' Llamada necesaria para inicializar los componentes.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Initialized is raised before the window is shown, so the restored size, position and state
    ''' are in place before the first render.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        ' Persistencia de ventana
        LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Closing runs before the window goes away, so the final bounds can still be read; any
    ''' exception is caught inside, so the close is never blocked.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        GuardarDatosVentanaEnIni()

    End Sub

    ''' <summary>
    ''' Lee size y location de la ventana del 'Ini'
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        Try

            ' For a module file such as "X.dll" this gives "X", so every window of the same module
            ' shares one INI file.
            Dim nombreArchivoIni As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' Each window class gets its own section in that shared file.
            Dim nombreSeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using archivoIni As IniFile = New IniFile(nombreArchivoIni)
                ' A stored Left greater than zero is taken as proof that bounds were saved; with
                ' Left at 0 or negative, neither position nor size is restored.
                If archivoIni.GetDouble(nombreSeccionIni, "Left", 0D) > 0 Then
                    ' When the window is centred on its owner, WPF decides the position and only
                    ' the size is restored.
                    If Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Me.Left = archivoIni.GetDouble(nombreSeccionIni, "Left", 0D)
                        Me.Top = archivoIni.GetDouble(nombreSeccionIni, "Top", 0D)
                    End If
                    Me.Width = archivoIni.GetDouble(nombreSeccionIni, "Width", 0D)
                    Me.Height = archivoIni.GetDouble(nombreSeccionIni, "Height", 0D)

                End If
                Me.Topmost = archivoIni.GetBoolean(nombreSeccionIni, NameOf(Me.Topmost), False)
                ' The stored integer becomes a WindowState value (0 is Normal, 2 is Maximized); a
                ' missing key gives Normal.
                Me.WindowState = archivoIni.GetInt32(nombreSeccionIni, NameOf(Me.WindowState), 0)
            End Using

        Catch ex As Exception

            ' Values applied before the failure stay in effect; the error is only shown in a modal
            ' box and the window still opens.
            Dim titulo As String = "Error"
            Dim mensaje As String

            Using sw As New System.IO.StringWriter
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())

                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)

                sw.WriteLine("/Eof")
                sw.Flush()
                mensaje = sw.ToString()

            End Using

            Dim resultado = MessageBox.Show(mensaje, titulo, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)

        End Try

    End Sub

    ''' <summary>
    ''' Guarda size y locatios de la ventana en el 'Ini'
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try

            Dim nombreArchivoIni As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreSeccionIni As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using archivoIni As IniFile = New IniFile(nombreArchivoIni)

                ' In Normal state the live bounds are the ones to keep; otherwise RestoreBounds
                ' holds the bounds the window returns to, so a maximized window does not store
                ' screen-sized values.
                If Me.WindowState = WindowState.Normal Then
                    archivoIni.WriteValue(nombreSeccionIni, "Left", Me.Left)
                    archivoIni.WriteValue(nombreSeccionIni, "Top", Me.Top)
                    archivoIni.WriteValue(nombreSeccionIni, "Width", Me.Width)
                    archivoIni.WriteValue(nombreSeccionIni, "Height", Me.Height)

                Else
                    archivoIni.WriteValue(nombreSeccionIni, "Left", Me.RestoreBounds.Left)
                    archivoIni.WriteValue(nombreSeccionIni, "Top", Me.RestoreBounds.Top)
                    archivoIni.WriteValue(nombreSeccionIni, "Width", Me.RestoreBounds.Width)
                    archivoIni.WriteValue(nombreSeccionIni, "Height", Me.RestoreBounds.Height)

                End If

                archivoIni.WriteValue(nombreSeccionIni, NameOf(Me.Topmost), Me.Topmost)
                ' Minimized is stored as Normal so the dialog never reopens minimized; Maximized
                ' is stored as "2".
                archivoIni.WriteValue(nombreSeccionIni, NameOf(Me.WindowState), CInt(If(Me.WindowState = WindowState.Minimized, WindowState.Normal, Me.WindowState)).ToString())
                archivoIni.Flush()
            End Using

        Catch ex As Exception

            Dim titulo As String = "Error"
            Dim mensaje As String

            Using sw As New System.IO.StringWriter
                sw.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())

                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                sw.WriteLine("En principio, se puede ignorar este error ")
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)

                sw.WriteLine("/Eof")
                sw.Flush()
                mensaje = sw.ToString()

            End Using

            Dim resultado = MessageBox.Show(mensaje, titulo, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try


    End Sub

    ''' <summary>
    ''' Closing the dialog raises Closing, which saves the window settings.
    ''' </summary>
    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()

    End Sub

#Region "Acciones"

    Public Sub ZAccionMenuHerramientasContarPalabras(paramTextoBoxParaAnalizar As TextBox)

        ' If any result box is Nothing the method returns without counting, so all six boxes are
        ' updated together or not at all.
        If TextBoxPáginas Is Nothing Then
            Exit Sub
        End If

        If TextBoxPalabras Is Nothing Then
            Exit Sub
        End If
        If TextBoxCaracteresConEspacios Is Nothing Then
            Exit Sub
        End If
        If TextBoxCaracteresSinEspacios Is Nothing Then
            Exit Sub
        End If
        If TextBoxParrafos Is Nothing Then
            Exit Sub
        End If
        If TextBoxLineas Is Nothing Then
            Exit Sub
        End If

        'Caracteres con espacios
        Dim valSum_caracteresConEspacios As Integer = paramTextoBoxParaAnalizar.Text.Length

        Dim valSum_palabras As Integer
        Dim valSum_caracteresSinEspacios As Integer
        ' Definimos los caracteres de espacio y coma que se utilizarán para la separación de palabras
        Dim delimiters() As Char = {" "c, ","c, "."c}
        'para parrafos
        Dim nuevaLinea() As String = {Environment.NewLine}
        Dim cuentaParrafos As Integer
        Dim coleccionParrafos() As String

        ' Obtenemos el número de palabras identificadas utilizando Regex.Matches
        Dim matches As MatchCollection = Regex.Matches(paramTextoBoxParaAnalizar.Text, "[\w]+")
        ' Words are runs of \w characters, so "Hola, mundo." gives 2 and "e-mail" also gives 2.
        valSum_palabras = matches.Count
        ' Empty pieces are dropped, so blank lines between paragraphs do not count; text whose
        ' line breaks differ from Environment.NewLine counts as one paragraph.
        coleccionParrafos = paramTextoBoxParaAnalizar.Text.Split(nuevaLinea, StringSplitOptions.RemoveEmptyEntries)
        cuentaParrafos = coleccionParrafos.Length

        'Caracteres sin espacios
        Dim matchCaracteresSinEspacio As MatchCollection = Regex.Matches(paramTextoBoxParaAnalizar.Text, "\s")
        ' \s matches spaces, tabs and line-break characters alike; "ab c" + CRLF + "d" has length
        ' 7 and 3 whitespace characters, giving 4.
        valSum_caracteresSinEspacios = valSum_caracteresConEspacios - matchCaracteresSinEspacio.Count

        ' Accedemos al control de numero de lineas para obtener el número de líneas
        Dim valSum_lineas As Integer = paramTextoBoxParaAnalizar.LineCount
        ' LineCount is -1 when the TextBox has no layout yet, as with the one built by the string
        ' overload. In that case lines are counted by splitting with empty pieces kept, so two
        ' line breaks in a row give 3 lines.
        If valSum_lineas < 0 Then
            valSum_lineas = paramTextoBoxParaAnalizar.Text.Split(nuevaLinea, StringSplitOptions.None).Length
        End If
        ' No page count is computed; the box always shows 0.
        Dim valSum_paginas As Integer = 0

        ' Actualizamos la interfaz de usuario con los valores calculados
        Me.TextBoxPáginas.Text = String.Format("{0}", valSum_paginas)
        Me.TextBoxPalabras.Text = String.Format("{0}", valSum_palabras)
        Me.TextBoxCaracteresConEspacios.Text = String.Format("{0}", valSum_caracteresConEspacios)
        Me.TextBoxCaracteresSinEspacios.Text = String.Format("{0}", valSum_caracteresSinEspacios)
        Me.TextBoxParrafos.Text = String.Format("{0}", cuentaParrafos)
        Me.TextBoxLineas.Text = String.Format("{0}", valSum_lineas)

    End Sub

    Public Sub ZAccionMenuHerramientasContarPalabras(paramTextoParaAnalizar As String)


        ' Nothing, empty or whitespace-only text returns at once, leaving the previous results on
        ' screen.
        If String.IsNullOrWhiteSpace(paramTextoParaAnalizar) Then
            Exit Sub
        End If
        ' This TextBox is never shown, so its LineCount takes the split fallback above.
        Dim textBox As New TextBox With {
            .Text = paramTextoParaAnalizar
        }

        ZAccionMenuHerramientasContarPalabras(textBox)


    End Sub

#End Region

End Class
