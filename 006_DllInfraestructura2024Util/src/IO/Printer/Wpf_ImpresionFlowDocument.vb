Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Namespace IO.Printer

  ''' <summary>
  ''' Impresión de un texto mediante un FlowDocument
  ''' </summary>
  Public Class Wpf_ImpresionFlowDocument
    Implements IDisposable
    '........................................................................
    'Propiedades
    '........................................................................
    ''' <summary>
    ''' Texto que se desea imprimir
    ''' </summary>
    Public Property TextoParaImprimir As String

    '........................................................................
    ''' <summary>
    ''' Constructor Protegido
    ''' </summary>
    Protected Sub New()
      ' Starting with empty text means PrintDialog() only beeps until TextoParaImprimir is
      ' assigned.
      TextoParaImprimir = String.Empty
    End Sub

    ''' <summary>
    ''' Generar un nuevo objeto sin texto
    ''' </summary>
    Public Shared Function CreateNew() As Wpf_ImpresionFlowDocument
      'Devolución
      Return New Wpf_ImpresionFlowDocument()
    End Function


    '........................................................................
    ''' <summary>
    ''' Constructor con parametros
    ''' </summary>
    ''' <param name="paramTextoParaImprimir">Texto que se desea imprimir</param>
    Public Shared Function Create(paramTextoParaImprimir As String) As Wpf_ImpresionFlowDocument
      ' Create goes through the protected constructor and then sets the text through the
      ' initializer.
      Dim objImprimir = New Wpf_ImpresionFlowDocument With {
        .TextoParaImprimir = paramTextoParaImprimir
      }
      'Devolución
      Return objImprimir
    End Function


    '........................................................................
    ''' <summary>
    ''' El constructor requiere un parametro
    ''' </summary>
    ''' <param name="paramTextoParaImprimir">Texto que se desea imprimir</param>
    Public Sub New(paramTextoParaImprimir As String)
      MyBase.New
      TextoParaImprimir = String.Empty
      ' The first assignment is overwritten at once, so the stored text is exactly the argument,
      ' Nothing included.
      TextoParaImprimir = paramTextoParaImprimir
    End Sub

    '........................................................................
    ''' <summary>
    ''' Venana de dialogo para imprimir Fechas e Impresoras del sistema
    ''' </summary>
    Public Sub PrintDialog()
      ' Nothing, empty or whitespace-only text gives a system beep and returns without showing the
      ' print dialog.
      If String.IsNullOrWhiteSpace(TextoParaImprimir) Then
        System.Media.SystemSounds.Beep.Play()
        Exit Sub
      End If
      ' The print-queue job name shown for this overload is always the class name.
      Me.PrintDialog(TextoParaImprimir, "Wpf_ImpresionFlowDocument")
    End Sub

    ''' <summary>
    ''' Ventana de dialogo para imprimir Textos e Impresoras del sistema
    ''' </summary>
    Public Sub PrintDialog(paramTextoParaImprimir As String, Optional paramNombreTrabajoImpresion As String = "")

      Dim oPrint = New System.Windows.Controls.PrintDialog()
      oPrint.PageRangeSelection = PageRangeSelection.AllPages
      oPrint.UserPageRangeEnabled = True
      '.....................................................................
      'Generar el documento que deseo imprimir
      Dim o1 = New Run(paramTextoParaImprimir)
      Dim o2 = New Paragraph(o1)
      '.....................................................................
      'Preparar el documento para su impresión, añadiendo márgenes para que salga mejor
      Dim oDoc = New FlowDocument(o2)
      ' WPF units are 1/96 inch, so 100 on each side is about 1.04 inches of margin.
      oDoc.PagePadding = New Thickness With {
        .Bottom = 100,
        .Left = 100,
        .Right = 100,
        .Top = 100
      }
      '.....................................................................
      'Mostrar CuadroDialogo Impresoras instalados en el PC 
      Dim nResultadoOK = oPrint.ShowDialog()
      ' ShowDialog returns a Nullable(Of Boolean). Only True prints. Cancel or a closed dialog
      ' gives False or Nothing, and nothing is sent.
      If nResultadoOK = True Then
        '...................................................................
        'Invocar a la impresión
        Dim oPaginador As IDocumentPaginatorSource = oDoc
        ' FlowDocument implements IDocumentPaginatorSource, and its paginator supplies the pages
        ' that are printed.
        oPrint.PrintDocument(DirectCast(oDoc, IDocumentPaginatorSource).DocumentPaginator, paramNombreTrabajoImpresion)
      End If
    End Sub

    '----------------------------------------------------------------------------------------
    ' Miembros de: IDisposable
    ''' <summary>
    ''' The dispose has been executed.
    ''' </summary>
    Private campoDisposedValue As Boolean
    '........................................................................
    ''' <summary>
    ''' Indica si se han liberado los recursos del objeto
    ''' </summary>
    Public ReadOnly Property IsDisposed() As Boolean
      Get
        Return campoDisposedValue
      End Get
    End Property

    ''' <summary>
    ''' Propósito: liberar recursos.
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' Si el valor es 'true', entonces se invoca desde IDisposable.Dispocse(),
    ''' de lo contrario, la invocación se realiza desde el destructor de la clase, Destroy() o Finalize().
    ''' </param>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
      If Not (Me.campoDisposedValue) Then
        ' The flag is set first, so a second Dispose call does nothing.
        Me.campoDisposedValue = True
        '...................................................................
        If paramQuienMeLLama Then
        End If
        '...................................................................
        TextoParaImprimir = Nothing
      End If
      '...................................................................
    End Sub


    ''' <summary>
    ''' Realiza las definiciones de tareas asociadas a liberar, liberar
    ''' o restablecer recursas no administrados a nivel global ...
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambie este código. Coloque el código de limpieza en el método Dispose(Boolean State).
      Me.Dispose(True)
      ' Tells the runtime that finalization is not needed once Dispose has run.
      GC.SuppressFinalize(Me)
    End Sub

  End Class

End Namespace
