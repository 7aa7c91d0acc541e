#Region "Option"

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region "Imports"

Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Dll_Infraestructura2024.Util
Imports Dll_Infraestructura2024.Util.Enumeraciones
Imports Dll_Infraestructura2024.Util.IO

#End Region

''' <summary>
''' Esta clase se encarga de contener y enlazar con la vista
''' los resultados de un préstamo Bancario (interés, plazo mensual, etc
'''
''' CLASE de inicio para un préstamo,
''' Hay que introducir los valores iniciales del préstamo
''' Con esos datos se generara una instacia de está clase que se usara 
''' para generar el cuadro de amortizacion
''' 
''' Esta clase se usara como modelo-de-vista mediante binding
''' Ello significa que la clase implementa INotifyPropertyChanged
''' </summary>
<Serializable>
Public Class DatosPrestamoVO
    Inherits Dll_Infraestructura2024.Util.Interfaces.ImplementacionINotifyPropertyChanged

#Region "Constructores"

    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Constructor por defecto
    ''' Inicia todos los datos a 0
    ''' </summary>
    Public Sub New()
        ' Reset goes through the property setters. Constructing an instance therefore raises
        ' change notifications and sets the formalization date to now.
        Call Me.Reset()
    End Sub

    ' **********************************************************
    ' Puedes usar New doy de alta Constructor
    ' **********************************************************
    ''' <summary>
    ''' Constructor por defecto.
    ''' Si prefieres  usar New ()
    ''' </summary>
    Public Shared Function CreateNew() As DatosPrestamoVO
        Return New DatosPrestamoVO()
    End Function

#End Region

