Option Explicit On
Option Strict On
Option Infer Off

Imports System.Globalization
Imports System.Windows.Controls
Imports System.IO

''' <summary>
''' WPF validation rule that collects every problem found in one pass and returns them as a single
''' message. The last result is kept for IsValid.
''' </summary>
Public Class TrabajoComprobacionCopiasDirectoriosValidationRule
    Inherits ValidationRule
    Implements IDisposable

    '-----VALIDAR - TaskResult----
    Public Property ResultadoValidacion As ValidationResult

    ''' <summary>
    ''' False until Validate has run, and again after Dispose clears the stored result.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            If (ResultadoValidacion Is Nothing) Then
                Return False
            Else
                Return ResultadoValidacion.IsValid
            End If
        End Get
    End Property

    Public Sub New()
        ' Starts invalid so IsValid cannot report success before any validation has happened.
        ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")
    End Sub

    Public Overrides Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult
        ResultadoValidacion = AuxFuncionValidadora(paramValue, paramCultureInfo)
        Return ResultadoValidacion
    End Function

    Private Function AuxFuncionValidadora(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult
        ' Stays valid unless at least one problem is collected below.
        Dim objResultadoValidacion As ValidationResult = ValidationResult.ValidResult '<--- Resultado final del proceso
        '--- Los mensajes de error, la causa del problema.....
        Dim lstProblemas As New List(Of String)

        ' StringWriter needs a format provider, so a missing culture falls back to the current
        ' one.
        If (paramCultureInfo Is Nothing) Then
            paramCultureInfo = CultureInfo.CurrentCulture
        End If

        'Este proceso es un poco más complejo....
        'Debemos controlar unas cuantas cosas que pueden ir mal a la hora de validar....
        'pasos:
        '1 - ¿El objeto [paramValue] es NULL?
        '2 - ¿El Objeto [paramValue] es del tipo deseado (o se puede hacer un casting con el)?
        '3 - Una vez tengo el objeto [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL] 
        '    - ¿La propiedad [ResultadoTask] es la adecuada según lo esperado?
        '4 - Ya todo está OK... se puede validar el objeto[TrabajoComprobacionCopiasDirectoriosTaskGALVAREL]

        If (paramValue Is Nothing) Then
            '1 - ¿El objeto [paramValue] es NULL?
            Using swMensajes As New StringWriter(paramCultureInfo)
                swMensajes.WriteLine("ERROR - Regla de negocio, El objeto a validar No puede tener un valor [NULL]")
                swMensajes.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL]")
                swMensajes.WriteLine("y en realidad contiene un valor [Nothing] ")

                swMensajes.Flush()
                Dim strMsg As String = swMensajes.ToString
                lstProblemas.Add(strMsg)
            End Using
        End If

        Dim objAValidarConvertido As TrabajoComprobacionCopiasDirectoriosTaskGALVAREL = Nothing
        ' Each step runs only when the earlier steps found nothing, so later steps can use the
        ' converted object without checking it again.
        If (lstProblemas.Count = 0) Then
            '2 - ¿El Objeto [paramValue] es del tipo deseado (o se puede hacer un casting con el)?
            Try
                '2-A intentar que [paramValue] se pueda convertir a un objeto [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL]
                objAValidarConvertido = CType(paramValue, TrabajoComprobacionCopiasDirectoriosTaskGALVAREL)
            Catch ex As Exception
                ' AQUI HA habido una EXCEPCIÓN
                ' NO SE PUEDE convertir el parámetro [paramValue] en algo del tipo [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL]
                Using swMensajes As New StringWriter(paramCultureInfo)
                    swMensajes.WriteLine("Problemas de conversión")
                    swMensajes.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser sel tipo [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL]")
                    swMensajes.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL]")
                    ' paramValue cannot be Nothing here, because the null case already stopped
                    ' this step.
                    swMensajes.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType)
                    swMensajes.WriteLine("Problema: {0}", ex.Message)

                    swMensajes.Flush()
                    Dim strMsg As String = swMensajes.ToString
                    lstProblemas.Add(strMsg)
                End Using
            End Try
        End If

        ' The origin and copy checks are independent, so both problems can be reported together.
        If (lstProblemas.Count = 0) Then
            'Seguimos....
            '3 - Una vez tengo el objeto [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL] 
            '    - ¿La propiedad [ResultadoTask] es la adecuada según lo esperado?
            '---OJO, aquí es donde deberemos programar las reglas de negocio [nuestras reglas de Validación]
            '--- que digan que un objeto del tipo [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL] sea o no válido

            With objAValidarConvertido
                'Me dice si existe el directorio origen
                If (objAValidarConvertido.EntradaDirectorioOrigen Is Nothing) Then
                    ' {0,-30} pads the label on the right to 30 characters so the dashes line up.
                    ' For example, "PROBLEMA. Directorio Copia " is 27 characters and gets 3
                    ' spaces.
                    lstProblemas.Add(String.Format("{0,-30} -- {1}", "PROBLEMA. Directorio Original ", "Tiene un valor NULL"))
                Else
                    If (objAValidarConvertido.EntradaDirectorioOrigen.Exists = False) Then
                        lstProblemas.Add(String.Format("{0,-30} -- {1}", "PROBLEMA. Directorio Original ", "No existe en el disco"))
                    End If
                End If

                '---8<------8<-----8<-------
                If (objAValidarConvertido.EntradaDirectorioDestino Is Nothing) Then
                    lstProblemas.Add(String.Format("{0,-30} -- {1}", "PROBLEMA. Directorio Copia ", "Tiene un valor NULL"))
                Else
                    If (objAValidarConvertido.EntradaDirectorioDestino.Exists = False) Then
                        lstProblemas.Add(String.Format("{0,-30} -- {1}", "PROBLEMA. Directorio Copia ", "No existe en el disco"))
                    End If
                End If
            End With
        End If

        'Formando parte mmm.... de lo más típico de dar importancia al ORDEN es en la validación de un DIRECTORIO
        'Aquí me pregunta si los DIRECTORIOS ORIGEN son el mismo que el DIRECTORIO DESTINO
        If (lstProblemas.Count = 0) Then
            ' Only reached when both directories are set and exist. The comparison ignores case,
            ' so paths that differ only in letter case count as the same folder.
            If (String.Equals(objAValidarConvertido.EntradaDirectorioOrigen.FullName, objAValidarConvertido.EntradaDirectorioDestino.FullName, StringComparison.InvariantCultureIgnoreCase)) Then
                lstProblemas.Add(String.Format("{0,-30} -- {1}", "PROBLEMA. Directorios iguales ", "El directorio origen y el directorio copia son el mismo"))
            End If
        End If

        '4 - Ya todo está OK... se puede validar el objeto [TrabajoComprobacionCopiasDirectoriosTaskGALVAREL]
        If (lstProblemas.Count > 0) Then
            Using swProblemas As New StringWriter(CultureInfo.CurrentCulture)
                swProblemas.WriteLine("----")
                swProblemas.WriteLine("PROBLEMAS DE VALIDACION ")
                ' The count line is added only when there are at least two problems.
                If (lstProblemas.Count > 1) Then
                    swProblemas.WriteLine("Encontrados  {0} problemas", lstProblemas.Count)
                End If
                For Each strProblema As String In lstProblemas
                    swProblemas.WriteLine(strProblema)
                Next

                swProblemas.Flush()
                Dim strProblemas As String = swProblemas.ToString
                objResultadoValidacion = New ValidationResult(False, strProblemas)
            End Using
        End If

        Return objResultadoValidacion
    End Function

#Region "Dispose"
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Private campoDisposedValue As Boolean
    ''' <summary>
    ''' Only the managed result is released. A second call does nothing, because the flag is already
    ''' set.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If (campoDisposedValue = False) Then
            If (paramQuienMeLLama = True) Then
                campoDisposedValue = True
                ' ---- Liberación de recursos manejados
                If (ResultadoValidacion Is Nothing = False) Then
                    ResultadoValidacion = Nothing
                End If
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' NO CAMBIE este código. Ponga el código de limpieza en el método "Dispose(paramQuienMeLLama As Boolean)".
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
