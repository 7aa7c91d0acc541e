Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.IO.Printer
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Dll_Infraestructura2024.Util.NomFic
Namespace IO

  ''' <summary>
  ''' 20/12/2023 Proteger los datos tecleados en el TEXTBOX del MAIN WPF
  ''' NO todas las functiones son sobrecargables como se espera. Se pueden clonar
  ''' la funcionalidad de la clase.... 
  ''' </summary>
  Public Class Wpf_TextBox_MenuArchivo

    ''' <summary>
    ''' Raised after every edit of the managed box and after New, Open, Insert and a completed Save.
    ''' Listeners read PendienteDeGrabar here.
    ''' </summary>
    Public Event TextChanged As EventHandler(Of EventArgs)
    Protected Sub OnTextChanged(sender As Object, e As TextChangedEventArgs)
      RaiseEvent TextChanged(sender, e)
      e.Handled = True
    End Sub

    Protected Sub OnTextChanged()
      RaiseEvent TextChanged(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' Also fires when code sets Text or calls Clear. Callers that load text must therefore reset
    ''' the pending flag after the assignment, not before.
    ''' </summary>
    Private Sub CampoReferenciaTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles CampoReferenciaTextBox.TextChanged
      Me.campoPendienteDeGrabar = True
      If Not (CampoReferenciaTextBox Is Nothing) Then
        ' Emptying the box counts as nothing to save, so deleting all text clears the pending
        ' flag.
        If CampoReferenciaTextBox.Text.Length = 0 Then
          Me.campoPendienteDeGrabar = False
        End If
      End If
      Me.OnTextChanged()
    End Sub

    ''' <summary>
    ''' Updates the field directly, not through NombreFicheroFI, so this class's
    ''' NombreFicheroChanged is not raised from here.
    ''' </summary>
    Private Sub ObjGrabador_NombreFicheroChanged(sender As Object, e As EventArgs) Handles ObjGrabador.NombreFicheroChanged
      campoNombreFicheroFI = ObjGrabador.ValorEntradaNombreFicheroFI
      'Sincronizar Grabador <--> Lector
      ObjLector.ValorEntradaNombreFicheroFI = ObjGrabador.ValorEntradaNombreFicheroFI
    End Sub

    ''' <summary>
    ''' Mirror of the writer handler: the reader's name is copied to the field and the writer, again
    ''' without raising NombreFicheroChanged.
    ''' </summary>
    Private Sub ObjLector_NombreFicheroChanged(sender As Object, e As EventArgs) Handles ObjLector.NombreFicheroChanged
      campoNombreFicheroFI = ObjLector.ValorEntradaNombreFicheroFI
      'Sincronizar Lector <--> Grabador
      ObjGrabador.ValorEntradaNombreFicheroFI = ObjLector.ValorEntradaNombreFicheroFI
    End Sub

    ''' <summary>
    ''' Raised only by the NombreFicheroFI setter, on the first name or on a name whose FullName
    ''' differs.
    ''' </summary>
    Public Event NombreFicheroChanged As EventHandler(Of EventArgs)
    Protected Sub OnNombreFicheroChanged(sender As Object, e As EventArgs)
      RaiseEvent NombreFicheroChanged(sender, e)
    End Sub

    Protected Sub OnNombreFicheroChanged()
      RaiseEvent NombreFicheroChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' TextBox cuyo contenido se gestiona
    ''' </summary>
    Private WithEvents CampoReferenciaTextBox As TextBox

    ''' <summary>
    ''' Objeto Grabador de cadenas
    ''' </summary>
    Private WithEvents ObjGrabador As FileSaveTxtGalvarel2024

    ''' <summary>
    ''' Objeto Lector de cadenas
    ''' </summary>
    Private WithEvents ObjLector As FileLoadTxtGalvarel2024

    ''' <summary>
    ''' Indicar si se deben grabar los cambios en el fichero (Datos modificados)
    ''' Indtermidado --> Grabar cambios/No grabar, Cancelar
    ''' </summary>
    Private campoPendienteDeGrabar As Boolean

    ''' <summary>
    ''' Indicar si se deben grabar los cambios en el fichero (Datos modificados)
    ''' Indtermidado --> Grabar cambios/No grabar, Cancelar
    ''' </summary>
    Public ReadOnly Property PendienteDeGrabar As Boolean
      Get
        ' True after an edit or Insert that leaves text. False after New, Open, a completed save,
        ' or when the box is emptied.
        Return Me.campoPendienteDeGrabar
      End Get
    End Property

    ''' <summary>
    ''' Identificar el nombre asociado al ficheor de cadenas de texto 
    ''' </summary>
    Private campoNombreFicheroFI As System.IO.FileInfo

    ''' <summary>
    ''' Identificar el nombre asociado al ficheor de cadenas de texto 
    ''' </summary>
    Public Property NombreFicheroFI() As FileInfo
      Set(ByVal value As FileInfo)
        '.................................................................
        'Sin Valor, ni referencia...
        If value Is Nothing Then
          ' Nothing clears the name without raising NombreFicheroChanged and without touching the
          ' writer or reader.
          Me.campoNombreFicheroFI = value
          Exit Property
        End If
        '.................................................................
        'Referencia y NO Valor
        If Me.campoNombreFicheroFI Is Nothing Then
          ' The first name is stored as a copy and announced, but it is not pushed to the writer
          ' or reader.
          Me.campoNombreFicheroFI = New FileInfo(value.FullName)
          Me.OnNombreFicheroChanged()
          Exit Property
        End If
        '.................................................................
        'Referencia, Valores distintos
        If Not (String.Equals(
                Me.campoNombreFicheroFI.FullName,
                value.FullName)) Then
          ' String.Equals is ordinal and case-sensitive, so the same path in different letter case
          ' counts as a change.
          Me.campoNombreFicheroFI = New FileInfo(value.FullName)
          ' The writer and reader receive the caller's instance, while the field keeps its own
          ' copy.
          Me.ObjGrabador.ValorEntradaNombreFicheroFI = value
          Me.ObjLector.ValorEntradaNombreFicheroFI = value
          Me.OnNombreFicheroChanged()
        End If
      End Set
      Get
        '.................................................................
        If Me.campoNombreFicheroFI Is Nothing Then
          Return Nothing
        Else
          ' A new FileInfo on each read means callers cannot alter the stored one. Exists is also
          ' re-read from disk on first access.
          Return New FileInfo(Me.campoNombreFicheroFI.FullName)
        End If
        '.................................................................
      End Get
    End Property

    ''' <summary>
    ''' Constructor con funcionalidad limitada
    ''' </summary>
    Protected Sub New()
      ' CampoReferenciaTextBox stays Nothing here, and every File menu action reads it.
      MyBase.New()
      '.........................................................
      Me.CampoReferenciaTextBox = Nothing
      Me.ObjGrabador = FileSaveTxtGalvarel2024.CreateNew()
      ' Assigning the WithEvents fields connects their NombreFicheroChanged handlers above.
      Me.ObjLector = FileLoadTxtGalvarel2024.CreateNew()
      Me.campoPendienteDeGrabar = False
      Me.campoNombreFicheroFI = Nothing
      '.........................................................
    End Sub

    ''' <summary>
    ''' Constructor Estándar, con Parametros 
    ''' </summary>
    ''' <param name="paramReferenciaTextBox">TextBox cuyo contenido se gestiona</param>
    Public Sub New(paramReferenciaTextBox As TextBox)
      '.........................................................
      Me.New()
      ' Me.New() must run first so the writer and reader exist. The box's existing text is not
      ' marked as pending.
      Me.CampoReferenciaTextBox = paramReferenciaTextBox
    End Sub

    ''' <summary>
    ''' Generar un unevo objeto Wpf_TextBox_MenuArchivo
    ''' </summary>
    ''' <param name="paramReferenciaTextBox">TextBox cuyo contenido se gestiona</param>
    Public Shared Function CreateNew(paramReferenciaTextBox As TextBox) As Wpf_TextBox_MenuArchivo
      '.........................................................
      Return New Wpf_TextBox_MenuArchivo(paramReferenciaTextBox)
    End Function

    ''' <summary>
    ''' Opcion de menú de Archivo/New
    ''' </summary>
    Public Sub FileNew()
      ' Clear already fires the box handler, which clears the flag. The file name is cleared, so a
      ' later Save asks for a new one.
      Me.CampoReferenciaTextBox.Clear()
      Me.NombreFicheroFI = Nothing
      Me.campoPendienteDeGrabar = False
      Me.OnTextChanged()
    End Sub

    ''' <summary>
    ''' Opcion de menú de Archivo/Insert, concatena fichero a la referencia/ventana de estado
    ''' </summary>
    Public Sub FileInsertarFichero()
      '.................................................................................
      Using objProcedeLeerFicheroTextoDeEntrada = New NombreDeFicheroOpenFileDialog2021
        'Asignar valor a elegir en la ventana de diálogo
        objProcedeLeerFicheroTextoDeEntrada.FullName = Me.ObjLector.ValorEntradaNombreFicheroFI?.FullName

        ' The reader's file, if any, is preselected; before the first Open or Save there is none.
        ' Only a True result loads anything.
        Select Case objProcedeLeerFicheroTextoDeEntrada.ShowDialog()
          Case True
            '...........................................................................
            'Datos modificados de entrada/salida
            '...........................................................................
            Dim nombreDocumentoFI As FileInfo = Me.NombreFicheroFI
            '...........................................................................
            'Cargar el contenido del fichero seleccionado
            Me.ObjLector.ValorEntradaNombreFicheroFI = New FileInfo(objProcedeLeerFicheroTextoDeEntrada.FullName)
            ' The text read from the file is returned in ValorSalidaTextoLeidoDelFichero.
            Me.ObjLector.ExecuteTrabajo()
            '...........................................................................
            'MÉTODO-1 --> Insertar en el punto medio del texto actual para persistir
            Me.CampoReferenciaTextBox.SelectedText = Me.ObjLector.ValorSalidaTextoLeidoDelFichero
            ' SelectedText replaces the selection, or inserts at the caret, and leaves the new
            ' text selected. Example: caret at 5 with 10 characters inserted gives caret 15.
            Me.CampoReferenciaTextBox.CaretIndex = Me.CampoReferenciaTextBox.SelectionStart + Me.CampoReferenciaTextBox.SelectedText.Length
            ' Setting CaretIndex has already collapsed the selection, so this inserts nothing.
            Me.CampoReferenciaTextBox.SelectedText = String.Empty
            '...........................................................................
            'Mantener el nombre del documento en edición
            Me.NombreFicheroFI = nombreDocumentoFI
            '...........................................................................
            'No grabado en disco el texto leido
            Me.campoPendienteDeGrabar = Me.CampoReferenciaTextBox.Text.Length > 0
            ' The flag is set after the insertion, which has already fired the box's
            ' TextChanged.
            Me.OnTextChanged()
        End Select
      End Using
      '.................................................................................
    End Sub

    ''' <summary>
    ''' Opcion de menú de Archivo/Open
    ''' </summary>
    Public Sub FileOpen()
      '.................................................................................
      Using objProcedeLeerFicheroTextoDeEntrada = New NombreDeFicheroOpenFileDialog2021
        'Asignar valor a elegir en la ventana de diálogo
        objProcedeLeerFicheroTextoDeEntrada.FullName = Me.ObjLector.ValorEntradaNombreFicheroFI?.FullName

        Select Case objProcedeLeerFicheroTextoDeEntrada.ShowDialog()
          Case True
            '...........................................................................
            'Datos modificados de entrada/salida
            '...........................................................................
            Me.NombreFicheroFI = New FileInfo(objProcedeLeerFicheroTextoDeEntrada.FullName)
            '...........................................................................
            'Cargar el contenido del fichero seleccionado
            Me.ObjLector.ValorEntradaNombreFicheroFI = New FileInfo(objProcedeLeerFicheroTextoDeEntrada.FullName)
            ' Assigning Text below fires the box handler and sets the pending flag. The reset to
            ' False must stay after that assignment.
            Me.ObjLector.ExecuteTrabajo()
            '...........................................................................
            'Sustituir el texto actual por el contenido leído
            Me.CampoReferenciaTextBox.Text = Me.ObjLector.ValorSalidaTextoLeidoDelFichero
            '...........................................................................
            'Sincronizar Lector --> Grabador
            Me.NombreFicheroFI = Me.ObjLector.ValorEntradaNombreFicheroFI
            '...........................................................................
            'No grabado en disco el texto leido
            Me.campoPendienteDeGrabar = False
            Me.OnTextChanged()
        End Select
      End Using
      '.................................................................................
      '.................................................................................
    End Sub

    ''' <summary>
    ''' Opcion de menú de Archivo/Save
    ''' </summary>
    Public Sub FileSave()
      'Nueva Grabación sin actualizar el nombre del fichero
      Me.ObjGrabador.ValorEntradaNombreFicheroFI = Me.NombreFicheroFI
      '.................................................................................
      Me.ObjGrabador.ValorEntradaTextoQueSeGraba = Me.CampoReferenciaTextBox.Text
      '.................................................................................
      'Caso que el fichero de grabación NO exista, invocar al menú de grabación como
      'Else caución  por si los programadores principalaes utilizan la funcionalidad
      'de forma directa + incorrecta....
      If Me.campoNombreFicheroFI Is Nothing OrElse Not Me.ObjGrabador.ValorEntradaNombreFicheroFI.Exists Then
        '...............................................................................
        Using objProcedeGrabarFichero = New NombreDeFicheroSaveFileDialog2021
          ' With no file on disk under the current name, Save falls back to a save dialog. The
          ' text to write was set above. Any result other than True writes nothing and leaves the
          ' flag unchanged.
          Select Case objProcedeGrabarFichero.ShowDialog()
            Case True
              '...........................................................................
              'Datos modificados de entrada/salida
              '...........................................................................
              Me.NombreFicheroFI = New FileInfo(objProcedeGrabarFichero.FullName)
              ' Set explicitly because the property pushes the name to the writer only when it
              ' differs from the stored one, and never on the first assignment.
              Me.ObjGrabador.ValorEntradaNombreFicheroFI = New FileInfo(objProcedeGrabarFichero.FullName)
              '...........................................................................
              'Grabar el contenido del fichero seleccionado
              Me.ObjGrabador.ExecuteTrabajo()
              '...........................................................................
              'Fichero Grabado
              Me.campoPendienteDeGrabar = False
              Me.OnTextChanged()
          End Select
        End Using
        '...............................................................................
        Exit Sub
      End If
      '....................................
      'Exportar Contenido
      Me.ObjGrabador.ExecuteTrabajo()
      '.................................................................................
      'Fichero Grabado
      Me.campoPendienteDeGrabar = False
      ' Reached only when the named file already exists. The text is written through the writer
      ' without a dialog.
      Me.OnTextChanged()
    End Sub

    ''' <summary>
    ''' Opcion de menú de Archivo/Save As **
    ''' </summary>
    Public Sub FileSaveAs()
      'El último método utilizado síempre queda como BY Defecto
      Me.ObjGrabador.ValorEntradaNombreFicheroFI = Me.NombreFicheroFI
      '.................................................................................
      Me.ObjGrabador.ValorEntradaTextoQueSeGraba = Me.CampoReferenciaTextBox.Text
      '.................................................................................
      Dim objProcedeGrabarFichero As FileInfo
      ' The dialog preselects the current name and returns Nothing when cancelled. In that case
      ' nothing is written and the flag keeps its value.
      Using wGrabar As New WpfShowFileDialog
        wGrabar.TituloCuadroDialogo = "Proporciona un nombre de fichero para guardar datos"
        wGrabar.FicheroSalidaValorPorDefecto = Me.NombreFicheroFI
        objProcedeGrabarFichero = wGrabar.ShowSaveFileDialog
      End Using
      If Not objProcedeGrabarFichero Is Nothing Then
        '...........................................................................
        'Datos modificados de entrada/salida
        '...........................................................................
        Me.NombreFicheroFI = objProcedeGrabarFichero
        ' Set explicitly for the same reason as in FileSave: the property may not forward the name
        ' to the writer.
        Me.ObjGrabador.ValorEntradaNombreFicheroFI = objProcedeGrabarFichero
        '...........................................................................
        'Grabar el contenido del fichero seleccionado
        Me.ObjGrabador.ExecuteTrabajo()
        '...........................................................................
        'Fichero Grabado
        Me.campoPendienteDeGrabar = False
        Me.OnTextChanged()
      End If
    End Sub

    ''' <summary>
    ''' Opcion de menú de Archivo/Print
    ''' </summary>
    Public Sub FilePrint()
      '....................................................................
      Using objEnviarAImprimir = Wpf_ImpresionFlowDocument.CreateNew
        ' The whole box text is printed. Empty or whitespace-only text only produces a beep.
        objEnviarAImprimir.TextoParaImprimir = Me.CampoReferenciaTextBox.Text
        objEnviarAImprimir.PrintDialog()
      End Using
    End Sub

    ''' <summary>
    ''' Opcion de menú de Archivo/EnviarCorreo
    ''' </summary>
    Public Sub FileSendEmail()
      '....................................................................
      Using objSendCorreo = WpfSendCorreo.CreateNew()
        ' The Using block disposes the sender once the message has been handed over.
        objSendCorreo.TextoQueSeEnviaPorCorreo = Me.CampoReferenciaTextBox.Text
        objSendCorreo.SendMensajeCorreoEToGestorCorreos()
      End Using
    End Sub
  End Class

  ''' <summary>
  ''' Generar una excepción personalizada del Loader/Persiter
  ''' </summary>
  <Serializable()>
  Public Class LoadSaveException
    Inherits Exception

    Public Sub New()
      MyBase.New
    End Sub

    ''' <summary>
    ''' The base constructor runs first, so an empty or whitespace message is rejected with
    ''' ArgumentException only after it has been stored.
    ''' </summary>
    Public Sub New(message As String)
      MyBase.New(message)
      '.................................................................
      If String.IsNullOrWhiteSpace(message) Then
        Throw New ArgumentException("Falta un mensaje describiendo el error", message)
      End If
      '.................................................................
    End Sub

    Public Sub New(innerException As Exception)
      MyBase.New(innerException?.Message, innerException)
      '.................................................................
      If innerException Is Nothing Then
        Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)
      End If
      '.................................................................
    End Sub

    ''' <summary>
    ''' Both a non-blank message and an inner exception are required. Either missing raises
    ''' ArgumentException.
    ''' </summary>
    Public Sub New(message As String, innerException As Exception)
      MyBase.New(message, innerException)
      '.................................................................
      If String.IsNullOrWhiteSpace(message) Then
        Throw New ArgumentException("Falta un mensaje describiendo el error", message)
      End If
      If innerException Is Nothing Then
        Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)
      End If
      '.................................................................
    End Sub
  End Class

  ''' <summary>
  ''' Filtros con estructuras numerales para filtrar ficheros
  ''' https://docs.microsoft.com/es-es/dotnet/visual-basic/language-reference/keywords/structure-statement
  ''' </summary>
  <Serializable()>
  Public Class WpfFiltros
    Implements IDisposable
    '................................................................................................
    ''' <summary>
    ''' Lista de filtros de extensiones y descripciones de ficheros (Clave, Valor) tipo String
    ''' </summary>
    Private Structure ParejasFiltrosExtensionDescripcionStructure
      '..........................................................................................
      ''' <summary>
      ''' Valor de la estructura de tipo Clave (Solo en la creación)
      ''' </summary>
      Public _clave As String

      ''' <summary>
      ''' Valor de la estructura de tipo Clave (Solo en la creación)
      ''' </summary>
      Public ReadOnly Property Clave As String
        Get
          Return _clave
        End Get
      End Property

      ''' <summary>
      ''' Valor de la estructura de tipo Valor
      ''' </summary>
      Public _valor As String

      ''' <summary>
      ''' Valor de la estructura, no es obligatorio y/o puede ser un dato vacío
      ''' </summary>
      Public ReadOnly Property Valor As String
        Get
          Return _valor
        End Get
      End Property
      '..........................................................................................

      ''' <summary>
      ''' Constructor con parametros, Clave y Valor
      ''' </summary>
      ''' <param name="pclave">Extension de fichero</param>
      ''' <param name="pvalor">Descripción de la extension</param>
      Public Sub New(pclave As String,
                     pvalor As String)
        '................................................................................
        'Controls--> Clave
        '................................................................................
        'Controls--> Clave
        pclave = pclave.Trim
        ' The extension is trimmed before this check, so whitespace-only input is rejected here.
        If String.IsNullOrWhiteSpace(pclave) Then
          Throw New ArgumentException("La extension no puede ser una cadena vacía")
        End If
        If pclave = "*.*" Then
          Throw New ArgumentException("La extension [*.*], se añade automáticamente y no debe introducirse por código")
        End If
        '..........................................
        'Controls--> Valor String Vacío, O "*.*"
        If pvalor Is Nothing Then
          pvalor = String.Empty
        End If
        If pvalor = "*.*" Then
          Throw New ArgumentException("El valor [*.*], se añade automáticamente y no debe introducirse por código")
        End If
        '..........................................
        If pclave.StartsWith("."c) Then
          ' One leading dot is dropped: ".txt" becomes "txt", and "..txt" becomes ".txt".
          pclave = pclave.Substring(1, pclave.Length - 1)
        End If
        ' Checked after the dot strip, so ".*" and ".*.*" are rejected too. The catch-all entry is
        ' always appended by ToFiltros.
        If pclave = "*" OrElse pclave = "*.*" Then
          Throw New ArgumentException("La extension [*], se añade automáticamente y no debe introducirse por código")
        End If
        '..........................................
        If String.IsNullOrWhiteSpace(pvalor) Then
          ' A blank description becomes empty, which makes ToFiltro use the form without a
          ' description.
          pvalor = String.Empty
        End If
        '..........................................
        If pvalor = "*" Then
          ' A description of "*" also becomes empty.
          pvalor = String.Empty
        End If
        '................................................................................
        'Inicializar campos
        _clave = pclave
        _valor = pvalor
        '................................................................................
      End Sub

      ''' <summary>
      ''' Constructor con una única Clave, el Valor queda vacío
      ''' </summary>
      ''' <param name="pclave">Extension de fichero</param>
      Public Sub New(pclave As String)
        '........................................................
        Me.New(pclave, String.Empty)
      End Sub

      ''' <summary>
      ''' Generar una cadena compatible con el formato de filtros
      ''' </summary>
      ''' <returns>Cadena Filtro</returns>
      Public Function ToFiltro() As String
        '............................................................................
        Using objW As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
          '..........................................
          If Me.Valor.Length > 0 Then
            '........................................
            objW.Write(" {0}(*.{1})|*.{1}", Me.Valor, Me.Clave)
          Else
            '........................................
            objW.Write(" (*.{0})|*.{0}", Me.Clave)
          End If
          '..........................................
          objW.Flush()
          '..........................................
          Return objW.ToString
          '..........................................
        End Using
        '............................................................................
      End Function
    End Structure
    '................................................................................................

    ''' <summary>
    ''' Lista de filtros de extensiones y descripciones de ficheros (Clave, Valor)
    ''' </summary>
    Private _listaFiltros As List(Of ParejasFiltrosExtensionDescripcionStructure)

    ''' <summary>
    ''' Crear la lista de Extensiones.
    ''' </summary>
    Public Sub New()
      '..............................................
      Me._listaFiltros = Nothing
      'Iniciar referencia a la lista
      Me._listaFiltros = New List(Of ParejasFiltrosExtensionDescripcionStructure)
      '..............................................
    End Sub

    ''' <summary>
    ''' Generar un unevo objeto WpfFiltros
    ''' </summary>
    Public Shared Function CreateNew() As WpfFiltros
      '.........................................................
      Return New WpfFiltros
    End Function

    ''' <summary>
    ''' Generar una copia completa de la clase 
    ''' Resuelve el asunto de que si preguntas por las propiedades de una clase, dispone
    ''' de ellas.... y si no...
    ''' </summary>
    Public Function ToWpfFiltros() As WpfFiltros
      ' The new object gets its own copy of the list. Add or Clear on either one is not seen by the other.
      Dim salidaGrabar = New WpfFiltros With {
        ._listaFiltros = New List(Of ParejasFiltrosExtensionDescripcionStructure)(Me._listaFiltros)
      }
      '........................................
      Return salidaGrabar
    End Function

    ''' <summary>
    ''' Generar una copia completa de la clase 
    ''' Resuelve el asunto de que si preguntas por las propiedades de una clase, dispone
    ''' de ellas.... y si no...
    ''' </summary>
    ''' <param name="unObjetoFiltros">Objeto del que se copian los filtros</param>
    Public Sub FromWpfFiltros(unObjetoFiltros As WpfFiltros)
      ' Copies, rather than shares, the other object's list.
      Me._listaFiltros = New List(Of ParejasFiltrosExtensionDescripcionStructure)(unObjetoFiltros._listaFiltros)
    End Sub

    ''' <summary>
    ''' Inserción de la función standlone de filtros con una única entrada. n.Clave = n.ToFiltro()
    ''' </summary>
    ''' <param name="extension">Extension de fichero</param>
    Public Sub Add(extension As String)
      '.................................................
      Dim p = New ParejasFiltrosExtensionDescripcionStructure(extension)
      ' Duplicates are not checked, so the same extension added twice appears twice in the filter.
      _listaFiltros.Add(p)
      '.................................................
    End Sub

    ''' <summary>
    ''' Inserción de la función standlone de filtros con dos elementos
    ''' </summary>
    ''' <param name="extension">Extension de fichero</param>
    ''' <param name="descripcion">Descripción de la extension</param>
    Public Sub Add(extension As String,
                   descripcion As String)
      '.................................................
      Dim p = New ParejasFiltrosExtensionDescripcionStructure(extension,
                                                              descripcion)
      _listaFiltros.Add(p)
      '.................................................
    End Sub

    ''' <summary>
    ''' Generar la lista de Filtros contemplando que se puede añadir "*.*"
    ''' Trasponer la clase a cadena para campos Filter dentro de FileDialog
    ''' </summary>
    Public Function ToFiltros() As String
      ' An empty list yields only the generic entry.
      Dim listafiltros = String.Empty
      '.................................................
      If _listaFiltros.Count > 0 Then
        Using objW As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
          '.................................................
          'Generar los filtros a partir de la lista
          For Each pareja In Me._listaFiltros
            ' Example: Add("txt", "Texto") writes " Texto(*.txt)|*.txt", followed by the "|"
            ' separator before the next entry.
            objW.Write(pareja.ToFiltro)
            objW.Write("|")
          Next
          '.................................................
          objW.Flush()
          listafiltros = objW.ToString
          '.................................................
        End Using
      End If
      'Preparar el salto de línea añadiendo Defaul values...
      listafiltros = listafiltros & GetFiltroGenerico()
      '.................................................
      Return listafiltros
    End Function

    ''' <summary>
    ''' Generar el filtro genérico "*.*" 
    ''' </summary>
    Public Shared Function GetFiltroGenerico() As String
      ' Always appended last, so its 1-based FilterIndex is Count + 1. With two extensions, it is
      ' 3.
      Return "Todos los archivos (*.*)|*.*"
    End Function

    ''' <summary>
    ''' Vaciar la colección
    ''' </summary>
    Public Sub Clear()
      '.................................................
      _listaFiltros.Clear()
      '.................................................
    End Sub

    ''' <summary>
    ''' Contar los elementos de la colección
    ''' </summary>
    Public Function Count() As Integer
      '.................................................
      Return _listaFiltros.Count
      '.................................................
    End Function

    ''' <summary>
    ''' Invocar al valor de la primera Clave (Extensión de Fichero)
    ''' </summary>
    Public Function DefaultExt() As String
      Dim PrimeraClave = String.Empty
      '.................................................
      If _listaFiltros.Count > 0 Then
        ' The first added extension wins. It has no dot, and an empty list returns an empty
        ' string.
        PrimeraClave = _listaFiltros(0).Clave
      End If
      '.................................................
      Return PrimeraClave
      '.................................................
    End Function

    '----------------------------------------------------------------------------------------
    ' Miembros de: IDisposable
    ''' <summary>
    ''' The dispose has been executed.
    ''' </summary>
    Private _disposedValue As Boolean

    ''' <summary>
    ''' Inica si el objeto se encuentra liberado
    ''' </summary>
    ''' <returns>True, Liberado/False, En uso</returns>
    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me._disposedValue
      End Get
    End Property

    ''' <summary>
    ''' Propósito: liberar recursos.
    ''' </summary>
    ''' <param name="quienMeLLama">
    ''' Si el valor es 'true', entonces se invoca desde IDisposable.Dispocse(),
    ''' de lo contrario, la invocación se realiza desde el destructor de la clase, Destroy() o Finalize().
    ''' </param>
    Protected Overridable Sub Dispose(quienMeLLama As Boolean)
      If Not (Me._disposedValue) Then
        ' The flag is set first, so repeated calls do nothing.
        Me._disposedValue = True
        '.........................................................................
        ' Liberación de recursos <--------------------------------------------
        If quienMeLLama Then
          If Not (_listaFiltros Is Nothing) Then
            ' Add, Clear, Count, ToFiltros and DefaultExt all dereference this list, so the object
            ' cannot be used after Dispose.
            _listaFiltros = Nothing
          End If
        End If
        '.........................................................................
      End If
    End Sub

    ''' <summary>
    ''' Realiza las definiciones de tareas asociadas a liberar, liberar
    ''' o restablecer recursas no administrados a nivel global ...
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambie este código. Coloque el código de limpieza en el método Dispose(Boolean State).
      Me.Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class

End Namespace
