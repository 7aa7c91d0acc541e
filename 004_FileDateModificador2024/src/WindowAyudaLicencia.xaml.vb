' Shows a borderless help window with the license text and an image, and keeps its size, position
' and settings between sessions. On Initialized it fills the text box and image first, then reads
' the saved settings. On Closing it writes them back. Reading and writing use the same file (named
' from the running module) and the same section (named after this class), so the keys written on
' close are the ones read on the next open. Either operation that fails writes a formatted report
' to the application log and rethrows it. The user drags the window with the left button and
' closes it with the right button or the close command.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows

Imports System.Windows.Documents

Imports Dll_Infraestructura2024.Util.Command
Imports Dll_Infraestructura2024.Util.Converter
Imports Dll_Infraestructura2024.Util.Ensamblado
Imports Dll_Infraestructura2024.Util.Ini
Imports Dll_Infraestructura2024.Util.Log

Public Class WindowAyudaLicencia

   ''' <summary>
   ''' Key names inside the settings section. Reading and writing share these constants, so renaming
   ''' one orphans any value already saved under the old key.
   ''' </summary>
   Private Const CADENA_WIN_LEFT As String = "Left"
   Private Const CADENA_WIN_TOP As String = "Top"
   Private Const CADENA_WIN_WIDTH As String = "Width"
   Private Const CADENA_WIN_HEIGHT As String = "Height"
   Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
   Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"

   ''' <summary>
   ''' The stored key text differs from the constant's name. Values already saved are found only
   ''' under this exact text, so it must stay as written.
   ''' </summary>
   Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

   ''' <summary>
   ''' Key for the font slider value. Its read default is the literal 10 in LeerDatosVentanaDeIni,
   ''' not a constant here.
   ''' </summary>
   Private Const CADENA_WIN_WINDOW_TAMAÑOFUENTE As String = "SliderFontSize"

   ''' <summary>
   ''' Fallback geometry used when a key is missing on read. Also used on write when the restore
   ''' bounds are infinite.
   ''' </summary>
   Private Const VALOR_WIN_LEFT As Int32 = 20
   Private Const VALOR_WIN_TOP As Int32 = 20
   Private Const VALOR_WIN_WIDTH As Int32 = 460
   Private Const VALOR_WIN_HEIGHT As Int32 = 460

   Public Sub New()
      ' Llamada necesaria para el diseñador.
      InitializeComponent()
   End Sub

   ''' <summary>
   ''' The fields are filled before the settings are read. The saved slider value and window state
   ''' are therefore applied on top of the initial content.
   ''' </summary>
   Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
      InicializacionCamposFormulario()
      LeerDatosVentanaDeIni()
   End Sub

   ''' <summary>
   ''' Closing runs before the window is gone, so Left, Top, RestoreBounds and the slider still hold
   ''' live values to save.
   ''' </summary>
   Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
      GuardarDatosVentanaEnIni()
   End Sub

   Private Sub InicializacionCamposFormulario()
      ' The full multi-line license text goes into the text box; the short variant is not used
      ' here.
      textBoxLicencia.Text = GetCopyRightsCompleto()
      AccionCargaImagen()
   End Sub

   ''' <summary>
   ''' Restores geometry, topmost flag, window state, visibility and slider value from the settings
   ''' file. Each read falls back to a default when the key is absent. The order matters only in
   ''' that position is applied before size and state.
   ''' </summary>
   Private Sub LeerDatosVentanaDeIni()
      Try
         ' The file name is the module name without its extension, and the section is the
         ' declaring class name. GuardarDatosVentanaEnIni computes both the same way, so the two
         ' always agree.
         Dim nombreFicheroIni As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
         Dim nombreSeccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name

         ' Saved position is applied only when the stored Left is above zero and the window is not
         ' set to center on its owner. For example, a stored Left of 0 or -8 leaves the startup
         ' location untouched, and CenterOwner always wins over the saved position.
         Using iniFile As IIniFile = New IniFileXml(nombreFicheroIni)
            '
            If iniFile.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
               Me.Left = iniFile.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
               ' Top is applied together with Left but is not checked itself, so a zero or
               ' negative Top is accepted.
               Me.Top = iniFile.GetDouble(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
            End If

            ' Size is restored whatever the startup location is; with no saved keys the window
            ' opens at 460 by 460.
            Me.Width = iniFile.GetDouble(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
            Me.Height = iniFile.GetDouble(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
            '
            Me.Topmost = iniFile.GetBoolean(nombreSeccion, CADENA_WIN_TOP_MOST, False)
            ' The state is stored as its integer value and cast back. A missing key gives Normal.
            ' Minimized never comes back, because the save step replaces it with Normal.
            Me.WindowState = CType(iniFile.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_STATE, WindowState.Normal), WindowState)
            '
            Me.Visibility = CType(iniFile.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible), Visibility)
            '
            sliderFontSize.Value = iniFile.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_TAMAÑOFUENTE, 10)
            '
         End Using

      Catch ex As Exception
         ' Builds a plain-text error report with the local time, module, class and method names,
         ' and the exception type and message. GetCurrentMethod here still names this method,
         ' since the catch block belongs to it.
         Dim logTextoError As String
         Using stringWriter As New StringWriter(CultureInfo.CurrentCulture)
            stringWriter.WriteLine("----")
            stringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
            stringWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
            stringWriter.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
            stringWriter.WriteLine("----")
            stringWriter.WriteLine("Mensaje de error del sistema:")
            'The Type of that exception ( example : System.ArgumentException )
            If ex Is Nothing Then
               stringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
            Else
               If ex.GetType Is Nothing Then
                  stringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
               Else
                  stringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
               End If
               stringWriter.WriteLine("Message: [{0}]", ex.Message)
            End If
            stringWriter.WriteLine("/ Eof")
            stringWriter.Flush()
            logTextoError = stringWriter.ToString()
         End Using
         ' The report goes to the application log before rethrowing, so it is recorded even if the
         ' caller does not handle the exception.
         Using log As New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod.Module.Name)
            log.WriteEntryError(logTextoError, "D:\NET\Definitivos2024\H_Fotos\H_FotosFileDateModificador2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaLicencia.xaml.vb")
         End Using
         ' The original exception is kept as the inner exception. A settings-read failure
         ' therefore surfaces from the Initialized handler with the report as its message.
         Throw New InvalidOperationException(logTextoError, ex)
      End Try

   End Sub

   ''' <summary>
   ''' Saves the same keys that LeerDatosVentanaDeIni reads, then flushes the file before it is
   ''' disposed.
   ''' </summary>
   Private Sub GuardarDatosVentanaEnIni()
      Try
         Dim nombreFicheroIni As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
         Dim nombreSeccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name

         Using iniFile As IIniFile = New IniFileXml(nombreFicheroIni)
            '
            If Me.WindowState = WindowState.Normal Then
               ' In the Normal state the live Left, Top, Width and Height are the geometry to
               ' restore. Otherwise, Left and Top would record the maximized placement.
               iniFile.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.Left)
               iniFile.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.Top)
               iniFile.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.Width)
               iniFile.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
            Else
               ' When maximized or minimized, the restore bounds give the normal-state geometry.
               ' An empty rectangle reports infinite coordinates and sizes, so each infinite value
               ' is replaced by its default, for example Left 20 and Width 460, rather than being
               ' saved.
               If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                  iniFile.WriteValue(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
               Else
                  iniFile.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
               End If
               If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                  iniFile.WriteValue(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
               Else
                  iniFile.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
               End If
               If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                  iniFile.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
               Else
                  iniFile.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
               End If
               If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                  iniFile.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
               Else
                  iniFile.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
               End If
            End If
            iniFile.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
            Dim intWindowState As Integer = CInt(Me.WindowState)
            ' A minimized state is saved as Normal, so the window never reopens minimized; a
            ' maximized state is saved as is.
            If Me.WindowState = System.Windows.WindowState.Minimized Then intWindowState = CInt(System.Windows.WindowState.Normal)
            iniFile.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, intWindowState)
            '
            Dim intWindowVisibility As Integer = CInt(Me.Visibility)
            ' Visibility is stored as its enum integer: Visible 0, Hidden 1, Collapsed 2. On read
            ' it is cast back the same way.
            iniFile.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, intWindowVisibility)
            '
            Dim intValorTamañoFuente As Integer = CInt(Math.Round(sliderFontSize.Value, 0))
            iniFile.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_TAMAÑOFUENTE, intValorTamañoFuente)
            '
            iniFile.Flush()
         End Using
      Catch ex As Exception
         Dim logTextoError As String
         Using stringWriter As New StringWriter(CultureInfo.CurrentCulture)
            stringWriter.WriteLine("----")
            stringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
            stringWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
            stringWriter.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
            stringWriter.WriteLine("----")
            stringWriter.WriteLine("Mensaje de error del sistema:")
            'The Type of that exception ( example : System.ArgumentException )
            If ex Is Nothing Then
               stringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
            Else
               If ex.GetType Is Nothing Then
                  stringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
               Else
                  stringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
               End If
               stringWriter.WriteLine("Message: [{0}]", ex.Message)
            End If
            stringWriter.WriteLine("/ Eof")
            stringWriter.Flush()
            logTextoError = stringWriter.ToString()
         End Using
         Using log As New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod.Module.Name)
            log.WriteEntryError(logTextoError, "D:\NET\Definitivos2024\H_Fotos\H_FotosFileDateModificador2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaLicencia.xaml.vb")
         End Using
         Throw New InvalidOperationException(logTextoError, ex)
      End Try
   End Sub

   ''' <summary>
   ''' Handler for the close command binding. It routes through AccionCerrarVentana, so closing by
   ''' command still raises Closing and saves the settings.
   ''' </summary>
   Private Sub CloseCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
      AccionCerrarVentana()
   End Sub

   Private Sub CloseCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
      ' The close command is always available, with no condition that could disable it.
      e.CanExecute = True
   End Sub

   Private Sub AccionCerrarVentana()
      Me.Close()
   End Sub

   ''' <summary>
   ''' The window has no title bar, so a left-button mouse-down anywhere on it is how the user drags it.
   ''' </summary>
   Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
      If e.ChangedButton = Input.MouseButton.Left AndAlso e.LeftButton = Input.MouseButtonState.Pressed Then Me.DragMove()
   End Sub

   ''' <summary>
   ''' A right-button press anywhere on the window closes it, which also triggers the settings save
   ''' in the Closing handler.
   ''' </summary>
   Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
      AccionCerrarVentana()
   End Sub


   ''' <summary>
   ''' Returns the long license notice as one string with each line ended by the writer's newline.
   ''' It is shared and has no dependency on a window instance.
   ''' </summary>
   Public Shared Function GetCopyRightsCompleto() As String
      Dim returnValue As String

      Using temporal As New StringWriter
         temporal.WriteLine(".")
         temporal.WriteLine("======================================================.")
         temporal.WriteLine("CopyRights.")
         temporal.WriteLine("======================================================.")
         temporal.WriteLine(".")
         temporal.WriteLine("Yo, que soy el titular de los derechos de autor de esta obra, la publico en los términos de la siguiente licencia:")
         temporal.WriteLine("A pesar de las ¿ Exhaustivas ? , ¿ Intensas ?, y ¿ cuidadosas ? -ja, ja, ja.- pruebas a que he sometido este código, ")
         temporal.WriteLine("el principio de Murphy siempre esta trabajando y dice que si algo puede ir mal seguro que va mal. ")
         temporal.WriteLine("Por esa razón, Este código se proporciona  *Como esta* sin ninguna garantía de ninguna clase.")
         temporal.WriteLine("Este código es BirraWare, es decir, si lo emplea, esta obligado de forma ineludible a:.")
         temporal.WriteLine("- Indicar claramente el autor -o sea mi nombre- y el sitio Web de donde se lo ha copiado -o sea mi web-. ")
         temporal.WriteLine("- invitar a una birrita fresquita al creador del mismo. -o sea soy yo el que tiene que beberse la cerveza-.")
         temporal.WriteLine("- Si no me localiza, me conformo con que me envíe un *Emilio* contándome para que lo ha empleado, tengo curiosidad por saber por donde circula.")
         temporal.WriteLine("- Si hace algo interesante, por favor, envíeme una copia, me gustaría verlo.")
         temporal.WriteLine(".")
         temporal.WriteLine("======================================================.")
         temporal.WriteLine("Esta obra está bajo una Licencia Creative Commons Atribución-NoComercial-SinDerivar 4.0 Internacional.")
         temporal.WriteLine("Se puede consultar una copia  de la licencia http://creativecommons.org/licenses/by-nc-nd/4.0/.")
         temporal.WriteLine(".")
         temporal.WriteLine("This work is licensed under the Creative Commons Attribution-NonCommercial-NoDerivatives 4.0 International License.")
         temporal.WriteLine("To view a copy of this license, visit http://creativecommons.org/licenses/by-nc-nd/4.0/ or ")
         temporal.WriteLine("send a letter to Creative Commons, PO Box 1866, Mountain View, CA 94042, USA.")
         temporal.WriteLine(".")
         temporal.WriteLine("En definitiva: usted es libre de:.")
         temporal.WriteLine("- Compartir - copiar y redistribuir el material en cualquier medio o formato. ")
         temporal.WriteLine("Bajo las siguientes condiciones:. ")
         temporal.WriteLine("Atribución — debe dar crédito apropiado, proporcionar un enlace hacia la licencia y el indicar si se realizaron cambios.")
         temporal.WriteLine("- - Puede hacerlo de cualquier manera razonable, pero no de una manera que sugiera que tiene el apoyo del licenciador o lo recibe por el uso que hace. ")
         temporal.WriteLine("- No Comercial - No puede utilizar el material para una finalidad comercial. ")
         temporal.WriteLine("- Sin Modificaciones – En caso de alterar, transformar o ampliar este trabajo, usted no puede distribuir el material modificado.")
         temporal.WriteLine("")
         temporal.WriteLine("- No hay restricciones adicionales.")
         temporal.WriteLine("- - No puede aplicar términos legales o medidas tecnológicas que legalmente restrinjan realizar aquello que la licencia permite. ")
         temporal.Flush()
         returnValue = temporal.ToString()
      End Using

      Return returnValue
   End Function

   ''' <summary>
   ''' Returns only the two-line license summary, built the same way as the long version.
   ''' </summary>
   Public Shared Function GetCopyRightsSencilla() As String
      Dim returnValue As String

      Using temporal As New StringWriter
         temporal.WriteLine("Esta obra está bajo una Licencia Creative Commons Atribución-NoComercial-SinDerivar 4.0 Internacional.")
         temporal.WriteLine("Se puede consultar una copia  de la licencia http://creativecommons.org/licenses/by-nc-nd/4.0/.")
         returnValue = temporal.ToString()
      End Using

      Return returnValue
   End Function

   ''' <summary>
   ''' Looks up the license image by its fixed file name through the resource-path helper and loads
   ''' it into the image control.
   ''' </summary>
   Private Sub AccionCargaImagen()
      Dim parteNombreCanonico As String = "LicenciaCreativeCommon.png"
      Using TrabajoObtenerNombreFichero As New GeneradorNombreCompletoEnCarpetaRecursos2024(parteNombreCanonico)
         TrabajoObtenerNombreFichero.ExecuteTrabajo()

         ' The image is loaded only when the resolved file exists. A missing file leaves the image
         ' control unchanged and raises no error.
         If File.Exists(TrabajoObtenerNombreFichero.ValorSalidaNombreCompletoFicheroString) Then
            'Cargamos la imagen en un control de. imagen
            imageLicenciaCreative.Source = CType(FileInfoToBitmapImageConverter.ConvertFileInfoToBitmapImage(TrabajoObtenerNombreFichero.ValorSalidaNombreCompletoFicheroString), Media.ImageSource)
            '
         End If

      End Using
   End Sub
   Private Sub HiperlinkVerLicencia_Click(sender As Object, e As RoutedEventArgs)
      ExecuteHypeLink(sender)
   End Sub

   ''' <summary>
   ''' Opens the hyperlink's target through the internet-process command and checks its result
   ''' afterward.
   ''' </summary>
   Private Sub ExecuteHypeLink(sender As Object)
      Dim hyperlink As Hyperlink = CType(sender, Hyperlink)
      If hyperlink IsNot Nothing Then
         ' The absolute form of the link's NavigateUri is taken, so the command receives a full
         ' address string.
         Dim uri As New Uri(hyperlink.NavigateUri.AbsoluteUri)
         Using internetProcesoCommand As New InternetProcessStartUrlCommnad
            CType(internetProcesoCommand, DelegateCommand).Execute(uri.AbsoluteUri)
            ' A failed launch is not thrown. Its error content is written to the application log
            ' and the method returns.
            If Not internetProcesoCommand.ResultadoOperacion.IsValid Then
               Using log As New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod.Module.Name)
                  log.WriteEntryError(internetProcesoCommand.ResultadoOperacion.ErrorContent.ToString(), "D:\NET\Definitivos2024\H_Fotos\H_FotosFileDateModificador2024\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaLicencia.xaml.vb")
               End Using
               Return
            End If
         End Using
      Else
         CType(sender, Hyperlink).IsEnabled = False
      End If
   End Sub

End Class
