Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Data
Imports Wpf_Dll_Infraestructura2024.Util.comParamEnumComboBox

Imports H_PrestamoBancario2024.Util.Converter
Imports Dll_Infraestructura2024.Util.Lanzar.WpfLanzarNotepad
Imports System.Windows.Markup

Imports System.ComponentModel

''' <summary>
''' UserControl de la Vista para ver el planteamiento del prestamo
''' UserControl Local solo del proyecto donde está contenido
''' </summary>
Public Class Uc_PrestamoVista

    ''' <summary>
    ''' Set only by EnlazarDatosPrestamoVO, from the binding source of TextBoxPrecioDeLaVivienda. It
    ''' stays Nothing until that lookup succeeds, so every handler that reads it directly has to
    ''' check for Nothing first.
    ''' </summary>
    Private campoObjEnlazado As DatosPrestamoVO

    Public Sub New()
        InitializeComponent()

        AccionDatosEjemplo()

    End Sub


    ''' <summary>Propiedad ReadOnly para el acceso al VO enlazado por esta vista
    ''' <para>Garantiza el enlace del VO en el momento del acceso</para>
    ''' </summary>
    Public ReadOnly Property GetObjetoDatosPrestamoVOEnlazado As DatosPrestamoVO
        Get
            ' The lookup is retried on every access while the field is still Nothing. Once it has
            ' been found, the field is never looked up again.
            If campoObjEnlazado Is Nothing Then
                'Búsqueda de un TextBox donde se a enlazado a nuestro VO y sacar así la instancia enlazada
                EnlazarDatosPrestamoVO()
            End If
            Return campoObjEnlazado
        End Get
    End Property

    Private Sub EnlazarDatosPrestamoVO()
        ' Named controls are Nothing until InitializeComponent has run.
        If campoObjEnlazado Is Nothing AndAlso TextBoxPrecioDeLaVivienda IsNot Nothing Then
            'Inferencia del VO contenido por esta UserControl
            Dim objBinding As Binding = BindingOperations.GetBinding(TextBoxPrecioDeLaVivienda, TextBox.TextProperty)
            ' Binding.Source is typed Object and is converted implicitly, so a source of another
            ' type throws InvalidCastException. If the TextBox has no Text binding at all,
            ' objBinding is Nothing and this line throws.
            campoObjEnlazado = objBinding.Source
        End If
    End Sub

#Region "Evento del ComboBox"

    Private Sub MyComboBoxFormaDeHacerLosPagos_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles MyComboBoxFormaDeHacerLosPagos.SelectionChanged

        If campoObjEnlazado Is Nothing Then
            EnlazarDatosPrestamoVO()
            ' The selection can change before the VO is reachable; in that case the change is
            ' ignored.
            If campoObjEnlazado Is Nothing Then Exit Sub
        End If

        campoObjEnlazado.FormaPagoPrestamo = MyComboBoxFormaDeHacerLosPagos.ZValorToCampoEnumerado
        'Recalculado del número de cuotas para que se vea en su TextBox
        Me.AuxRecalcularNumeroDeCuotas()


    End Sub

#End Region

#Region "RCCommand"

    'RCCommand "BotonCalcularGastos"
    Private Sub RCBotonCalcularGastosCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        Me.AccionCalcularGastos()

    End Sub

    Private Sub RCBotonCalcularGastosCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        ' e.Handled stops the query from routing further, so this result is final for the command.
        If Me.GetObjetoDatosPrestamoVOEnlazado Is Nothing Then
            e.CanExecute = False
        Else
            If Me.GetObjetoDatosPrestamoVOEnlazado.PrecioDeLaVivienda > 0D Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If

        e.Handled = True

    End Sub

    'RCCommand "BotonImprimirGastos"
    Private Sub RCBotonImprimirGastosCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        Me.AccionEstimacionGastosToNotepad()

    End Sub

    Private Sub RCBotonImprimirGastosCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        If Me.GetObjetoDatosPrestamoVOEnlazado Is Nothing Then
            e.CanExecute = False
        Else
            ' The button is enabled only once the description has text; Length requires the string
            ' itself to be non-Nothing.
            If campoObjEnlazado.GastosDelPrestamoDescripcionString.Length > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If

        e.Handled = True

    End Sub


    'RCCommand "BotonCalcularPrestamo"
    Private Sub RCBotonCalcularPrestamoCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        Me.AccionCalcularPrestamo()

    End Sub

    Private Sub RCBotonCalcularPrestamoCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        If Me.GetObjetoDatosPrestamoVOEnlazado Is Nothing Then
            e.CanExecute = False
        Else
            ' Both values must be positive before the loan can be calculated.
            If Me.GetObjetoDatosPrestamoVOEnlazado.CapitalPrestado > 0D AndAlso
                Me.GetObjetoDatosPrestamoVOEnlazado.DuracionPrestamoMeses > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If

        e.Handled = True

    End Sub


    'RCCommand "BotonImprimirPrestamo"
    Private Sub RCBotonImprimirPrestamoCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        Me.AccionCuadroAmortizacionToNotepad()

    End Sub

    Private Sub RCBotonImprimirPrestamoCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)

        ' A schedule that is only whitespace counts as empty.
        If Me.GetObjetoDatosPrestamoVOEnlazado Is Nothing OrElse
            String.IsNullOrWhiteSpace(campoObjEnlazado.CuadroAmortizacionString) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If

        e.Handled = True

    End Sub


