Imports System.Globalization
Imports System.Threading
Imports H_PrestamoBancario2024
Imports Xunit

''' <summary>
''' 003 (H_PrestamoBancario2024): the loan calculator's data object DatosPrestamoVO, the class behind
''' every button of Uc_PrestamoVista. The screen itself is WPF and is not run here.
''' </summary>
Public Class Part003Tests

    ''' <summary>The sample data that Uc_PrestamoVista.AccionDatosEjemplo puts on the screen.</summary>
    Private Shared Function PrestamoDeEjemplo() As DatosPrestamoVO
        Dim vo As New DatosPrestamoVO()
        vo.PrecioDeLaVivienda = 10000D
        vo.GastosDelPrestamo = 1234.56D
        vo.CapitalPrestado = 11234.56D
        vo.InteresAnual = 2.5D
        vo.DuracionPrestamoMeses = 120
        vo.FormaPagoPrestamo = PeriodicidadPagoPrestamoEnum.Mensual
        Return vo
    End Function

    ''' <summary>Annuity: C * i / (1 - (1 + i)^-n).</summary>
    Private Shared Function Anualidad(capital As Double, interesPeriodo As Double, n As Integer) As Double
        Return capital * interesPeriodo / (1 - Math.Pow(1 + interesPeriodo, -n))
    End Function

    ' Job 1: Calcular of the costs. Expected totals worked out by hand from the estimate's rates:
    ' 200,000: notary 1,200 (min) + registry 240 + gestoría 400 (min) + tasación 140 + nota simple 20
    '          + certificate 100 (min) + cédula 70 (min) + ITP 12,000 + AJD 1,000 + IVA 14,000 = 29,170
    ' 1,000,000: 5,000 + 1,200 + 700 + 700 + 100 + 300 + 200 + 60,000 + 5,000 + IVA 70,000 = 143,200
    ' 0: no base for the estimate, so no costs.
    <Theory>
    <InlineData(200000, 29170)>
    <InlineData(1000000, 143200)>
    <InlineData(0, 0)>
    Public Sub GastosDelPrestamoGenerar_EstimaGastosYCapital(precio As Integer, gastosEsperados As Integer)
        Dim vo As New DatosPrestamoVO()
        vo.PrecioDeLaVivienda = precio

        vo.GastosDelPrestamoGenerar()

        Assert.Equal(CDec(gastosEsperados), vo.GastosDelPrestamo)
        Assert.Equal(CDec(precio + gastosEsperados), vo.CapitalPrestado)
        ' Job 2 (Ver of the costs) shows this text in Notepad.
        Assert.False(String.IsNullOrWhiteSpace(vo.GastosDelPrestamoDescripcionString))
    End Sub

    ' Rule: a price edited after the costs were estimated moves the borrowed capital with it, so
    ' the loan is worked out on the new price plus the costs.
    <Fact>
    Public Sub PrecioDeLaVivienda_CambiadoTrasGenerarGastos_ActualizaCapital()
        Dim vo As New DatosPrestamoVO()
        vo.PrecioDeLaVivienda = 200000D
        vo.GastosDelPrestamoGenerar()

        vo.PrecioDeLaVivienda = 250000D

        Assert.Equal(250000D + vo.GastosDelPrestamo, vo.CapitalPrestado)
    End Sub

    ' Job 3: Calcular of the loan, with the sample data: 11,234.56 at 2.50 % over 120 monthly instalments.
    <Fact>
    Public Sub ExecuteTrabajo_PrestamoDeEjemplo_CuotaTotalesTimYTae()
        Dim vo As DatosPrestamoVO = PrestamoDeEjemplo()
        Dim i As Double = 0.025 / 12
        Dim cuota As Double = Anualidad(11234.56, i, 120)

        vo.ExecuteTrabajo()

        Assert.Equal(120, vo.NumeroTotalDeCuotas)
        Assert.Equal(cuota, CDbl(vo.ImporteDeCadaCuota), 0.000001)
        Assert.Equal(11234.56, CDbl(vo.TotalCapitalAmortizado), 0.01)
        Assert.Equal(120 * cuota - 11234.56, CDbl(vo.TotalInteresesPagados), 0.01)
        Assert.Equal(120 * cuota, CDbl(vo.TotalCosteTotalPrestamo), 0.01)
        Assert.Equal(2.5D, vo.TIM)
        Assert.Equal(Math.Round((Math.Pow(1 + i, 12) - 1) * 100, 2), CDbl(vo.TAE))
    End Sub

    ' Job 4: Ver of the loan shows the amortisation table: one row per instalment, the first one's
    ' interest is the capital times the monthly rate, and the last one leaves nothing pending.
    <Fact>
    Public Sub ExecuteTrabajo_CuadroAmortizacion_UnaFilaPorCuotaYTerminaEnCero()
        Dim culturaAnterior As CultureInfo = CultureInfo.CurrentCulture
        Dim filas As New List(Of String())
        Try
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
            Dim vo As DatosPrestamoVO = PrestamoDeEjemplo()
            vo.ExecuteTrabajo()

            For Each linea As String In vo.CuadroAmortizacionString.Split({vbCrLf, vbLf}, StringSplitOptions.None)
                Dim celdas As String() = linea.Split("|"c)
                Dim numero As Integer
                If celdas.Length >= 7 AndAlso Integer.TryParse(celdas(1).Trim(), numero) Then filas.Add(celdas)
            Next
        Finally
            CultureInfo.CurrentCulture = culturaAnterior
        End Try

        Assert.Equal(120, filas.Count)
        Assert.Equal(Enumerable.Range(1, 120), filas.Select(Function(f) Integer.Parse(f(1).Trim())))
        Assert.Equal(Math.Round(11234.56 * 0.025 / 12, 2), Importe(filas(0)(4)))
        Assert.Equal(0.0, Math.Abs(Importe(filas(119)(6))), 2)
    End Sub

    Private Shared Function Importe(celda As String) As Double
        Return Double.Parse(celda.Replace("€", "").Trim(), NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

    ' Job 6: the number of instalments follows the term and the periodicity chosen in the combo.
    <Theory>
    <InlineData(PeriodicidadPagoPrestamoEnum.Mensual, 120)>
    <InlineData(PeriodicidadPagoPrestamoEnum.Bimensual, 60)>
    <InlineData(PeriodicidadPagoPrestamoEnum.Trimestral, 40)>
    <InlineData(PeriodicidadPagoPrestamoEnum.Cuatrimestral, 30)>
    <InlineData(PeriodicidadPagoPrestamoEnum.Semestral, 20)>
    <InlineData(PeriodicidadPagoPrestamoEnum.Anual, 10)>
    Public Sub NumeroTotalDeCuotas_SigueALaPeriodicidad(periodicidad As PeriodicidadPagoPrestamoEnum, cuotasEsperadas As Integer)
        Dim vo As New DatosPrestamoVO()
        vo.DuracionPrestamoMeses = 120
        vo.FormaPagoPrestamo = periodicidad

        Assert.Equal(cuotasEsperadas, vo.NumeroTotalDeCuotas)
    End Sub

    ' Rule: without interest the instalment is the capital divided by the instalments, and no
    ' interest, TIM or TAE appears.
    <Fact>
    Public Sub ExecuteTrabajo_SinIntereses_CuotaEsCapitalEntreCuotas()
        Dim vo As New DatosPrestamoVO()
        vo.PrecioDeLaVivienda = 12000D
        vo.CapitalPrestado = 12000D
        vo.InteresAnual = 0D
        vo.DuracionPrestamoMeses = 24
        vo.FormaPagoPrestamo = PeriodicidadPagoPrestamoEnum.Mensual

        vo.ExecuteTrabajo()

        Assert.Equal(500D, vo.ImporteDeCadaCuota)
        Assert.Equal(0D, vo.TotalInteresesPagados)
        Assert.Equal(12000D, vo.TotalCapitalAmortizado)
        Assert.Equal(12000D, vo.TotalCosteTotalPrestamo)
        Assert.Equal(0D, vo.TIM)
        Assert.Equal(0D, vo.TAE)
    End Sub

    ' Rule: a term that is not a whole number of periods (25 months paid quarterly gives 8
    ' instalments) still repays the whole capital: the instalment is worked out over those 8.
    <Fact>
    Public Sub ExecuteTrabajo_PlazoNoMultiploDelPeriodo_AmortizaTodoElCapital()
        Dim vo As New DatosPrestamoVO()
        vo.PrecioDeLaVivienda = 10000D
        vo.CapitalPrestado = 10000D
        vo.InteresAnual = 6D
        vo.DuracionPrestamoMeses = 25
        vo.FormaPagoPrestamo = PeriodicidadPagoPrestamoEnum.Trimestral

        vo.ExecuteTrabajo()

        Assert.Equal(8, vo.NumeroTotalDeCuotas)
        Assert.Equal(Anualidad(10000, 0.06 / 4, 8), CDbl(vo.ImporteDeCadaCuota), 0.000001)
        Assert.Equal(10000.0, CDbl(vo.TotalCapitalAmortizado), 0.01)
    End Sub

    ' Rule: without interest and with a term under half a period (5 months paid yearly) there
    ' is no instalment, so the calculation ends with no rows and no cuota instead of an error.
    <Fact>
    Public Sub ExecuteTrabajo_SinInteresesNiCuotas_NoFalla()
        Dim vo As New DatosPrestamoVO()
        vo.PrecioDeLaVivienda = 12000D
        vo.CapitalPrestado = 12000D
        vo.InteresAnual = 0D
        vo.DuracionPrestamoMeses = 5
        vo.FormaPagoPrestamo = PeriodicidadPagoPrestamoEnum.Anual

        vo.ExecuteTrabajo()

        Assert.Equal(0, vo.NumeroTotalDeCuotas)
        Assert.Equal(0D, vo.ImporteDeCadaCuota)
        Assert.Equal(0D, vo.TotalCosteTotalPrestamo)
    End Sub

    ' Rule: a value out of range is rejected and the previous value stays.
    <Fact>
    Public Sub Propiedades_ValorFueraDeRango_SeRechaza()
        Dim vo As DatosPrestamoVO = PrestamoDeEjemplo()

        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() vo.InteresAnual = 100.01D)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() vo.DuracionPrestamoMeses = 601)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() vo.PrecioDeLaVivienda = -1D)

        Assert.Equal(2.5D, vo.InteresAnual)
        Assert.Equal(120, vo.DuracionPrestamoMeses)
        Assert.Equal(10000D, vo.PrecioDeLaVivienda)
    End Sub

End Class