#Region "Métodos Publicos "

    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Constructor de clase
    ''' Crea una copia de una clase ya existente
    ''' </summary>
    ''' <param name="ObjDatosPrestamoVO"> Objeto que clonamos</param>
    Public Sub New(ByVal ObjDatosPrestamoVO As DatosPrestamoVO)
        ' The chained constructor runs Reset first, so every value not copied below starts from
        ' its default.
        MyClass.New()  ' Siempre en primer lugar
        Try

            ' Order matters here. The price goes first because the GastosDelPrestamo setter
            ' recomputes CapitalPrestado from price + gastos when gastos change. CapitalPrestado
            ' is then copied explicitly, so the source's value wins. Calculated results (cuota,
            ' totals, table and breakdown text) are not copied and stay as Reset left them.
            Me.PrecioDeLaVivienda = ObjDatosPrestamoVO.PrecioDeLaVivienda
            Me.GastosDelPrestamo = ObjDatosPrestamoVO.campoGastosDelPrestamo
            Me.CapitalPrestado = ObjDatosPrestamoVO.CapitalPrestado
            Me.InteresAnual = ObjDatosPrestamoVO.InteresAnual
            Me.DuracionPrestamoMeses = ObjDatosPrestamoVO.DuracionPrestamoMeses
            Me.FormaPagoPrestamo = ObjDatosPrestamoVO.FormaPagoPrestamo
            Me.FechaFormalizacionPrestamo = ObjDatosPrestamoVO.FechaFormalizacionPrestamo


        Catch ex As Exception
            Throw
        End Try
    End Sub

    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Se encarga de calcular de forma aproximada(muy aproximada) 
    ''' los gastos (Los gastos referentes a la compra de una vivienda.pagada a un banco)
    ''' Y actualizado las propiedades de tipo Gastos del préstamo
    ''' </summary>
    Public Sub GastosDelPrestamoGenerar()
        Dim ObjStuctDesgloseGastos As DesgloseGastosEstruct

        ' Obtenemos el importe estimado de los gastos
        ObjStuctDesgloseGastos = AuxGastosDelPrestamoCalculoAproximadoDeGastos()
        ' ImporteGastos is already in whole units, so this rounding changes nothing. When the
        ' price is below 1 the estimate is 0 and CapitalPrestado becomes the price alone.
        Me.GastosDelPrestamo = Math.Round(ObjStuctDesgloseGastos.ImporteGastos, 2)
        ' The GastosDelPrestamo setter updates CapitalPrestado only when the amount changes. This
        ' assignment also covers the case where the estimate equals the current gastos.
        Me.CapitalPrestado = PrecioDeLaVivienda + GastosDelPrestamo
        ' Written to the field between change notifications for
        ' GastosDelPrestamoDescripcionString.
        Call Me.OnPropertyChanging(NameOf(GastosDelPrestamoDescripcionString))
        Me.campoGastosDelPrestamoDescripcionString = ObjStuctDesgloseGastos.TextoConElDesgloseDeGastos
        Call Me.OnPropertyChanged(NameOf(GastosDelPrestamoDescripcionString))

    End Sub

    ''' <summary>
    ''' Función que realiza una estimación de los gastos del préstamo obliga
    ''' Realiza una aproximación, ,
    ''' Es bastante "inamente flexible",
    ''' funciona incluso si "hay valores vacios´"
    ''' Tambien permite dividr el calculo en varias etapas
    ''' </summary>
    Private Function AuxGastosDelPrestamoCalculoAproximadoDeGastos() As DesgloseGastosEstruct

        ' Estimates purchase costs as fixed fractions of PrecioDeLaVivienda, some with minimums,
        ' and returns the amount rounded to whole units with a printable breakdown; nothing on the
        ' object changes. Example for a price of 200,000: notary 1,200 (minimum), registry 240,
        ' gestoría 400 (minimum), tasación 140, nota simple 20, energy certificate 100 (minimum),
        ' cédula 70 (minimum), ITP 12,000 and AJD 1,000 total 15,170; adding IVA 14,000 gives
        ' 29,170.
        Dim DecPrecioBruto As Decimal

        Dim DecNotariaHonorarios As Decimal
        Dim DecComisiónApertura As Decimal
        Dim DecRegistro As Decimal
        Dim DecGestoria As Decimal
        Dim DecTasacion As Decimal
        Dim DecNotasimple As Decimal
        Dim DecCertificadoEnergetico As Decimal
        Dim DecCedulaHabitabilidad As Decimal
        Dim DecITP As Decimal
        Dim DecAJD As Decimal

        Dim DecIVA As Decimal

        Dim DecCalculoTotalGastos As Decimal

        Dim lineaIntroductoria As String

        Dim TextoConElDesgloseDeGastos As String
        Dim ImporteGastos As Decimal

        DecPrecioBruto = Me.PrecioDeLaVivienda

        lineaIntroductoria = New String("-"c, 50) ' Genera una cadena de longitud 50 rellena de '-'

        ' 2º Comprobamos que tenemos una base de calculo
        If DecPrecioBruto < 1 Then
            ' PROBLEMA no hay base de calculo
            ' La base necesita el precio de la vivienda

            Using strWriter As New StringWriter(CultureInfo.CurrentCulture)

                strWriter.WriteLine()
                strWriter.WriteLine()
                strWriter.WriteLine()
                strWriter.WriteLine(lineaIntroductoria)

                strWriter.WriteLine("Gastos estimados de la operación de compra de una vivienda")

                strWriter.WriteLine("¡¡ Pues no es posible mostrarlos !! ")
                strWriter.WriteLine("Primero hay que calcular (mediante una estimación)")
                strWriter.WriteLine("el importe(aproximado) de los gastos del préstamo")

                strWriter.Flush()

                ' The separator variable is reused to hold the whole notice.
                lineaIntroductoria = strWriter.ToString
            End Using


            ' Prices below 1, including 0, return an amount of 0 with only this notice as text.
            Return New DesgloseGastosEstruct(0, lineaIntroductoria)

        End If

        ' Hay base de calculo
        ' Generamos los diversos textos con los gastos
        Using strWriter As New StringWriter(CultureInfo.CurrentCulture)

            strWriter.WriteLine()
            strWriter.WriteLine()
            strWriter.WriteLine()

            strWriter.WriteLine(lineaIntroductoria)
            strWriter.WriteLine("  Gastos estimados de la operación de compra de una vivienda")
            ' The StringWriter carries CurrentCulture, so N0 grouping and separators follow the
            ' user's regional settings.
            strWriter.WriteLine(" {0,-23} = [{1,7:N0}]", "Precio de la vivienda", DecPrecioBruto)
            strWriter.WriteLine()
            strWriter.WriteLine()

            ' DESGLOSE DE GASTOS (Valores aproximados)
            strWriter.WriteLine(lineaIntroductoria)
            strWriter.WriteLine("Desglose de gastos todos estimados")

            ' 3º Gastos aplicando los coeficentes a la base imponible
            ' Aplicamos los porcentajes a la base de cálculo previo

            ' Notaria (0,5% con un mínimo de 1.200,00 €)
            DecNotariaHonorarios = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.005)
            ' Each fee is computed in Double, converted back to Decimal and left unrounded until
            ' the final total; the N0 format only rounds what is printed. The 1,200 minimum
            ' applies to prices below 240,000.
            If DecNotariaHonorarios < 1200 Then
                DecNotariaHonorarios = 1200
            End If

            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Notaria (AJD 0,5%) ", DecNotariaHonorarios)


            'COMISION APERTURA (porcentaje sobre el precio de la vivienda)
            DecComisiónApertura = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.015)
            ' This opening commission is 1.5 % of the price; it is printed but not added to the
            ' total below.
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Comisión apertura (~2%)", DecComisiónApertura)

            'Registro (Porcentaje sobre el valor de las fincas hipotecadas)
            DecRegistro = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.0012)
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Registro", DecRegistro)

            'Gestoria (Porcentaje sobre el valor con un mínimo de 400 €)
            DecGestoria = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.0007)
            ' The 400 minimum applies to prices below about 571,429.
            If DecGestoria < 400 Then
                DecGestoria = 400
            End If
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Gestoría", DecGestoria)

            'Tasación  (Porcentaje sobre el precio de la vivienda)
            DecTasacion = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.0007)
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Tasación", DecTasacion)

            'Nota Simple
            DecNotasimple = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.0001)
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Nota Simple", DecNotasimple)

            'Certificado Energético (Una proporción sobre el precio de la vivienda, mínimo 100 €)
            DecCertificadoEnergetico = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.0003)
            ' The 100 minimum applies to prices below about 333,333.
            If DecCertificadoEnergetico < 100 Then
                DecCertificadoEnergetico = 100
            End If
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Certificado Energético", DecCertificadoEnergetico)

            'Cédula habitabilidad (mínimo 70 €)
            DecCedulaHabitabilidad = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.0002)
            ' The 70 minimum applies to prices below 350,000.
            If DecCedulaHabitabilidad < 70 Then
                DecCedulaHabitabilidad = 70
            End If
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Cédula habitabilidad", DecCedulaHabitabilidad)


            'ITP (Gasto a cargo del Comprador)
            '(Se pagan al notario en el acto de firma)
            DecITP = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.06)
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "ITP", DecITP)

            'AJD
            DecAJD = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.005)
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "AJD", DecAJD)


            strWriter.WriteLine(lineaIntroductoria)

            'Total de todos los gastos
            DecCalculoTotalGastos = DecNotariaHonorarios _
                                        + DecRegistro _
                                        + DecGestoria _
                                        + DecTasacion _
                                        + DecNotasimple _
                                        + DecCertificadoEnergetico _
                                        + DecCedulaHabitabilidad _
                                        + DecITP _
                                        + DecAJD

            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Total Gastos", DecCalculoTotalGastos)
            strWriter.WriteLine()
            strWriter.WriteLine()

            ' Calculamos el IVA
            ' Aproximadamente el (7%)
            DecIVA = New Decimal(Convert.ToDouble(DecPrecioBruto) * 0.07)
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "IVA", DecIVA)

            ' ImporteGastos del prestamo, la suma de los dos componentes (Gastos y el IVA)
            ImporteGastos = DecCalculoTotalGastos + DecIVA
            ' Rounded to whole units here. The lines above print unrounded fees rounded only for
            ' display, so the printed lines may not add up exactly to the printed total.
            ImporteGastos = Math.Round(ImporteGastos, 0)

            strWriter.WriteLine(lineaIntroductoria)
            strWriter.WriteLine(" {0,-30} = [{1,7:N0}]", "Total gastos mas IVA", ImporteGastos)

            ' Añadimos algunos texto aclaratorios
            strWriter.WriteLine()
            strWriter.WriteLine()
            strWriter.WriteLine()
            strWriter.WriteLine()
            strWriter.WriteLine(New String("-"c, 70)) ' Genera una cadena de longitud 70 rellena de '-'
            strWriter.WriteLine()
            strWriter.WriteLine(" ")
            strWriter.WriteLine("  AJD")
            strWriter.WriteLine("   (AJD) El impuesto sobre Actos Jurídicos Documentados,  Normalmente es el 0,50%,  ")
            strWriter.WriteLine()
            strWriter.WriteLine("   ")
            strWriter.WriteLine("  ITP")
            strWriter.WriteLine("   (ITP) El impuesto sobre Transmisiones patrimoniales,   Normalmente es el 6%. ")
            strWriter.WriteLine("   El impuesto sobre transmisiones patrimoniales (ITP) ")
            strWriter.WriteLine("   Es un impuesto que se aplica siempre y cuando se realice una ")
            strWriter.WriteLine("   venta o una transmisión de un inmueble entre particulares. ")
            strWriter.WriteLine("   Este impuesto está cedido a las Comunidades Autónomas, ")
            strWriter.WriteLine("   por lo tanto, su pago se debe realizar en la delegación ")
            strWriter.WriteLine("   de Hacienda de cada comunidad. ")
            strWriter.WriteLine()
            strWriter.WriteLine("   ")
            strWriter.WriteLine("  IVA")


            strWriter.WriteLine("   El tipo general de IVA aplicable es del 7% sobre el valor ")

            strWriter.WriteLine("   escriturado de la vivienda. Si se trata de una vivienda de ")
            strWriter.WriteLine("   protección oficial el tipo es del 4%. ")
            strWriter.WriteLine("   El impuesto lo paga el comprador y lo ingresa el vendedor. ")
            strWriter.WriteLine("   Normalmente el IVA se incluye en el precio de venta de la vivienda ")
            strWriter.WriteLine()

            ' Información financiera un poco más atractiva
            strWriter.WriteLine()
            strWriter.WriteLine(New String("-"c, 70)) ' Genera una cadena de longitud 70 rellena de '-'
            strWriter.WriteLine("   Otra información (financiera) interesante ")

            strWriter.WriteLine("   ")
            strWriter.WriteLine("  TIN")
            strWriter.WriteLine("   TIN (Tipo de Interés Nominal): Es el precio que pagamos por el préstamo.")
            strWriter.WriteLine("   ¿Qué es el TIN?")
            strWriter.WriteLine("   Son las siglas de Tipo de Interés Nominal, es decir, la cantidad ")
            strWriter.WriteLine("   que tendremos que abonar en forma de intereses por el dinero ")
            strWriter.WriteLine("   que nos han prestado. Por ejemplo, en un préstamo hipotecario ")
            strWriter.WriteLine("   el TIN se obtiene sumando el euríbor al diferencial aplicado")
            strWriter.WriteLine("   por el banco")
            strWriter.WriteLine("   TIN= euríbor (4,149 en septiembre de 2023) ")
            strWriter.WriteLine("                 + diferencial (1,5) = 5.649 % TIN.")
            strWriter.WriteLine("   Por lo tanto, se trata del tipo de interés que indica ")
            strWriter.WriteLine("   el coste efectivo de un producto financiero.")
            strWriter.WriteLine("   Es decir, el TIN no tiene en cuenta ningún tipo de gasto")
            strWriter.WriteLine("   asociado a la operación, únicamente es el interés que")
            strWriter.WriteLine("   se ha acordado con la entidad financiera para la operación.")
            strWriter.WriteLine("   TIN = (total de intereses / importe total) * 100    ")
            strWriter.WriteLine()
            strWriter.WriteLine("   ")
            strWriter.WriteLine("  TAE")
            strWriter.WriteLine("   En la TAE, la Tasa Anual Equivalente, se incluye el TIN más ")
            strWriter.WriteLine("   ciertos gastos asociados al préstamo, como la comisión de apertura, ")
            strWriter.WriteLine("   la comisión de amortización anticipada, o la comisión de cancelación, ")
            strWriter.WriteLine("   La TAE nos da el coste real de la operación, pues incluye comisiones,")
            strWriter.WriteLine("   por lo que ofrece una información más exacta sobre el coste real de la operación ")

            strWriter.WriteLine("   ¿Cómo calcular la TAE?")
            strWriter.WriteLine("   La fórmula para calcular la TAE es la siguiente:")
            strWriter.WriteLine("   TAE=((1+TIN/F)^F)-1, donde F es la frecuencia de los pagos.")
            strWriter.WriteLine("   Es importante expresar el TIN en tanto por uno, lo que significa")
            strWriter.WriteLine("   poner un TIN del 10%, por ejemplo, como 0,10.")
            strWriter.WriteLine("   Imaginemos que tienes un préstamo personal con un TIN del 8% .")
            strWriter.WriteLine("   y los pagos se realizan de manera mensual.")
            strWriter.WriteLine("   En ese caso, el TIN debería ser reflejado en la fórmula de la TAE como 0,08,")
            strWriter.WriteLine("   mientras que la frecuencia de pagos debería ser reflejada")
            strWriter.WriteLine("   como 12 por los doce meses del año.")
            strWriter.WriteLine("   En consecuencia, la fórmula sería la siguiente:")
            strWriter.WriteLine("   TAE=((1+0,08/12)^12)-1 = 0,0829995068,")
            strWriter.WriteLine("   que transformado en porcentaje es 8,30% de TAE.")

            strWriter.WriteLine()
            strWriter.WriteLine("/Eof ")

            strWriter.Flush()

            TextoConElDesgloseDeGastos = strWriter.ToString
        End Using

        Return New DesgloseGastosEstruct(ImporteGastos, TextoConElDesgloseDeGastos)

    End Function

    ''' <summary>
    ''' Cálculo de la cantidad a pagar en cada plazo
    ''' La fórmula establece calcular el 
    ''' Capital Prestado x Interes Periodo x (1+interes Periodo) elevado al número de Cuotas
    ''' Dividido por 
    ''' (1+ Interés Periodo) elevado al Número de Cuotas - 1
    ''' 
    ''' INTERES anual es el IM(interes MOVIL) minimo más diferencial
    ''' 
    ''' Calculos realizados
    ''' 1) Convertimos el interes anual a interes-periodico 
    ''' 2) Convertimos el plazo en meses en plazo-periodico
    ''' 3) Con estos dos valores esperados(interes-periodico/plazo-periodico) calculamos 
    '''    la cantidad que hay que pagar en cada cuota(Anualidad)
    ''' 
    ''' HACEMOS 2 calculos
    ''' 1) Calculamos la anualidad suponiendo que está anualidad ser la misma en todas los pagos periodicos
    '''   a) Cuota Anual (Cuota periódica)
    '''   b) Cuota-Mensual 
    '''   c) Cuota-Bimensual 
    '''   d) Cuota-Trimestral(1/4 de cuota-Anual) 
    '''   e) Cuota-Cuatrimestral (1/3 de la cuota-Anual)
    '''   f) Cuota-Semestral (1/2 de la cuota-Anual) 
    ''' </summary>
    Private Sub AuxCalculoAnualidad()

        ' Computes the fixed cuota and stores it in the cuota field. GenerarCuadroAmortizacion
        ' calls it before the table loop and reads the value back. Capital, interest and term are
        ' checked in that order, and any failing check leaves the cuota at 0.
        Dim InteresPeriodicoEnTantoporUno As Decimal '  Tipo de interés periódico
        Dim Numerador As Decimal
        Dim Denominador As Decimal
        Dim NumeroTotalDePagos As Decimal ' Número total de pagos del préstamo
        Dim ImporteCuotaPeriodica As Decimal

        Dim auxResultadoAplicacionFormula As Decimal = 0

        ' Controlamos siempre la casuistica
        '====================================
        Try

            ' ################################################################
            ' # Revisamos las condiciones para realizar el calculo
            ' ################################################################

            ' ----------------------------------------------
            ' Comprobamos que el capital asignado sea != 0
            ' ----------------------------------------------
            If (Me.CapitalPrestado = Decimal.Zero OrElse Me.CapitalPrestado < Decimal.Zero) Then
                ' No hay posibilidad de realizar el calculo
                ' La cantidad pedida es 0, No hay que realizar ninguna operación
                Me.campoImporteDeCadaCuota = Decimal.Zero
                ' Exit Try jumps past the Catch to the final assignment, which stores 0.
                Exit Try
                ' ###########################################
                ' # Continua en otra Instruccion
                ' ###########################################
            End If

            ' ----------------------------------------------
            ' Comprobamos que el Interés Anual no es negativo
            ' No hay limite superior
            ' ----------------------------------------------
            If (Me.InteresAnual < Decimal.Zero) Then
                ' No hay posibilidad de realizar el calculo
                ' La cantidad pedida es < 0, Error de valor
                Me.campoImporteDeCadaCuota = Decimal.Zero
                Exit Try
                ' ###########################################
                ' # Continua en otra Instruccion
                ' ###########################################
            End If

            ' ----------------------------------------------
            ' Comprobamos que la duración en meses no es negativa
            ' No hay límite superior (Precaución si es demasiado alto)
            ' ----------------------------------------------
            If (Me.DuracionPrestamoMeses <= 0) Then
                ' No hay posibilidad de realizar el calculo
                ' La cantidad pedida es < 0, Error de valor
                Me.campoImporteDeCadaCuota = Decimal.Zero
                Exit Try
                ' ###########################################
                ' # Continua en otra Instruccion
                ' ###########################################
            End If

            ' ################################################################
            ' # Hay datos, realizamos el cálculo
            ' ################################################################
            '
            'Tomamos los datos del objeto comun del interfaz de la vista-modelo(Datos del prestamo)
            '
            '---------------------------------
            NumeroTotalDePagos = Me.NumeroTotalDeCuotas
            ' NumeroTotalDePagos holds the number of payments, the same rounded row count as the
            ' table: 360 months paid monthly gives 360, paid quarterly gives 120, and 25 months
            ' quarterly gives 8.
            If (NumeroTotalDePagos = Decimal.Zero) Then
                Me.campoImporteDeCadaCuota = 0
                Exit Try
                ' ###########################################
                ' # Continua en otra Instruccion
                ' ###########################################
            End If

            ' ----------------------------------------------
            ' Sin intereses la cuota es el capital entre el número de cuotas
            ' ----------------------------------------------
            If (Me.InteresAnual = Decimal.Zero) Then
                ' With no interest the cuota is capital divided by the row count. A row count of 0,
                ' e.g. 5 months with annual payments, already left the cuota at 0 above.
                auxResultadoAplicacionFormula = Decimal.Divide(Me.CapitalPrestado, Me.NumeroTotalDeCuotas)

            Else
                ' ------------------------------------------
                ' Calculamos el interés periodico
                ' Pasamos el interes anual a periodico (meses de cada periodo / 1200)
                InteresPeriodicoEnTantoporUno = Decimal.Divide(Decimal.Multiply(Me.Periodicidad, Me.InteresAnual), 1200) ' (1/100) pasar a tanto por uno

                ' ---------------------------------
                ' Calculamos la "anualidad" la cantidad a pagar a cada intervalo
                Numerador = Decimal.Multiply(Decimal.Multiply(Me.CapitalPrestado, InteresPeriodicoEnTantoporUno), CDec((1 + InteresPeriodicoEnTantoporUno) ^ NumeroTotalDePagos))
                ' The periodic rate above is months per period × annual percent / 1200: 3 % paid
                ' monthly gives 0.0025, paid quarterly 0.0075. The ^ operator works in Double and
                ' CDec converts back. Example: 100,000 at 0.0025 over 360 payments gives
                ' (1.0025)^360 ≈ 2.4568, numerator ≈ 614.20, denominator ≈ 1.4568, cuota ≈ 421.60.
                Denominador = CDec((1 + InteresPeriodicoEnTantoporUno) ^ NumeroTotalDePagos) - 1
                auxResultadoAplicacionFormula = Decimal.Divide(Numerador, Denominador)

            End If

            'Obtenemos el capital mensual fijo de la cuota y lo guardamos en el Objeto trabajo ,
        Catch ex As Exception
            Dim strMensajeError As String

            Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                strWriter.WriteLine()
                strWriter.WriteLine("----")
                strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                strWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                strWriter.WriteLine("Esta clase se encarga de contener y enlazar con la vista")
                strWriter.WriteLine("los resultados de un préstamo Bancario (interés, plazo mensual, etc")
                strWriter.WriteLine()
                strWriter.WriteLine("Esta función se encarga de realizar los cálculos necesarios")
                strWriter.WriteLine("PROBLEMAS")
                strWriter.WriteLine("El objeto contenido [DatosPrestamoVO] que contiene los datos iniciales del préstamo tiene un valor NULL")
                strWriter.WriteLine("----")
                strWriter.WriteLine("Valores de trabajo de la clase")
                strWriter.WriteLine("{0,-30} = [{1}]", " Precio de la vivienda..........", Me.PrecioDeLaVivienda)
                strWriter.WriteLine("{0,-30} = [{1}]", " Gastos del préstamo ...........", Me.GastosDelPrestamo)
                strWriter.WriteLine("{0,-30} = [{1}]", " Capital total prestado.........", Me.CapitalPrestado)
                strWriter.WriteLine("{0,-30} = [{1}]", " Fecha formalización préstamo...", Me.FechaFormalizacionPrestamo)
                strWriter.WriteLine("{0,-30} = [{1}]", " Interés Anual..................", Me.InteresAnual)
                strWriter.WriteLine("{0,-30} = [{1}]", " Forma pago préstamo............", Me.FormaPagoPrestamo)
                strWriter.WriteLine("{0,-30} = [{1}]", " Numero Pagos Anuales...........", Me.NumeroPagosHechosEnUnAño)
                strWriter.WriteLine("{0,-30} = [{1}]", " Periodicidad...................", Me.Periodicidad)
                strWriter.WriteLine("----")
                strWriter.WriteLine("{0,-30} = [{1}]", " Importe de cada cuota..........", Me.ImporteDeCadaCuota)
                strWriter.WriteLine("{0,-30} = [{1}]", " Duración del préstamo en Meses.", Me.DuracionPrestamoMeses)
                strWriter.WriteLine("{0,-30} = [{1}]", " Suma intereses Total pagado....", Me.TotalInteresesPagados)
                strWriter.WriteLine("{0,-30} = [{1}]", " Total capital devuelto.........", Me.TotalCapitalAmortizado)
                If String.IsNullOrWhiteSpace(Me.CuadroAmortizacionString) Then
                    strWriter.WriteLine("{0,-30} = El cuadro de amortización NO existe")
                Else
                    strWriter.WriteLine("{0,-30} = El cuadro de amortización SI existe")
                End If
                strWriter.WriteLine("----")
                strWriter.WriteLine("Datos del error")
                strWriter.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    strWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType Is Nothing) Then
                        strWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    strWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                strWriter.WriteLine()
                strWriter.WriteLine("/ Eof")
                strWriter.Flush()
                strMensajeError = strWriter.ToString
            End Using

            ' Every failure in the calculation reaches the caller as ArgumentException. Its
            ' message lists the working values and its InnerException is the original exception.
            Throw New ArgumentException(strMensajeError, ex)
        End Try

        ' ------------------------------------------
        Call Me.OnPropertyChanging(NameOf(ImporteDeCadaCuota))
        Me.campoImporteDeCadaCuota = auxResultadoAplicacionFormula
        Call Me.OnPropertyChanged(NameOf(ImporteDeCadaCuota))

    End Sub ' End del calculo de la anualidad

#End Region

#Region "Métodos Publicos (Generales)"

    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Esta es la función maestrar calcula los resultados
    ''' Gastos del préstamo
    ''' Base imponible 
    ''' Capital ampliado con impuestos
    ''' Nuemro de cuotas
    ''' Duracion del prestamo
    ''' Importe cada cuota
    ''' Total capital amortizado
    ''' Total intereses del préstamo
    ''' Coste total amortizado
    ''' TIM
    ''' TAE
    '''
    ''' </summary>
    Public Sub ExecuteTrabajo()
        ' Generamos el cuadro de amortización
        GenerarCuadroAmortizacion()

    End Sub

    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Esta es la función maestra y generamos el cuadro de amortizacon
    ''' Calcula de forma particular, el contenido de cada cuota.
    ''' Puede comezar en cualquier momento del vencimiento
    ''' </summary>
    Public Sub GenerarCuadroAmortizacion()

        ' Recomputes the cuota, builds the table row by row, stores the totals, then sets
        ' CuadroAmortizacionString to header + table + cost breakdown. The breakdown is estimated
        ' again from the current price, and GastosDelPrestamo and CapitalPrestado are not changed
        ' here. Failures inside AuxCalculoAnualidad arrive as ArgumentException.
        Dim intNumLineaPago As Integer
        Dim datFechaVencimientoCuota As Date
        ' Capital Vivo, Intereses, Anualidad, Amortización, 
        Dim decCapitalVivoCuota, decIntereseCuota, decCapitalAmortizadoCuota As Decimal

        Dim decCapitalPendienteCuota As Decimal
        Dim decTotalIntereseCuotasPagadas, decTotalCapitalCuotasPagadas, decAuxAmortizacion As Decimal

        Dim TextoCuadroAmortizacion As StringBuilder = New StringBuilder(1024)
        Dim TextoInformacion As StringBuilder = New StringBuilder(1024)
        Dim tab As String = New String(" "c, 5)

        Dim InteresPeriodicoEnTantoporUno As Decimal '  Tipo de interés periódico

        Try
            ' ###########################################
            ' # PASO 0
            ' ###########################################

            intNumLineaPago = 0

            ' Tomammos los datos iniciales del préstamo del objeto comun padre del interfaz de la vista-modelo(Datos del prestamo)
            datFechaVencimientoCuota = Me.FechaFormalizacionPrestamo

            ' capital en cada cuota
            ' Como primera fila, el capital inicial y el valor calculado de capital enviado 
            decCapitalVivoCuota = Me.CapitalPrestado

            ' Inicializo los valores
            decTotalIntereseCuotasPagadas = Decimal.Zero
            decTotalCapitalCuotasPagadas = Decimal.Zero

            ' ---------------------------------
            ' Obtenemos el tipo de interés periódico
            InteresPeriodicoEnTantoporUno = Decimal.Zero
            ' Same periodic-rate formula as in AuxCalculoAnualidad. Both must stay identical, or
            ' the rows no longer pay off the capital with the fixed cuota.
            InteresPeriodicoEnTantoporUno = Decimal.Divide(Decimal.Multiply(Me.Periodicidad, Me.InteresAnual), 1200) ' (1/100) pasar a tanto por uno

            ' ###########################################
            ' # Cabecera del cuadro de amortización
            ' ###########################################
            TextoCuadroAmortizacion.Append(vbCrLf)
            TextoCuadroAmortizacion.Append(vbCrLf)
            TextoCuadroAmortizacion.AppendFormat(" {0,55} ", " CUADRO DE AMORTIZACION ")
            TextoCuadroAmortizacion.Append(vbCrLf)
            TextoCuadroAmortizacion.Append(vbCrLf)
            ' The header widths 5, 11, 15, 14, 14 and 15 must match the row formats and
            ' MontarLineaSeparacion so the columns line up.
            TextoCuadroAmortizacion.Append(MontarLineaSeparacion())
            TextoCuadroAmortizacion.AppendFormat(" |{0,5}", "Cuota")
            TextoCuadroAmortizacion.AppendFormat(" |{0,11}", "Fecha")
            TextoCuadroAmortizacion.AppendFormat(" |{0,15}", "C.Inicial")
            TextoCuadroAmortizacion.AppendFormat(" |{0,14}", "Intereses")
            TextoCuadroAmortizacion.AppendFormat(" |{0,14}", "C.Amortizado")
            TextoCuadroAmortizacion.AppendFormat(" |{0,15}", "C.Pendiente")
            TextoCuadroAmortizacion.Append(" | ")
            TextoCuadroAmortizacion.Append(vbCrLf)
            TextoCuadroAmortizacion.Append(MontarLineaSeparacion())

            ' #########################################################################
            'Obtenemos cantidad de cada pago
            '
            ' ---------------------------------
            ' Esta rutina tiene que indicar las casuisticas existentes para no realizar el cálculo
            ' es decir "Verifica que existan datos para realizar el calculo"
            '   Capital asignado es 0 o negativo
            '   Interés <0 
            '   Años <= 0 
            '
            ' ---------------------------------
            ' Calculamos la "anualidad" la cantidad a pagar a cada intervalo
            '
            ' Llamamos a la rutina que calcual el al Anualidad (La cantidad que paga)
            AuxCalculoAnualidad()

            ' ###########################################
            ' # PASO 1 Creamos el texto - Cuadro de amortización
            ' ###########################################
            Dim ImporteCadaCuotaFijaPeriodica As Decimal = Me.ImporteDeCadaCuota

            ' Creamos tantas filas (0:n) como pagos mensuales hay que realizar para amotizar totalmente el prestamo
            For intCounter As Integer = 1 To Me.NumeroTotalDeCuotas

                ' Each row takes interest = pending capital × periodic rate and amortization =
                ' fixed cuota − interest. Example: 100,000 at 3 % monthly over 360 months has a
                ' cuota of about 421.60; row 1 has interest 250.00 and amortization about 171.60,
                ' leaving about 99,828.40. With zero cuotas the loop does not run and every total
                ' stays 0.
                intNumLineaPago += 1

                ' sumamos a la fecha de formalizacion el intervalo (mensual) del pago
                datFechaVencimientoCuota = IncrementarFecha(datFechaVencimientoCuota)

                ' El capital pendiente, en cada cuota
                decCapitalPendienteCuota = decCapitalVivoCuota

                ' calculamos la cantidad de intereses qua hay que pagar en esta cuota
                decIntereseCuota = decCapitalPendienteCuota * InteresPeriodicoEnTantoporUno

                ' extraealmente calculamos cuanto capital del total de la cuota se va a
                ' destinar a pagar la cuota
                decAuxAmortizacion = (ImporteCadaCuotaFijaPeriodica - decIntereseCuota)

                ' El capital pendiente de pagar, tendra reducida esta cantidad (Por que se ha amortizado)
                decCapitalPendienteCuota = decCapitalVivoCuota - decAuxAmortizacion

                ' Guardamos los datos de amortización y los intereses de la cuota
                decTotalCapitalCuotasPagadas = decTotalCapitalCuotasPagadas + decAuxAmortizacion
                decTotalIntereseCuotasPagadas = decTotalIntereseCuotasPagadas + decIntereseCuota


                ' AppendFormat uses the current culture for "#,##0.00 €", as does
                ' ToShortDateString, so separators and date order follow regional settings.
                TextoCuadroAmortizacion.AppendFormat(" |{0,5:#,##0}", intNumLineaPago)
                TextoCuadroAmortizacion.AppendFormat(" |{0,11}", datFechaVencimientoCuota.ToShortDateString)
                TextoCuadroAmortizacion.AppendFormat(" |{0,15:#,##0.00 €}", decCapitalVivoCuota)
                TextoCuadroAmortizacion.AppendFormat(" |{0,14:#,##0.00 €}", decIntereseCuota)
                TextoCuadroAmortizacion.AppendFormat(" |{0,14:#,##0.00 €}", decAuxAmortizacion)
                TextoCuadroAmortizacion.AppendFormat(" |{0,15:#,##0.00 €}", decCapitalPendienteCuota)
                TextoCuadroAmortizacion.Append(" | ")
                TextoCuadroAmortizacion.Append(vbCrLf)

                ' Actualizamos a la siguiente cuota dentro del bucle
                ' El capital pendiente se convirte en el capital vivo
                decCapitalVivoCuota = decCapitalPendienteCuota

            Next intCounter

            ' ################################################################
            '   Mostramos los totales
            ' ################################################################
            TextoCuadroAmortizacion.Append(MontarLineaSeparacion())
            ' In the totals row only the interest and amortized-capital columns carry values; the
            ' others are blanks padded to the same widths.
            TextoCuadroAmortizacion.AppendFormat(" |{0,5}", String.Empty)
            TextoCuadroAmortizacion.AppendFormat(" |{0,11}", String.Empty)
            TextoCuadroAmortizacion.AppendFormat(" |{0,15}", String.Empty)
            TextoCuadroAmortizacion.AppendFormat(" |{0,14:#,##0.00 €}", decTotalIntereseCuotasPagadas)
            TextoCuadroAmortizacion.AppendFormat(" |{0,14:#,##0.00 €}", decTotalCapitalCuotasPagadas)
            TextoCuadroAmortizacion.AppendFormat(" |{0,15}", String.Empty)
            TextoCuadroAmortizacion.Append(" | ")
            TextoCuadroAmortizacion.Append(vbCrLf)

            ' Terminamos con otra marca de línea
            TextoCuadroAmortizacion.Append(MontarLineaSeparacion())
            TextoCuadroAmortizacion.Append(vbCrLf)


            ' ###########################################
            ' # PASO 2 Actualizamos las propiedades calculadas
            ' ###########################################

            Me.TotalCapitalAmortizado = decTotalCapitalCuotasPagadas
            ' These totals must be stored before the header text below, because TIM and TAE return
            ' 0 unless TotalInteresesPagados is greater than zero. The TotalInteresesPagados
            ' setter turns a negative sum into 0, while the TotalCapitalAmortizado setter throws
            ' on one.
            Me.TotalInteresesPagados = decTotalIntereseCuotasPagadas
            Me.TotalCosteTotalPrestamo = decTotalIntereseCuotasPagadas + decTotalCapitalCuotasPagadas


            ' ###########################################
            ' # PASO 3 Creamos el texto - Cabecera informativa
            ' ###########################################

            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)

            ' 0. Indroduccion tabulada: Línea introductoria
            TextoInformacion.Append(tab)
            TextoInformacion.Append("  CUADRO DE AMORTIZACION ")
            TextoInformacion.Append(vbCrLf)

            ' 1. Introducimos una línea introductoria
            TextoInformacion.Append(tab)
            TextoInformacion.Append("  Préstamo a interés compuesto con cuota fija")
            TextoInformacion.Append(vbCrLf)

            ' 2. Linea+Fecha Localhora actual
            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("  Realizado el {0:d} a las {0:T}", Date.Now)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)

            ' ###########################################
            ' # Datos de entrada
            ' ###########################################
            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Fecha de Formalización del Préstamo ... {0,15} ", Me.FechaFormalizacionPrestamo.ToShortDateString)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Importe de la vivienda................. {0,15:#,##0.00} € ", Me.PrecioDeLaVivienda)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Gastos del préstamo.................... {0,15:#,##0.00} € ", Me.GastosDelPrestamo)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Capital Prestado ...................... {0,15:#,##0.00} € ", Me.CapitalPrestado)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Interés Anual ......................... {0,15:#,##0.00} % ", Me.InteresAnual)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            ' Integer / in Visual Basic gives a Double, so 30 months shows as 2.50 years.
            TextoInformacion.AppendFormat("Duración del Préstamo ................. {0,15:#,##0.00} Meses  ({1:#,##0.00} años) ", Me.DuracionPrestamoMeses, Me.DuracionPrestamoMeses / 12)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("La cuota se paga ...................... {0,15} ", Me.FormaPagoPrestamo.ToString)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)

            ' ###########################################
            ' # Datos Un poco mas calculados
            ' ###########################################
            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Numero de cuotas ...................... {0,15} ", Me.NumeroTotalDeCuotas.ToString)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Importe de una cuota (Anualidad)....... {0,15:#,##0.00} ", Me.ImporteDeCadaCuota)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)

            ' ###########################################
            ' # Datos calculados
            ' ###########################################
            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Capital amortizado .................... {0,15:#,##0.00} ", decTotalCapitalCuotasPagadas)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Intereses totales del préstamo ........ {0,15:#,##0.00} ", decTotalIntereseCuotasPagadas)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("Total a pagar (Capital + intereses) ... {0,15:#,##0.00} ", Me.TotalCosteTotalPrestamo)
            TextoInformacion.Append(vbCrLf)
            TextoInformacion.Append(vbCrLf)

            ' ###########################################
            ' # Otros datos
            ' ###########################################
            TextoInformacion.Append(tab)
            ' Read after the totals were stored above. Both values are 0 when no interest was
            ' paid.
            TextoInformacion.AppendFormat("TIM ......{0,15:#,##0.00} ", Me.TIM)
            TextoInformacion.Append(vbCrLf)

            TextoInformacion.Append(tab)
            TextoInformacion.AppendFormat("TAE ..... {0,15:#,##0.00} ", Me.TAE)
            TextoInformacion.Append(vbCrLf)

            ' ###########################################
            ' # Juntamos las dos partes del texto
            ' ###########################################
            ' Primero la cabecera (explicaciones)
            ' despues el cuadro de amortización
            Me.CuadroAmortizacionString = TextoInformacion.ToString & TextoCuadroAmortizacion.ToString

            ' ###########################################
            ' # Añadimos el desglose de GastosDelPrestamo
            ' ###########################################
            Me.CuadroAmortizacionString = Me.CuadroAmortizacionString & AuxGastosDelPrestamoCalculoAproximadoDeGastos() _
                                                                        .TextoConElDesgloseDeGastos

            ' ###########################################
            ' # FIN de Resultados
            ' ###########################################
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Genera la línea de separación del cuadro de amortización
    ''' </summary>
    ''' <returns>Línea de separación con las columnas del cuadro</returns>
    Private Shared Function MontarLineaSeparacion() As String
        ' Each cell holds one dash fewer than its width, so the right-aligned dashes leave a
        ' leading space, matching the header and rows.
        Dim TextoLinea As StringBuilder = New StringBuilder(512)

        Try
            TextoLinea.AppendFormat(" |{0,5}", New String("-"c, 3))
            TextoLinea.AppendFormat(" |{0,11}", New String("-"c, 10))
            TextoLinea.AppendFormat(" |{0,15}", New String("-"c, 14))
            TextoLinea.AppendFormat(" |{0,14}", New String("-"c, 13))
            TextoLinea.AppendFormat(" |{0,14}", New String("-"c, 13))
            TextoLinea.AppendFormat(" |{0,15}", New String("-"c, 14))
            TextoLinea.Append(" | ")
            TextoLinea.Append(vbCrLf)

        Catch ex As Exception
            Throw
        End Try

        Return TextoLinea.ToString
    End Function

    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Devuelve la fecha incremetándola en 1 periodo
    ''' </summary>
    ''' <param name="unaFecha">Fecha de partida</param>
    ''' <returns>Fecha de partida incrementado en 1 periodo</returns>
    Private Function IncrementarFecha(ByVal unaFecha As Date) As Date

        Try
            ' DateAdd by months keeps the day when it exists and otherwise uses the last day of
            ' the target month, so January 31 plus one month gives February 28 or 29. Each due
            ' date is built from the previous one, so later rows stay on that shorter day (March
            ' 28, April 28, ...). The first row falls one whole period after the formalization
            ' date.
            Select Case Me.FormaPagoPrestamo

                Case PeriodicidadPagoPrestamoEnum.Anual
                    IncrementarFecha = DateAdd(DateInterval.Month, 12, unaFecha)

                Case PeriodicidadPagoPrestamoEnum.Bimensual
                    IncrementarFecha = DateAdd(DateInterval.Month, 2, unaFecha)

                Case PeriodicidadPagoPrestamoEnum.Cuatrimestral
                    IncrementarFecha = DateAdd(DateInterval.Month, 4, unaFecha)

                Case PeriodicidadPagoPrestamoEnum.Mensual
                    IncrementarFecha = DateAdd(DateInterval.Month, 1, unaFecha)

                Case PeriodicidadPagoPrestamoEnum.Semestral
                    IncrementarFecha = DateAdd(DateInterval.Month, 6, unaFecha)

                Case PeriodicidadPagoPrestamoEnum.Trimestral
                    IncrementarFecha = DateAdd(DateInterval.Month, 3, unaFecha)

                Case Else

                    Throw New EnumeracionElseException2020(Me.FormaPagoPrestamo, NameOf(IncrementarFecha))

            End Select

        Catch ex As Exception
            Throw
        End Try

    End Function

    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Este procedimiento se encarga de exportar el cuadro de amortizacion
    ''' </summary>
    Public Sub MostrarCuadroAmortizacionEnNotePad()
        ' GetTempFileName creates an empty file with a unique name; the text is written into it
        ' and Notepad is asked to open it. The file is deleted as soon as the launch call returns.
        ' The Delete is reached only if saving and launching did not throw; otherwise the
        ' temporary file remains.
        Dim strNombreFicheroTemporal As String

        Try

            ' Creamos un archivo temporal para grabar en él los resultados
            ' Obtenemos el nombre del archivo temporal
            strNombreFicheroTemporal = System.IO.Path.GetTempFileName

            ' Volcamos el contenido del cuadro de amortización
            ' al archivo
            Using objGraba As New FileSaveTxtGalvarel2024

                objGraba.ValorEntradaNombreFicheroFI = New System.IO.FileInfo(strNombreFicheroTemporal)
                objGraba.ValorEntradaTextoQueSeGraba = Me.CuadroAmortizacionString
                objGraba.ExecuteTrabajo()

                ' Usamos un lanzador con control de excepcion para lanzar el archivo grabado
                ' el Notepad
                ' El código Necesario se encuentra en otro proyecto (DLL)
                ' Desde aqui realizamos una petición, 
                ' No sabe si lo lanza el Notepad, 
                ' No sabe si el sistema saca una ventana con los programas disponibles.
                Lanzar.WpfLanzarNotepad.TryLanzarNotepad(objGraba.ValorEntradaNombreFicheroFI)

            End Using        ' Fin Del writer

            ' Destruimos el archivo temporal
            System.IO.File.Delete(strNombreFicheroTemporal)


        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Devuelve a las propiedades del objeto (sin inicializar) sus valores por defecto
    ''' </summary>
    Public Sub Reset()

        ' Resetear los datos que proceden de módulos
        Me.PrecioDeLaVivienda = Decimal.Zero

        ' Order matters here. Price and gastos are cleared first because a change to either
        ' recomputes CapitalPrestado. CapitalPrestado is then set to 0, which
        ' holds because both inputs are 0.
        Me.GastosDelPrestamo = Decimal.Zero
        Me.CapitalPrestado = Decimal.Zero ' Se regenera automáticamente

        ' -----------------------------
        ' LAS VARIABLES del préstamo (Individuales)
        ' desde aquí
        Me.InteresAnual = Decimal.Zero
        Me.DuracionPrestamoMeses = 0
        Me.FormaPagoPrestamo = PeriodicidadPagoPrestamoEnum.Mensual
        ' Now carries the time of day. Due dates inherit it, but ToShortDateString shows only the
        ' date.
        Me.FechaFormalizacionPrestamo = System.DateTime.Now


        Me.ImporteDeCadaCuota = Decimal.Zero ' Se regenera automáticamente
        Me.TotalInteresesPagados = Decimal.Zero ' Se regenera automáticamente
        Me.TotalCapitalAmortizado = Decimal.Zero

        Me.TotalCosteTotalPrestamo = Decimal.Zero

        ' -------
        ' Como final limpiamos el cuadro de amortizacion
        Me.campoCuadroAmortizacionString = String.Empty

        ' Borramos el texto descriptico con el desglose de Gastos
        Me.campoGastosDelPrestamoDescripcionString = String.Empty

        Me.campoGastosDelPrestamoDescripcionString = String.Empty


    End Sub