#End Region


#Region "Boton RESET"

    'RCCommand "BotonReset": siempre disponible; el trabajo lo hace ButtonReset_Click
    Private Sub RCBotonResetCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub ButtonReset_Click(sender As Object, e As RoutedEventArgs)
        Me.AccionReset()
    End Sub

#End Region

#Region "ACCIONES"

    ''' <summary>
    ''' Assigning TextBoxGastos.Text below raises TextBoxGastos_TextChanged when the text differs.
    ''' That handler sets CapitalPrestado to 0 before the capital box is refilled from it.
    ''' </summary>
    Private Sub AccionCalcularGastos()

        'Calcular los gastos del prestamo
        Me.GetObjetoDatosPrestamoVOEnlazado.GastosDelPrestamoGenerar()

        'Actualizar los gastos del prestamo en sus TextBox
        TextBoxGastos.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.GastosDelPrestamo)

        'Actualizar el capital prestado (No se modifica por la petición de cálculo)
        TextBoxCapitalPrestamo.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.CapitalPrestado)

        'Update de el número de la selecciondel combo periodicidad
        campoObjEnlazado.FormaPagoPrestamo = MyComboBoxFormaDeHacerLosPagos.ZValorToCampoEnumerado

        ' Moves focus away from TextBoxGastos, where the TextChanged handler had placed it.
        TextBoxInteresAnual.Focus()

    End Sub

    Private Sub AccionEstimacionGastosToNotepad()
        If Me.campoObjEnlazado IsNot Nothing Then
            MostarTextoToNotePad(campoObjEnlazado.GastosDelPrestamoDescripcionString)
        End If
    End Sub

    ''' <summary>
    ''' Also runs from RCBotonPrestamoEx, which has no CanExecute, so zero capital or duration is
    ''' not filtered out on that path.
    ''' </summary>
    Private Sub AccionCalcularPrestamo()

        If campoObjEnlazado IsNot Nothing Then

            'All Update
            ' A box whose text is no valid value (not a number, negative, a term over 600 months)
            ' stops the calculation here, and the results are not recomputed.
            Try
                campoObjEnlazado.PrecioDeLaVivienda = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxPrecioDeLaVivienda.Text)
                campoObjEnlazado.GastosDelPrestamo = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxGastos.Text)
                campoObjEnlazado.CapitalPrestado = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxCapitalPrestamo.Text)
                campoObjEnlazado.InteresAnual = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxInteresAnual.Text)
                ' Convert.ToInt32 rounds half to even (120,5 becomes 120 and 121,5 becomes 122).
                campoObjEnlazado.DuracionPrestamoMeses = Convert.ToInt32(DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxDuracionPrestamoMeses.Text))
            Catch ex As Exception
                Exit Sub
            End Try
            campoObjEnlazado.FormaPagoPrestamo = MyComboBoxFormaDeHacerLosPagos.ZValorToCampoEnumerado
            'Recalculado del número de cuotas para que se vea en su TextBox
            Me.AuxRecalcularNumeroDeCuotas()


            ' With no date selected, the VO keeps the date it already holds.
            campoObjEnlazado.FechaFormalizacionPrestamo = Me.DatePickerFechaFormalizacion.SelectedDate.GetValueOrDefault(campoObjEnlazado.FechaFormalizacionPrestamo)

            'Zona de proceso
            'Calculos necesarios
            campoObjEnlazado.ExecuteTrabajo()

            'Update

            'NumeroDeCuotas
            TextBoxNumeroDeCuotas.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.NumeroTotalDeCuotas)

            'ImporteDeCadaCuota 
            TextBoxImporteDeCadaCuota.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.ImporteDeCadaCuota)

            'TotalInteresesPagados
            TextBoxSumaTotalInteresesPagados.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalInteresesPagados)

            'TotalCapitalAmortizado
            TextBoxCapitalTotalAmortizado.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalCapitalAmortizado)

            'TotalCosteTotalPrestamo
            TextBoxSumaTotalImportePagado.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalCosteTotalPrestamo)

            'TAE 
            TextBoxTAE.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.TAE)

            'TIM
            TextBoxTIM.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.TIM)


        End If

    End Sub

    Private Sub AccionCuadroAmortizacionToNotepad()
        If Me.campoObjEnlazado IsNot Nothing Then
            MostarTextoToNotePad(campoObjEnlazado.CuadroAmortizacionString)
        End If
    End Sub


    ''' <summary>
    ''' Order matters. Writing TextBoxGastos raises its TextChanged, which zeroes CapitalPrestado
    ''' before the next line displays it. Writing the duration box recalculates NumeroTotalDeCuotas.
    ''' </summary>
    Public Sub AccionReset()

        If Me.campoObjEnlazado IsNot Nothing Then
            campoObjEnlazado.Reset()

            TextBoxPrecioDeLaVivienda.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.PrecioDeLaVivienda)
            TextBoxGastos.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.GastosDelPrestamo)
            TextBoxCapitalPrestamo.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.CapitalPrestado)
            TextBoxInteresAnual.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.InteresAnual)
            TextBoxDuracionPrestamoMeses.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.DuracionPrestamoMeses)

            'Panel 2
            Me.MyComboBoxFormaDeHacerLosPagos.ZValorToCampoEnumerado = PeriodicidadPagoPrestamoEnum.Mensual
            ' DateTime.Now includes the time of day, not just the date.
            Me.DatePickerFechaFormalizacion.SelectedDate = DateTime.Now

            'NumeroDeCuotas
            TextBoxNumeroDeCuotas.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.NumeroTotalDeCuotas)

            'ImporteDeCadaCuota 
            TextBoxImporteDeCadaCuota.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.ImporteDeCadaCuota)

            'TotalInteresesPagados
            TextBoxSumaTotalInteresesPagados.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalInteresesPagados)

            'TotalCapitalAmortizado
            TextBoxCapitalTotalAmortizado.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalCapitalAmortizado)

            'TotalCosteTotalPrestamo
            TextBoxSumaTotalImportePagado.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalCosteTotalPrestamo)


            'TAE 
            TextBoxTAE.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(0D)

            'TIM
            TextBoxTIM.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(0D)
        End If


    End Sub

    ''' <summary>Accion para montar unos datos de ejemplo para que el usaurio
    ''' tenga una idea de como introducirlos y probar el funcionamiento
    ''' </summary>
    Public Sub AccionDatosEjemplo()

        ' Looks the VO up if it has not been found yet (from the constructor); does nothing without it.
        If Me.GetObjetoDatosPrestamoVOEnlazado IsNot Nothing Then

            Me.campoObjEnlazado.Reset()


            ' Texts use the Spanish format with a comma as the decimal separator. The capital is
            ' price plus gastos: 10000,00 + 1234,56 = 11234,56.
            Me.TextBoxPrecioDeLaVivienda.Text = "10000,00"
            Me.TextBoxGastos.Text = "1234,56"
            ' Must be written after TextBoxGastos, because the gastos TextChanged resets the
            ' capital to 0.
            Me.TextBoxCapitalPrestamo.Text = "11234,56"
            Me.TextBoxInteresAnual.Text = "2,50"
            ' This raises the duration TextChanged while the combo still holds its previous value;
            ' the combo is set to Mensual only afterwards.
            Me.TextBoxDuracionPrestamoMeses.Text = "120"

            'Panel 2
            Me.MyComboBoxFormaDeHacerLosPagos.ZValorToCampoEnumerado = PeriodicidadPagoPrestamoEnum.Mensual
            Me.DatePickerFechaFormalizacion.SelectedDate = DateTime.Now

            'All Update
            campoObjEnlazado.PrecioDeLaVivienda = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxPrecioDeLaVivienda.Text)
            campoObjEnlazado.GastosDelPrestamo = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxGastos.Text)
            campoObjEnlazado.CapitalPrestado = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxCapitalPrestamo.Text)
            campoObjEnlazado.InteresAnual = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxInteresAnual.Text)
            ' Same half-to-even rounding and overflow rule as in AccionCalcularPrestamo.
            campoObjEnlazado.DuracionPrestamoMeses = Convert.ToInt32(DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxDuracionPrestamoMeses.Text))


            'NumeroDeCuotas
            TextBoxNumeroDeCuotas.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.NumeroTotalDeCuotas)

            'ImporteDeCadaCuota 
            TextBoxImporteDeCadaCuota.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.ImporteDeCadaCuota)

            'TotalInteresesPagados
            TextBoxSumaTotalInteresesPagados.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalInteresesPagados)

            'TotalCapitalAmortizado
            TextBoxCapitalTotalAmortizado.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalCapitalAmortizado)

            'TotalCosteTotalPrestamo
            TextBoxSumaTotalImportePagado.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(Me.campoObjEnlazado.TotalCosteTotalPrestamo)


            'TAE 
            TextBoxTAE.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(0D)

            'TIM
            TextBoxTIM.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(0D)
        End If

    End Sub


#End Region


#Region "CONTROL DE CAMBIO DE LOS TEXTCHANGE"

    ''' <summary>
    ''' Setting TextBoxGastos.Text from inside this handler raises TextChanged again whenever the
    ''' formatted text differs. The nesting stops once formatting returns the same text. While the
    ''' user types in the box (it has the keyboard focus) its text is left as typed.
    ''' </summary>
    Private Sub TextBoxGastos_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxGastos.TextChanged

        If campoObjEnlazado IsNot Nothing Then

            ' Text that is no valid amount leaves the data as it is; the box's rule marks it.
            Try
                campoObjEnlazado.GastosDelPrestamo = DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxGastos.Text)
            Catch ex As Exception
                Exit Sub
            End Try

            ' The 0 does not stay: the CapitalPrestado getter gives back price + gastos, so the
            ' capital box shows price + gastos and a capital typed there by hand is replaced.
            campoObjEnlazado.CapitalPrestado = 0D
            TextBoxCapitalPrestamo.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.CapitalPrestado)

            'Update
            ' Rewriting the text while the user types would move the caret to the start and the
            ' next keystrokes would land inside the formatted text, so it is formatted only while
            ' the box does not have the keyboard focus (text set from code).
            If Not TextBoxGastos.IsKeyboardFocused Then
                TextBoxGastos.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.GastosDelPrestamo)
            End If

            TextBoxGastos.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so the instalment count follows the text as it is typed.
    ''' </summary>
    Private Sub TextBoxDuracionPrestamoMeses_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxDuracionPrestamoMeses.TextChanged
        Me.AuxRecalcularNumeroDeCuotas()
    End Sub

    Private Sub AuxRecalcularNumeroDeCuotas()

        If campoObjEnlazado IsNot Nothing Then

            ' The result is rounded half to even by Convert.ToInt32. Text that is no valid term
            ' (not a number, negative or over 600 months) leaves the data as it is.
            Try
                campoObjEnlazado.DuracionPrestamoMeses = Convert.ToInt32(DecimalToStringFormateadoEspañolConverter.ConvertBackToDecimal(TextBoxDuracionPrestamoMeses.Text))
            Catch ex As Exception
                Exit Sub
            End Try
            campoObjEnlazado.FormaPagoPrestamo = MyComboBoxFormaDeHacerLosPagos.ZValorToCampoEnumerado
            'NumeroDeCuotas
            TextBoxNumeroDeCuotas.Text = DecimalToStringFormateadoEspañolConverter.ConvertToStringEspañol(campoObjEnlazado.NumeroTotalDeCuotas)
        End If

    End Sub

#End Region

End Class
