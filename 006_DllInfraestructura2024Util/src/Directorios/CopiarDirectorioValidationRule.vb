Imports Dll_Infraestructura2024.Util.Directorios
Imports Dll_Infraestructura2024.Util.Strings
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls
Namespace Directorios
''' <summary>
''' WPF rule for a CopiarDirectorioGALVAREL. Both paths go through UnDirectoryInfoValidacionRule, then
''' three disk and name checks run. Every problem found goes into one report.
''' </summary>
Public Class CopiarDirectorioValidationRule
    Inherits System.Windows.Controls.ValidationRule
    Implements IDisposable
#Region "Propiedades de acceso a las propiedades"
    Public Property ResultadoValidacion As ValidationResult
#End Region ' Propiedades de acceso a las propiedades

#Region "Override / Overload"

    Public ReadOnly Property IsValid() As Boolean
        Get
            If Me.ResultadoValidacion Is Nothing Then
                Return False
            End If
            Return Me.ResultadoValidacion.IsValid
        End Get
    End Property

#End Region ' Override / Overload

    ''' <summary>
    ''' Constructutor de instancia sin parámetros
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

    Public Shared Function CreateNew() As CopiarDirectorioValidationRule
        Return New CopiarDirectorioValidationRule
    End Function

    ''' <summary>
    ''' Valida un objeto [CopiarDirectorioGALVAREL]
    ''' </summary>
    ''' <param name="paramValue">La comparación con estos Items..</param>
    ''' <param name="paramCultureInfo">... CultureInfo</param>
    ''' <returns></returns>
    Public Overrides Function Validate(paramValue As Object, paramCultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult
        ' Set first so a result from an earlier call never survives into this one.
        Me.ResultadoValidacion = New ValidationResult(True, "Los datos son correctos")
        ' A null culture falls back to the current culture for the message writers.
        If paramCultureInfo Is Nothing Then
            paramCultureInfo = CultureInfo.CurrentCulture
        End If

        ' Nothing fails at once. No further check runs.
        If paramValue Is Nothing Then
            Using sw As New System.IO.StringWriter(paramCultureInfo)
                sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [HacerUnaCopiaSeguridadDeUnDirectorioGALVAREL]")
                sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                sw.Flush()
                Me.ResultadoValidacion = New ValidationResult(False, sw.ToString)
                Return Me.ResultadoValidacion
            End Using
        End If

        Dim itemDatos As CopiarDirectorioGALVAREL
        Try
            ' A failed cast is caught here and reported as a conversion problem instead of
            ' propagating.
            itemDatos = CType(paramValue, CopiarDirectorioGALVAREL)
        Catch ex As Exception
            Using sw As New System.IO.StringWriter(paramCultureInfo)
                sw.WriteLine("Problemas de conversión")
                sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [HacerUnaCopiaSeguridadDeUnDirectorioGALVAREL]")
                sw.WriteLine("Problema: {0}", ex.Message)
                sw.Flush()
                Me.ResultadoValidacion = New ValidationResult(False, sw.ToString)
                Return Me.ResultadoValidacion
            End Using
        End Try

        Dim listaDeProblemasEncontrados As New List(Of String)

        Using uNDirectoryInfoValidacionRule As UnDirectoryInfoValidacionRule = UnDirectoryInfoValidacionRule.CreateNew
            ' ResultadoValidacion serves only as scratch here. The final value is set at the end
            ' of the method.
            Me.ResultadoValidacion = uNDirectoryInfoValidacionRule.ValidateUnDirectoryInfo(itemDatos.ValorEntradaDirectorioOriginalDI, "Ruta Original")
            ' La validación ha encontrado un Problema
            If Me.ResultadoValidacion.IsValid = False Then
                listaDeProblemasEncontrados.Add(Me.ResultadoValidacion.ErrorContent.ToString)
            End If
        End Using
        Using uNDirectoryInfoValidacionRule As UnDirectoryInfoValidacionRule = UnDirectoryInfoValidacionRule.CreateNew
            Me.ResultadoValidacion = uNDirectoryInfoValidacionRule.ValidateUnDirectoryInfo(itemDatos.ValorEntradaDirectorioDestinoDI, "Ruta Copia")
            ' La validación ha encontrado un Problema
            If Me.ResultadoValidacion.IsValid = False Then
                listaDeProblemasEncontrados.Add(Me.ResultadoValidacion.ErrorContent.ToString)
            End If
        End Using


        ' (2) El Directorio original tiene que existir
        ' Si no existe, ¿ a qué viene copiality?
        If itemDatos.ValorEntradaDirectorioOriginalDI.Exists = False Then
            ' Each problem block starts with an empty line, carries a number ([21], [22], [23])
            ' and ends with /Eof.
            Using sw As New System.IO.StringWriter
                sw.WriteLine("")
                sw.WriteLine("[21] Problema: El Directorio original")
                sw.WriteLine("Original: [{0}]", itemDatos.ValorEntradaDirectorioOriginalDI.FullName)
                sw.WriteLine("Regla de negocio: Tiene que existir en el disco")
                sw.WriteLine("/Eof")
                sw.Flush()
                listaDeProblemasEncontrados.Add(sw.ToString)

            End Using
        End If

        ' (2.1) El Directorio destino NO tiene que existir
        ' Si existe, ¿ a qué viene hacer una copia si ya tengo
        ' una copia exacta que a lo mejor queremos conserva?
        If itemDatos.ValorEntradaDirectorioDestinoDI.Exists = True Then
            ' An existing destination is a problem, because the copy never overwrites.
            Using sw As New System.IO.StringWriter
                sw.WriteLine("")
                sw.WriteLine("[22] Problema: El Directorio de la Copia (de seguridad)")
                sw.WriteLine("Copia...: [{0}]", itemDatos.ValorEntradaDirectorioDestinoDI.FullName)
                sw.WriteLine("YA EXISTE en el disco.")
                sw.WriteLine("(No se sobre escribe ningún valor)")
                sw.WriteLine("/Eof")
                sw.Flush()
                listaDeProblemasEncontrados.Add(sw.ToString)

            End Using
        End If

        ' The three checks are independent, so several can be reported together. For example, an
        ' existing folder given as both paths gives [22] and, if UtilDirectorios.Equals matches
        ' them, [23].
        If UtilDirectorios.Equals(
                itemDatos.ValorEntradaDirectorioOriginalDI,
                itemDatos.ValorEntradaDirectorioDestinoDI) Then
            Using sw As New System.IO.StringWriter
                sw.WriteLine("")
                sw.WriteLine("[23] Problema: Directorios con el mismo nombre")
                sw.WriteLine("Original: [{0}]", itemDatos.ValorEntradaDirectorioOriginalDI.FullName)
                sw.WriteLine("Copia...: [{0}]", itemDatos.ValorEntradaDirectorioDestinoDI.FullName)
                sw.WriteLine("El Directorio original y el directorio destino de la Copia (de seguridad) tienen el mismo nombre.")
                sw.WriteLine("(No se sobre escribe ningún valor)")
                sw.WriteLine("/Eof")
                sw.Flush()
                listaDeProblemasEncontrados.Add(sw.ToString)
            End Using
        End If

        ' si no existe ningún problema que nos devuelva
        ' un TRUE

        If listaDeProblemasEncontrados.Count = 0 Then
            ' Success only when no check, including the two per-path rules, added a problem.
            Me.ResultadoValidacion = New ValidationResult(True, "Los datos son correctos")
        End If

        ' Final report: "PROBLEMAS:" followed by each problem in the order found.
        If listaDeProblemasEncontrados.Count > 0 Then
            Dim textoValidacion As String
            Using sw As New System.IO.StringWriter(paramCultureInfo)
                sw.WriteLine("PROBLEMAS:")
                For Each item In listaDeProblemasEncontrados
                    sw.WriteLine(item)
                Next
                sw.Flush()
                textoValidacion = sw.ToString
            End Using
            Me.ResultadoValidacion = New ValidationResult(False, textoValidacion)

        End If

        Return Me.ResultadoValidacion

    End Function

#Region "Implementation Dispouse Pattern"
    ''' <summary>
    ''' Control del estado del Dispose
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Codigo propio del elemento a borrar (Todos los elementos internos)
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' <list type="bullet">
    '''     <item>
    '''         None (Llamada)[False]
    '''     </item>
    '''     <item>
    '''         Dispose [System.idisposable.Dipose - Sub New(); End Sub](Llamada)[True]
    '''     </item>
    ''' </list>
    ''' 
    ''' </param>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' A repeated Dispose does nothing.
        If Me.campoDisposedValue Then ' Si ya han llamado el objeto a Dipose, pasamos de él.
            Return ' Objeto ya borrado 
        End If
        ' (1) Si llega aquí es que NO está Borrado
        If Not paramQuienMeLLama Then ' Si ha sido el GC ... por mucho que se empeñe no sabemos nada
            Return ' El GC ha detectado el Ojeto en las teorias del GC es Basura, para nosotros... NO
        End If
        ' (2) Si ha llegado aquí es que han llamado desde L. 'End Sub': Instrucción System.IDispose 
        Me.campoDisposedValue = True ' El objeto lo voy a Borrar a partir de esta instrucción 

        ' Only the stored result is released. The rule holds nothing else.
        If Not Me.ResultadoValidacion Is Nothing Then
            Me.ResultadoValidacion = Nothing
        End If

    End Sub

    Private campoDisposedValue As Boolean

    ''' <summary>
    '''     LIBERACION DE - Recursos No - Administrados
    ''' LIBERACION DE - Recursos Administrados
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region ' Implementation Dispouse Pattern

End Class
End Namespace