#End Region

#Region "Métodos Compartidos Generales"

    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Función executada desde la vista para crear un objeto nuevo
    ''' </summary>
    ''' <returns> Objeto convertido a vacio</returns>
    Public Shared Function Empty() As DatosPrestamoVO
        ' Returns a new default instance on every call, never a shared one.
        Return CreateNew()
    End Function

#End Region

#Region "Prorpiedades Privadas encapsuladas"

    Private campoPrecioDeLaVivienda As Decimal
    Private campoGastosDelPrestamo As Decimal
    ''' <summary>
    ''' Proiedad que indica el capital asignando al cálculo 
    ''' Es la suma de [precio con gastos del préstamo+Impuestos]
    ''' </summary>
    Private campoCapitalTotalPrestado As Decimal ' Capital asignando al calculo

    Private campoInteresAnual As Decimal
    Private campoDuracionPrestamoMeses As Integer ' Cantidad máxima 
    Private campoFormaPagoPrestamo As PeriodicidadPagoPrestamoEnum
    Private campoFechaFormalizacionPrestamo As Date


    ' Si es de tipo Lazo Fijo
    ' El valor se generá al introducir los datos
    ' luego se autoformatea
    ' Y se mantiene en la propiedad privada
    Private campoImporteDeCadaCuota As Decimal = 0


    ' Totales
    '
    ' Sumatorio de intereses pagados en todo el prestamo
    Private campoTotalInteresesTotalesPagados As Decimal = 0

    ' Total de capital pagado 
    ' Suele coincidir con el capital+gastos(Impuestos ajenos)
    Private campoTotalCapitalDevuelto As Decimal = 0

    ' Información adicional
    ' Total coste sin incluir costes + gasto
    Private campoTotalCosteTotalPrestamo As Decimal = 0

    ' Es modificable desde public x Shared Cadena
    Private campoCuadroAmortizacionString As String = String.Empty


    ''' <summary>
    ''' Holds Nothing until the constructor's Reset sets it to an empty string.
    ''' </summary>
    Private campoGastosDelPrestamoDescripcionString As String

#End Region

#Region "Prorpiedades Privadas NO encapsuladas"

#End Region

#Region "Prorpiedades publicas encapsuladas"
    ' **********************************************************
    ' Finalizado
    ' **********************************************************
    ''' <summary>
    ''' Precio del PrestamoVivienda bruto de la vivienda sin gastos del préstamo
    ''' 
    ''' </summary>
    ''' <value>Indica el precio de la vivienda sin gastos (Cuota del préstamo)</value>
    Public Property PrecioDeLaVivienda As Decimal
        Get
            Return Me.campoPrecioDeLaVivienda
        End Get

        Set(ByVal value As Decimal)

            ' valodo de seguridad
            ArgumentOutOfRangeException.ThrowIfNegative(value, NameOf(value))

            ' convertimos e los redondeamos a 2 decimales
            value = RedondearConDosDecimales(value)

            ' Notifies only on a real change after rounding. Like GastosDelPrestamo, a new price
            ' updates CapitalPrestado to price + gastos.
            If Not (Decimal.Equals(value, Me.campoPrecioDeLaVivienda)) Then

                Call Me.OnPropertyChanging(NameOf(PrecioDeLaVivienda))
                Me.campoPrecioDeLaVivienda = value
                Call Me.OnPropertyChanged(NameOf(PrecioDeLaVivienda))

                ' actualizamos el capital total (capital+gastos)
                Me.CapitalPrestado = Me.PrecioDeLaVivienda + Me.GastosDelPrestamo

            End If

        End Set
    End Property

    ''' <summary>
    ''' Gastos ASOCIADOS al préstamo del banco
    ''' hay que resituir toda la estructura del texto del desglose GAstos de esta propiedad
    ''' Al establecer un valor, hay que generar el texto
    '''
    ''' Parece ser que es importe de los gastos Absoluto 
    ''' <value>Gastos asociados al prestamo (Gestoria, etc)</value>
    ''' </summary>
    ''' <returns>Coste de los GastosDelPrestamo del prestamoVivienda</returns>
    Public Property GastosDelPrestamo As Decimal
        Get
            Return Me.campoGastosDelPrestamo
        End Get

        Set(ByVal value As Decimal)

            ' ATENCION si es menor que 0 Lanza una excepcion
            ArgumentOutOfRangeException.ThrowIfNegative(value, NameOf(value))

            ' Redondeamos
            value = RedondearConDosDecimales(value)

            ' Comprobamos si el nuevo valor establecido es == al valor actual
            If Not (Decimal.Equals(value, Me.campoGastosDelPrestamo)) Then

                ' Changing, assignment, then Changed, so listeners see the old value before the
                ' new one. Recomputing CapitalPrestado afterwards raises its own notification
                ' pair.
                Call OnPropertyChanging(NameOf(GastosDelPrestamo))
                Me.campoGastosDelPrestamo = value
                Call OnPropertyChanged(NameOf(GastosDelPrestamo))

                ' actualizamos el capital total (capital+gastos)
                Me.CapitalPrestado = Me.PrecioDeLaVivienda + Me.GastosDelPrestamo

            End If

        End Set
    End Property

    ''' <summary>
    ''' Textos que mustra de forma detallada los gastos del préstamo
    ''' </summary>
    Public ReadOnly Property GastosDelPrestamoDescripcionString As String
        Get
            Return Me.campoGastosDelPrestamoDescripcionString
        End Get
    End Property

    ''' <summary>
    ''' Esta propiedad actualizada con la suma
    ''' del precio - sin gastos -
    ''' más el coste de los gastos
    ''' Punto de inicio para todos los calculos
    ''' 
    ''' Nunca sexta este precio estático hay que dejarlo con su formula.
    ''' </summary>
    ''' <returns>Capital total a amortizar del préstamo BBDD principal</returns>
    Public Property CapitalPrestado As Decimal
        Get
            'Suponemos que esta condicion se cumple
            If (Me.campoCapitalTotalPrestado <= Decimal.Zero) Then
                ' Dejo los caches asotados
                Me.campoCapitalTotalPrestado = Me.PrecioDeLaVivienda + Me.GastosDelPrestamo
            End If

            ' By this point a field at or below zero has been replaced with PrecioDeLaVivienda +
            ' GastosDelPrestamo, written straight to the field with no notification. So setting
            ' CapitalPrestado to 0 does not stick while price or gastos are positive; the next
            ' read returns their sum.
            Return Me.campoCapitalTotalPrestado
        End Get

        Set(ByVal value As Decimal)

            ' Si el valor es < 0 da un error
            ArgumentOutOfRangeException.ThrowIfNegative(value, NameOf(value))

            ' redondeamos a 2 decimales
            value = RedondearConDosDecimales(value)

            If Not (Decimal.Equals(value, Me.campoCapitalTotalPrestado)) Then

                Call Me.OnPropertyChanging(NameOf(CapitalPrestado))
                Me.campoCapitalTotalPrestado = value
                Call OnPropertyChanged(NameOf(CapitalPrestado))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Interes ANUAL del préstamo
    ''' Imm (Indice Mensual Minimo) + Diferencia
    ''' 
    ''' Tipo de cambio ANUAL aplicado
    ''' </summary>
    Public Property InteresAnual As Decimal
        Get
            Return campoInteresAnual
        End Get

        Set(ByVal value As Decimal)
            ' The value is a percent, not per unit, so 3.5 means 3.5 %. The range is 0 to 100
            ' inclusive, checked before rounding to two decimals.
            ArgumentOutOfRangeException.ThrowIfNegative(value, NameOf(value))
            ArgumentOutOfRangeException.ThrowIfGreaterThan(value, 100D, NameOf(value))

            ' redondeamos a 2 decimales
            value = RedondearConDosDecimales(value)

            If Not (Decimal.Equals(value, Me.campoInteresAnual)) Then

                Call Me.OnPropertyChanging(NameOf(InteresAnual))
                campoInteresAnual = value
                Call Me.OnPropertyChanged(NameOf(InteresAnual))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Número total de periodos pactados
    ''' </summary>
    ''' <returns>Numero total de periodos</returns>
    Public Property DuracionPrestamoMeses As Integer
        Get
            Return campoDuracionPrestamoMeses
        End Get

        Set(ByVal value As Integer)
            ' The range is 0 to 600 months inclusive. Zero is accepted and yields a cuota of 0 and
            ' a table with no rows.
            ArgumentOutOfRangeException.ThrowIfNegative(value, NameOf(value))

            ' No queremos que el periodo sea mayor de 600 meses (50 años)
            ArgumentOutOfRangeException.ThrowIfGreaterThan(value, 600, NameOf(value))

            If Not (Object.Equals(value, Me.campoDuracionPrestamoMeses)) Then

                Call Me.OnPropertyChanging(NameOf(DuracionPrestamoMeses))
                campoDuracionPrestamoMeses = value
                Call Me.OnPropertyChanged(NameOf(DuracionPrestamoMeses))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Indica cula es la periodicidad de pagos programados,
    ''' Mensual, trimestral, semestral
    ''' </summary>
    Public Property FormaPagoPrestamo As PeriodicidadPagoPrestamoEnum
        Get

            Return campoFormaPagoPrestamo
        End Get

        Set(ByVal value As PeriodicidadPagoPrestamoEnum)

            ' The value is not validated here. A value outside the six listed members is stored
            ' and only throws later, from Periodicidad, NumeroPagosHechosEnUnAño or
            ' IncrementarFecha.
            If (value <> Me.campoFormaPagoPrestamo) Then

                Call Me.OnPropertyChanging(NameOf(FormaPagoPrestamo))
                campoFormaPagoPrestamo = value
                Call Me.OnPropertyChanged(NameOf(FormaPagoPrestamo))

            End If
        End Set
    End Property


    ''' <summary>
    ''' Fecha de arranque del préstamo bancario
    ''' </summary>
    Public Property FechaFormalizacionPrestamo As Date
        Get
            Return campoFechaFormalizacionPrestamo
        End Get

        Set(ByVal value As Date)

            If Not (Date.Equals(value, Me.campoFechaFormalizacionPrestamo)) Then

                Call Me.OnPropertyChanging(NameOf(FechaFormalizacionPrestamo))
                campoFechaFormalizacionPrestamo = value
                Call Me.OnPropertyChanged(NameOf(FechaFormalizacionPrestamo))

            End If

        End Set
    End Property


    ' ---------------------------------------------------------------------------------------------------
    '
    '                       Rutinas claves del préstamo para su calculo
    '                               Cálculo de Anualidad
    '
    ' ---------------------------------------------------------------------------------------------------


    ''' <summary>
    ''' Número de meses que hay en cada periodo de pago
    ''' </summary>
    Private ReadOnly Property Periodicidad As Integer
        Get
            ' Months in one payment period. For every case, Periodicidad ×
            ' NumeroPagosHechosEnUnAño = 12. This Select, the one in NumeroPagosHechosEnUnAño and
            ' the one in IncrementarFecha must list the same enum members.
            Dim intAuxMesesPorPeriodo As Integer

            Select Case FormaPagoPrestamo

                Case PeriodicidadPagoPrestamoEnum.Anual

                    intAuxMesesPorPeriodo = 12 \ 1

                Case PeriodicidadPagoPrestamoEnum.Semestral

                    intAuxMesesPorPeriodo = 12 \ 2

                Case PeriodicidadPagoPrestamoEnum.Cuatrimestral

                    intAuxMesesPorPeriodo = 12 \ 3

                Case PeriodicidadPagoPrestamoEnum.Trimestral

                    intAuxMesesPorPeriodo = 12 \ 4

                Case PeriodicidadPagoPrestamoEnum.Bimensual

                    intAuxMesesPorPeriodo = 12 \ 6

                Case PeriodicidadPagoPrestamoEnum.Mensual

                    intAuxMesesPorPeriodo = 12 \ 12

                Case Else

                    Throw New EnumeracionElseException2020(Me.FormaPagoPrestamo, NameOf(Periodicidad))

            End Select

            Return intAuxMesesPorPeriodo

        End Get


    End Property

    ''' <summary>
    ''' Número de pagos que se realizan en un año
    ''' </summary>
    Private ReadOnly Property NumeroPagosHechosEnUnAño As Integer
        Get
            Dim intAuxNumeroDivisiones As Integer

            Select Case FormaPagoPrestamo

                Case PeriodicidadPagoPrestamoEnum.Anual

                    intAuxNumeroDivisiones = 1

                Case PeriodicidadPagoPrestamoEnum.Semestral

                    intAuxNumeroDivisiones = 2

                Case PeriodicidadPagoPrestamoEnum.Cuatrimestral

                    intAuxNumeroDivisiones = 3

                Case PeriodicidadPagoPrestamoEnum.Trimestral

                    intAuxNumeroDivisiones = 4

                Case PeriodicidadPagoPrestamoEnum.Bimensual

                    intAuxNumeroDivisiones = 6

                Case PeriodicidadPagoPrestamoEnum.Mensual

                    intAuxNumeroDivisiones = 12

                Case Else

                    Throw New EnumeracionElseException2020(Me.FormaPagoPrestamo, NameOf(NumeroPagosHechosEnUnAño))

            End Select

            Return intAuxNumeroDivisiones

        End Get


    End Property

    ''' <summary>
    ''' Devuelve el numero de cuotas que hay que 
    ''' hacer en total para amortizar
    ''' Igualmente indica el numero de pagos que hay que hcer
    ''' </summary>
    Public ReadOnly Property NumeroTotalDeCuotas As Integer
        Get
            Dim intPeriodicidad As Integer

            ' Rows = months ÷ months per period, rounded half away from zero. 25 months quarterly
            ' gives 8, 3 months semestral gives 1 (0.5 rounds up), and 5 months annual gives 0. So
            ' rows × period need not equal DuracionPrestamoMeses.
            intPeriodicidad = Me.Periodicidad    ' Meses de cada periodo (Mensual, Anual, etc)

            ' Calculamos las divisiones
            ' Divida la cantidad en bruto entre el numero de meses de cada periodo.
            Return CInt(Math.Round((Me.DuracionPrestamoMeses / intPeriodicidad), 0,
                                                      MidpointRounding.AwayFromZero))
        End Get
    End Property


    ''' <summary>
    ''' Importe de cada cuota
    ''' Es la cantidad optenida de aplicar la fórmula descrita dentro de la clase.
    ''' Y que combina la cantidad prestada, con las cantidades y lada cuota
    ''' No tiene establecido valor inicial
    ''' </summary>
    ''' <Returns> Cantidad (Anualidad/Cuota) en caso de utilizar un método de cuota fija</Returns>
    Public Property ImporteDeCadaCuota As Decimal
        Get

            Return campoImporteDeCadaCuota
        End Get

        Set(ByVal value As Decimal)

            ArgumentOutOfRangeException.ThrowIfNegative(value, NameOf(value))

            value = RedondearConDosDecimales(value)

            If Not (Decimal.Equals(value, Me.campoImporteDeCadaCuota)) Then

                Call Me.OnPropertyChanging(NameOf(ImporteDeCadaCuota))
                campoImporteDeCadaCuota = value
                Call Me.OnPropertyChanged(NameOf(ImporteDeCadaCuota))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Sumatorio total de intereses pagados a lo largo del préstamo
    '''  en todos los periodos llevábamos a cabo
    ''' </summary>
    Public Property TotalInteresesPagados As Decimal
        Get

            Return Me.campoTotalInteresesTotalesPagados
        End Get

        Set(ByVal value As Decimal)

            ' Corrección
            If (Decimal.Compare(value, 0) < 0) Then
                ' A negative total is clamped to 0 instead of throwing, unlike the other totals.
                value = 0
            End If

            value = RedondearConDosDecimales(value)

            If Not (Decimal.Equals(value, Me.campoTotalInteresesTotalesPagados)) Then

                Call Me.OnPropertyChanging(NameOf(TotalInteresesPagados))
                Me.campoTotalInteresesTotalesPagados = value
                Call Me.OnPropertyChanged(NameOf(TotalInteresesPagados))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Capital total que se ha amortizando
    ''' </summary>
    Public Property TotalCapitalAmortizado As Decimal
        Get
            Return campoTotalCapitalDevuelto
        End Get

        Set(ByVal value As Decimal)

            ArgumentOutOfRangeException.ThrowIfNegative(value, NameOf(value))

            value = RedondearConDosDecimales(value)

            If Not (Decimal.Equals(value, Me.campoTotalCapitalDevuelto)) Then

                Call Me.OnPropertyChanging(NameOf(TotalCapitalAmortizado))
                campoTotalCapitalDevuelto = value
                Call Me.OnPropertyChanged(NameOf(TotalCapitalAmortizado))

            End If

        End Set
    End Property


    ''' <summary>
    ''' Cantidad total pagada a lo largo del prestamo
    ''' (capital amortizado más intereses)
    ''' </summary>
    Public Property TotalCosteTotalPrestamo As Decimal
        Get
            Return campoTotalCosteTotalPrestamo
        End Get

        Set(ByVal value As Decimal)

            ArgumentOutOfRangeException.ThrowIfNegative(value, NameOf(value))

            value = RedondearConDosDecimales(value)

            If Not (Decimal.Equals(value, Me.campoTotalCosteTotalPrestamo)) Then

                Call Me.OnPropertyChanging(NameOf(TotalCosteTotalPrestamo))
                campoTotalCosteTotalPrestamo = value
                Call Me.OnPropertyChanged(NameOf(TotalCosteTotalPrestamo))

            End If

        End Set
    End Property

    ''' <summary>
    ''' Propiedad que no se guarda
    ''' Toma el observador TIM
    ''' 
    ''' TIM es el interés anual del préstamo redondeado a 2 decimales
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property TIM As Decimal
        Get
            ' #########################################################################################
            ' Realizamos varias comprobaciones
            ' 1) Comprobamos que hay intereses pagados
            ' 2) Comprobamos que tenemos precio de la vivienda
            ' #########################################################################################

            ' Comprobamos que el total de intereses pagados sea positivo
            If (Decimal.Compare(Me.TotalInteresesPagados, Decimal.Zero) <= 0) Then
                ' TIM equals InteresAnual only once a table with positive interest exists and the
                ' price is positive. A zero-interest loan therefore shows 0.
                Return Decimal.Zero
                ' ###########################################
                ' # Continua en otra Instruccion
                ' ###########################################

            End If

            ' Comprobamos que el precio de la vivienda tenga un valor positivo
            If (Decimal.Compare(Me.PrecioDeLaVivienda, Decimal.Zero) <= 0) Then
                Return Decimal.Zero
                ' ###########################################
                ' # Continua en otra Instruccion
                ' ###########################################

            End If

            ' Devolvemos el interés anual redondeado
            Return RedondearConDosDecimales(Me.InteresAnual)

        End Get
    End Property

    ''' <summary>
    ''' Propiedad que no se guarda
    ''' Toma el observador TAE propiamente dicho no existe hay que calcularlo
    ''' 
    ''' Fórmula TAE
    ''' ============================================================================================================
    '''
    ''' tae = ((1 + (tin / f)) ^ f) - 1
    ''' donde:
    ''' TAE: tasa anual equivalente.
    ''' TIN: tipo de interés nominal.
    ''' f: frecuencia de los pagos. Por ejemplo, mensual = 12. 
    '''
    ''' ============================================================================================================
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property TAE As Decimal
        Get
            Dim NumerosPagoAnuales As Integer
            Dim DecTae As Decimal
            Dim DecTin As Decimal
            Dim DecBasePotencia As Decimal

            ' Comprobamos que el total de intereses pagados sea positivo
            If (Decimal.Compare(Me.TotalInteresesPagados, Decimal.Zero) <= 0) Then
                Return Decimal.Zero
                ' ###########################################
                ' # Continua en otra Instruccion
                ' ###########################################

            End If

            ' -----------------------------------------------
            ' Cálculo de la TAE
            ' ----------------------------------------------
            '    tae = ((1 + (tin / f)) ^ f) - 1
            ' ----------------------------------------------
            NumerosPagoAnuales = Me.NumeroPagosHechosEnUnAño
            ' -----------------------------------------------
            DecTin = Decimal.Divide(Me.InteresAnual, 100)
            ' DecTin is the annual rate per unit. With 8 % paid monthly: 1 + 0.08 / 12 = 1.0066667.
            DecBasePotencia = Decimal.One + Decimal.Divide(DecTin, NumerosPagoAnuales)
            ' Math.Pow works in Double: 1.0066667^12 − 1 ≈ 0.0830, giving 8.30. Only InteresAnual
            ' and the payment frequency enter; gastos do not. The value is computed on each read,
            ' so no PropertyChanged fires for it when its inputs change.
            DecTae = Decimal.Multiply(New Decimal(Math.Pow(Convert.ToDouble(DecBasePotencia), CDbl(NumerosPagoAnuales)) - 1), 100)

            Return RedondearConDosDecimales(DecTae)

        End Get
    End Property


    ''' <summary>
    ''' campoCuadroAmortizacionString
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CuadroAmortizacionString As String
        Get
            Return campoCuadroAmortizacionString
        End Get
        Set(ByVal Value As String)

            ' String.Equals is ordinal, so assigning an identical string raises no notification.
            If Not (String.Equals(Value, Me.campoCuadroAmortizacionString)) Then
                Call Me.OnPropertyChanging(NameOf(CuadroAmortizacionString))
                campoCuadroAmortizacionString = Value
                Call Me.OnPropertyChanged(NameOf(CuadroAmortizacionString))
            End If

        End Set
    End Property

#End Region

#Region "Prorpiedades Publicas NO encapsuladas"

#End Region


#Region "GastosDelPrestamo"

    ''' <summary>
    ''' Redondea a dos decimales, la clase redondea a los 2 decimales informados
    ''' </summary>
    ''' <param name="paramNumeroDecimal">Valor numérico que hay que redondear"</param>
    ''' <returns>Devuelve el valor numérico con 2 decimales</returns>
    Private Shared Function RedondearConDosDecimales(ByVal paramNumeroDecimal As Decimal) As Decimal

        ' Banker's rounding: 2.345 becomes 2.34 and 2.355 becomes 2.36. Every setter that calls
        ' this stores at most two decimals.
        Return Math.Round(paramNumeroDecimal, 2, MidpointRounding.ToEven)

    End Function

    ''' <summary>
    ''' Esta estrutura facilita el retorno de los datos los gastos
    ''' y el desgloce de los mismos.
    ''' </summary>
    Private Structure DesgloseGastosEstruct

        ''' <summary>
        ''' Returned by value, holding the amount in whole units and the printable text.
        ''' </summary>
        Public ImporteGastos As Decimal
        Public TextoConElDesgloseDeGastos As String

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="paramImporteGastos"></param>
        ''' <param name="paramtextoConElDesgloseDeGastos"></param>
        Public Sub New(paramImporteGastos As Decimal, paramtextoConElDesgloseDeGastos As String)

            ImporteGastos = paramImporteGastos
            TextoConElDesgloseDeGastos = paramtextoConElDesgloseDeGastos
        End Sub


        ''' <summary>
        ''' Lets the structure print as its breakdown text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.TextoConElDesgloseDeGastos
        End Function

    End Structure


    ''' <summary>
    ''' Destruye la memoria reservada para el objeto
    ''' </summary>
    ''' <param name="paramQuienMeLLama">Quien me llama</param>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        ' Comprobamos si ya han destruido la clase
        If (Me.IsDisposed) Then
            ' A second Dispose does nothing.
            Exit Sub
        End If

        ' Paso 1, solo si viene por Dispose
        If (paramQuienMeLLama) Then
            ' Paso 2, Libera recursos administrados

            ' Nullificamos variables
            Me.campoPrecioDeLaVivienda = Decimal.Zero ' Decimal)
            ' Fields are cleared directly, so disposal raises no change notifications. When
            ' paramQuienMeLLama is False nothing is cleared and the base Dispose is not called.
            Me.campoGastosDelPrestamo = Decimal.Zero  ' Decimal)
            Me.campoCapitalTotalPrestado = Decimal.Zero ' Decimal)
            Me.campoInteresAnual = Decimal.Zero ' Decimal)
            Me.campoDuracionPrestamoMeses = 0 ' Integer)
            Me.campoFormaPagoPrestamo = PeriodicidadPagoPrestamoEnum.Mensual ' Integer)
            Me.campoFechaFormalizacionPrestamo = Date.MinValue ' Date)
            ' Importe de cada cuota
            Me.campoImporteDeCadaCuota = Decimal.Zero 'Decimal)
            ' Totales Generales
            Me.campoTotalInteresesTotalesPagados = Decimal.Zero 'Decimal)
            Me.campoTotalCapitalDevuelto = Decimal.Zero 'Decimal)

            Me.campoTotalCosteTotalPrestamo = Decimal.Zero 'Decimal)
            ' Cuadro de amortización
            Me.campoCuadroAmortizacionString = Nothing 'String)

            Me.campoGastosDelPrestamoDescripcionString = Nothing 'String)

            ' Llamamos al Padre
            MyBase.Dispose(True)

        End If

    End Sub

#End Region

End Class
