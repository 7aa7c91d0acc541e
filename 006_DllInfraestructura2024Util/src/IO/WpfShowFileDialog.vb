Option Explicit On
Option Strict On
Option Infer On
Imports System.Environment
Imports System.IO
Imports Microsoft.Win32
Imports Dll_Infraestructura2024.Util.IO


Namespace IO


    ''' <summary>
    ''' Esta clase es la interface (API) que nos permite elegir un
    ''' fichero para lectura o escritura utilizando el cuadro de
    ''' diálogo [OpenFile..SaveFile]. Esta clase es una wrapper sobre
    ''' la clase [Microsoft.Win32.FileDialog] y nos permite configurar
    ''' los valores, llamar al cuadro de diálogo para la elección de
    ''' alguno de los ficheros del sistema.
    ''' </summary>
    ''' <remarks>
    ''' Nuestro objetivo es elegir un fichero con DOS trabajos 
    ''' principales:
    ''' 1. Trabajo principal - Modificable
    ''' Ofrecer al usuario un cuadro de diálogo que le deja elegir un
    ''' fichero para leerlo o para escribirlo, siempre con la 
    ''' diferencia que hay muchos filtros de ficheros que se deben de 
    ''' convertir en una cadena de datos tipo de filtro de ficheros
    ''' 2. Trabajo restringido / Especifico 
    ''' Elegir un fichero EXISTENTE.
    ''' Usa el PATH o valor por defecto para abrir la carpeta y 
    ''' facilitarle el trabajo al usuario
    ''' Cuando da un VALOR para ABRIR fichero queremos ser libres
    ''' de elegir el fichero y llamar varias veces al cuadro de
    ''' diálogo para abrir.
    ''' </remarks>
    <Serializable>
    Public Class WpfShowFileDialog
        Implements IShowFileDialog
        Implements IDisposable


#Region "Propiedades"

        ''' <summary>
        ''' Título del cuadro de diálogo
        ''' </summary>
        Public Property TituloCuadroDialogo As String

        ''' <summary>
        ''' Filtros de los ficheros. La propiedad interna es el FILTER del
        ''' cuadro de diálogo. La propiedad interna la utilizamos para extraer
        ''' de la CADENA de FILTRO las EXTENSIONES
        ''' </summary>
        Public Property FiltrosFicheros As WpfFiltros

        ''' <summary>
        ''' Fichero de salida POR DEFECTO con el cual se inicia el control
        ''' wrapper de [WpfShowFileDialog]. Tiene una sobrecarga de propiedades
        ''' para configurar el DIRECTORIO y el NOMBRE del fichero por defecto al
        ''' cual se debe de apuntar para la salida de pantalla
        ''' </summary>
        Public Property FicheroSalidaValorPorDefecto As FileInfo

        ''' <summary>
        ''' Fichero elegido por el usuario desde el cuadro de diálogo
        ''' </summary>
        Public Property FicheroSalidaValorElegido As FileInfo

        ''' <summary>
        ''' Directorio inicial que se visualiza en el cuadro de diálogo
        ''' y es o obtenido de la propiedad definida o de el fichero 
        ''' de salida por defecto. El valor por defecto es el directorio
        ''' MyDocuments
        ''' </summary>
        Public Property InitialDirectory As DirectoryInfo

        ''' <summary>
        ''' RestoreDirectory
        ''' A value that determines whether the dialog box restores the current 
        ''' directory before closing title in pixels. El valor por defecto es TRUE
        ''' </summary>
        Public Property RestoreDirectory As Boolean

        ''' <summary>
        ''' CheckFileExists
        ''' A value indicating whether the dialog box displays a warning if
        ''' the user specifies a file name that does not exist
        ''' </summary>
        ''' <remarks>
        ''' DEBE de ser por defecto [True]
        ''' </remarks>
        Public Property CheckFileExists As Boolean

        ''' <summary>
        ''' CheckPathExists
        ''' A value indicating whether the dialog box displays a warning if 
        ''' the user specifies a path that does not exist
        ''' </summary>
        Public Property CheckPathExists As Boolean

        ''' <summary>
        ''' ValidateNames
        ''' A value indicating whether the dialog box accepts only valid
        ''' Win32 file names. El valor por defecto es TRUE
        ''' A value that indicates whether the dialog box accepts only valid 
        ''' Win32 file names
        ''' </summary>
        Public Property ValidateNames As Boolean

        ''' <summary>
        ''' AddExtension
        ''' A value indicating whether the dialog box automatically adds an
        ''' extension to a file name if the user omits the extension
        ''' </summary>
        Public Property AddExtension As Boolean

        ''' <summary>
        ''' Devuelve o define la extensión a utilizar por defecto en 
        ''' el cuadro DIALOGO. IMPORTANTE: Tiene PREVALENCIA sobre la 
        ''' ADD EXTENSION
        ''' </summary>
        Public Property DefaultExt As String
            Get
                Return campoDefaultExt
            End Get
            Set(value As String)
                campoDefaultExt = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for DefaultExt. Its value is copied to the dialog last in
        ''' GetFileDialogHaceTrabajo, so it replaces any extension taken from the filters.
        ''' </summary>
        Private campoDefaultExt As String

#End Region

#Region "Constructores"

        ''' <summary>
        ''' Constructor por defecto - Vacio
        ''' Estamos modificando el DEFAULT EXT. A valor vacio
        ''' </summary>
        Public Sub New()
            ' Reset overwrites all of these, so Reset is the one place where the defaults live.
            ' Change them there.
            _TituloCuadroDialogo = String.Empty
            _FiltrosFicheros = Nothing
            _FicheroSalidaValorPorDefecto = Nothing
            _FicheroSalidaValorElegido = Nothing
            _InitialDirectory = Nothing
            _RestoreDirectory = True
            _CheckFileExists = True
            _CheckPathExists = True
            _ValidateNames = True
            _AddExtension = True
            campoDefaultExt = String.Empty

            'Hacemos un RESET y ponemos todos los valores de configuración
            'a sus valores por defecto
            Reset()
        End Sub

        ''' <summary>
        ''' Creates a new instance of the WpfShowFileDialog class
        ''' </summary>
        ''' <returns>A new instance of WpfShowFileDialog</returns>
        Public Shared Function CreateNew() As WpfShowFileDialog

            Return New WpfShowFileDialog

        End Function

#End Region


        ''' <summary>
        ''' Resetea todos los valores del cuadro de diálogo a los
        ''' valores por defecto
        ''' </summary>
        Public Sub Reset()

            _TituloCuadroDialogo = String.Empty
            ' Filters start as an empty WpfFiltros, not Nothing. After a reset,
            ' GetFileDialogHaceTrabajo therefore takes the filter branch, not the generic-filter
            ' branch.
            _FiltrosFicheros = New WpfFiltros
            _FicheroSalidaValorPorDefecto = Nothing
            _FicheroSalidaValorElegido = Nothing
            ' The documents folder is resolved once here. The stored path does not change until
            ' the next Reset.
            _InitialDirectory = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
            _RestoreDirectory = True
            _CheckFileExists = True
            _CheckPathExists = True
            _ValidateNames = True
            _AddExtension = True
            campoDefaultExt = String.Empty

        End Sub


#Region "Ficheros de salida"

        ''' <summary>
        ''' Despliega el cuadro de diálogo nativo de Windows para que el usuario
        ''' elija un fichero de salida 
        ''' </summary>
        ''' <returns></returns>
        Public Function ShowOpenFileDialog() As FileInfo Implements IShowFileDialog.ShowOpenFileDialog

            ' A Nothing filter list is replaced and kept on the instance. Later calls see this
            ' empty list, not the generic filter.
            If _FiltrosFicheros Is Nothing Then
                _FiltrosFicheros = New WpfFiltros
            End If

            Return ShowOpenFileDialog(_FiltrosFicheros)

        End Function

        ''' <summary>
        ''' Permite desplegar un cuadro de diálogo OPEN para seleccionar
        ''' uno o más ficheros
        ''' </summary>
        ''' <returns>Fichero seleccionados en formato FileInfo</returns>
        Public Function ShowOpenFileDialog(paramFiltros As WpfFiltros) As FileInfo Implements IShowFileDialog.ShowOpenFileDialog

            Dim miDlg As OpenFileDialog

            Try
                ' This changes the public property for good. A save call on the same instance sets
                ' it back to False, so its value depends on the last dialog shown.
                CheckFileExists = True
                miDlg = GetOpenFileDialog()

                '1. Establecemos los filtros de los ficheros que queremos mostrar en el
                '   OpenFileDialog.
                '   Si el parámetro de filtros FILTROS es NOTHING asignaremos
                '   la generadora genérica de filtros
                If paramFiltros IsNot Nothing Then
                    ' This runs after GetFileDialogHaceTrabajo, so a non-Nothing parameter
                    ' replaces the filter built from FiltrosFicheros. With Nothing, that earlier
                    ' filter stays.
                    miDlg.Filter = paramFiltros.ToFiltros
                End If


                '2. Llamamos al cuadro de diálogo - Lo ponemos en modo OPEN



                If miDlg.ShowDialog = True Then
                    ' ShowDialog returns a nullable Boolean. Only an explicit True, meaning the
                    ' user confirmed, reaches here. False and Nothing both give Nothing as the
                    ' result.
                    _FicheroSalidaValorElegido = New FileInfo(miDlg.FileName)
                Else
                    _FicheroSalidaValorElegido = Nothing
                End If

            Catch ex As Exception
                ' An exception with no inner exception is wrapped in LoadSaveException. One that
                ' already carries an inner exception is rethrown unchanged, with its original
                ' stack.
                If ex.InnerException Is Nothing Then
                    Throw New LoadSaveException(ex)
                Else
                    Throw
                End If

            Finally

                miDlg = Nothing

            End Try

            ' The result is also kept in FicheroSalidaValorElegido. Nothing means the user
            ' cancelled.
            Return _FicheroSalidaValorElegido

        End Function


        ''' <summary>
        ''' Despliega el cuadro de diálogo nativo de Windows para que el usuario
        ''' elija un fichero de salida 
        ''' </summary>
        ''' <returns></returns>
        Public Function ShowSaveFileDialog() As FileInfo Implements IShowFileDialog.ShowSaveFileDialog

            If _FiltrosFicheros Is Nothing Then
                _FiltrosFicheros = New WpfFiltros
            End If

            Return ShowSaveFileDialog(_FiltrosFicheros)

        End Function


        Public Function ShowSaveFileDialog(paramFiltros As WpfFiltros) As FileInfo Implements IShowFileDialog.ShowSaveFileDialog

            Dim miDlg As SaveFileDialog

            Try

                ' Save mode must not require an existing file, or the user could not name a new
                ' one. As in the open case, the value stays on the property after the call.
                CheckFileExists = False
                miDlg = GetSaveFileDialog()

                '1. Establecemos los filtros de los ficheros que queremos mostrar en el
                '   OpenFileDialog.
                '   Si el parámetro de filtros FILTROS es NOTHING asignaremos
                '   la generadora genérica de filtros
                If paramFiltros IsNot Nothing Then
                    ' As in the open case, a non-Nothing parameter replaces the filter already set
                    ' from FiltrosFicheros.
                    miDlg.Filter = paramFiltros.ToFiltros
                End If

                '2. Llamamos al cuadro de diálogo - Lo ponemos en modo OPEN
                If miDlg.ShowDialog = True Then

                    '3. NOTA: Si NO ha cancelado el Usuario
                    '   Creamos un objeto de tipo FileInfo para devolverlo

                    _FicheroSalidaValorElegido = New FileInfo(miDlg.FileName)
                Else
                    ' A cancel leaves Nothing here, so callers must check the result before
                    ' writing.
                    _FicheroSalidaValorElegido = Nothing
                End If

            Catch ex As Exception
                If ex.InnerException Is Nothing Then
                    Throw New LoadSaveException(ex)
                Else
                    Throw
                End If

            Finally

                miDlg = Nothing

            End Try

            Return _FicheroSalidaValorElegido

        End Function

#End Region

#Region "Elección de un fichero"

        ''' <summary>
        ''' Título por defecto del cuadro de diálogo de elección de un fichero OPEN
        ''' </summary>
        Const TITLE_OPEN As String = "Abrir archivo ..."

        Const TITLE_SAVE As String = "Guardar archivo ..."

        ''' <summary>
        ''' Modo de elección de un fichero OPEN
        ''' </summary>
        ''' <returns>cuadro de diálogo modo OPEN</returns>
        ''' <remarks>
        ''' Cuando lo recuperamos ponemos en modo OPEN los campos necesarios
        ''' para que el cuadro de diálogo sea en modo OPEN
        ''' </remarks>
        Private Function GetOpenFileDialog() As OpenFileDialog

            Dim pfileOpen As OpenFileDialog

            'Siempre SOLO QUEREMOS FICHEROS QUE EXISTAN 
            CheckFileExists = True

            'Iniciamos un objeto de tipo FileOpen
            pfileOpen = New OpenFileDialog

            'Hacemos el trabajo de configuración del control [pfileOpen]
            'en Readonly
            pfileOpen = CType(GetFileDialogHaceTrabajo(pfileOpen), OpenFileDialog)

            'Definimos el título del cuadro de diálogo
            If TituloCuadroDialogo.Length < 1 Then
                ' TituloCuadroDialogo must not be Nothing here, because Length is read directly.
                ' The default title is set only on this dialog, so the property stays empty
                ' for later calls on the same instance.
                pfileOpen.Title = TITLE_OPEN
            End If

            'Devolvemos el cuadro de diálogo OPEN
            Return pfileOpen

        End Function

        ''' <summary>
        ''' Retorna un objeto de tipo SaveFileDialog
        ''' </summary>
        ''' <returns></returns>
        Private Function GetSaveFileDialog() As SaveFileDialog

            Dim pfileSave As SaveFileDialog

            '1. En modo SAVE el fichero puede NO existir
            CheckFileExists = False

            '3. Iniciamos un objeto de tipo SaveFileDialog
            pfileSave = New SaveFileDialog


            '4. Hacemos el trabajo de configuración del control [pfileTrabajo]
            pfileSave = CType(GetFileDialogHaceTrabajo(pfileSave), SaveFileDialog)

            '2. Definimos el título del cuadro de diálogo
            If TituloCuadroDialogo.Length < 1 Then
                ' Same rule as in open mode: the default title is set only on this dialog,
                ' not on the instance.
                pfileSave.Title = TITLE_SAVE
            End If

            'Devolvemos el cuadro de diálogo SAVE
            Return pfileSave

        End Function

        ''' <summary>
        ''' El trabajo que tiene que hacer esta función es GRANDE. Intentamos
        ''' dejar PRECONFIGURADO el cuadro de diálogo de tal forma que 
        ''' sea más fíl para el usuario y casi totalmente autoadaptativo
        ''' v Es decir, se auto configura a partir de variables previas
        ''' v de configuración y a partir de valores o estados anteriores
        ''' de utilización del cuadro de diálogo.
        ''' v EN VISUAL FOXPRO 9 LOGRÁBAMOS UN CUADRO DE DIÁLOGO
        ''' v CON MUY POCA INTERFACE PARA EL USURAIRO
        ''' v 1. Abría siempre el último {Fichero OPEN o SAVE que había elegido el usuario
        ''' v    En su USUARIO LOCAL SI NO HABÍA ABIERTO ALGÚN FICHERO PREVIO
        ''' v    EN EL LUGAR POR DEFECTO CON EL NOMBRE POR DEFECTO
        ''' V2. Siempre abre el ÚLTIMO fichero que se ha abierto {Solo cambia cuando la propia aplicación
        ''' v   cambia el nombre a abrir de forma interna 
        ''' v    -> Se puede provocar este cambio cuando la aplicación cambia la RUTA LOCAL DEL USUARIO
        ''' v3. Facilidad para FILTRAR ficheros en el FILTER
        ''' v4. La llamada viene precedida de un OBJETO de tipo FICHEROS {FichJsonOpen, FichelXmlOpen,...}
        ''' v   que ya está configurado con un valor por parte del usuario o por defecto. El usuario siempre
        ''' v   abre el último fichero que ha elegido o recibido
        '''  ATENCIÓN: Cuando asignemos al PFILEDIALOG .FILTER = "" (String.Empty")
        '''    NO TIENE FILTRO. OBSERVAREMOS TODOS LOS FICHEROS
        '''  ATENCIÓN: Cuando asignamos al Filter un valor SI tengo algún
        '''    filtro de ficheros
        ''' </summary>
        ''' <param name="pfileDialog">Cuadro de diálogo a configurar. Puede ser
        ''' un OPEN o un SAVE
        ''' </param>
        ''' <returns>Cuadro de diálogo configurado</returns>
        Private Function GetFileDialogHaceTrabajo(ByVal pfileDialog As Microsoft.Win32.FileDialog) As Microsoft.Win32.FileDialog

            Try

                '2. Valor del fichero por defecto
                '   Si el valor posee un valor definido en la PROPIEDAD del
                '   objeto FICHEROS se lo asignamos
                _FicheroSalidaValorElegido = Nothing
                ' The previous choice was cleared just above, so a failure further down cannot
                ' return a stale selection.
                If _FicheroSalidaValorPorDefecto IsNot Nothing Then

                    ' Refresh reloads the cached file state before FullName and Directory are
                    ' read.
                    FicheroSalidaValorPorDefecto.Refresh()

                    ' The default file also overrides the InitialDirectory property, and that
                    ' override stays on the instance for later calls.
                    pfileDialog.FileName = FicheroSalidaValorPorDefecto.FullName

                    'El directorio lo asignamos al directorio inicial donde se tendría
                    'que DESPLEGAR ..
                    InitialDirectory = _FicheroSalidaValorPorDefecto.Directory

                Else
                    pfileDialog.FileName = String.Empty
                End If

                'Asignamos el directorio inicial
                If _InitialDirectory Is Nothing Then
                    ' Reached only if InitialDirectory was set to Nothing from outside, since
                    ' Reset always fills it.
                    pfileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Else
                    pfileDialog.InitialDirectory = InitialDirectory.FullName
                End If

                '3. Filtros y extensiones de los tipos de ficheros a visualizar
                If _FiltrosFicheros Is Nothing Then
                    'Sin lista de filtros usamos el filtro genérico
                    pfileDialog.Filter = WpfFiltros.GetFiltroGenerico
                    ' Reached only when FiltrosFicheros is Nothing. Reset and the parameterless
                    ' Show methods never leave it that way.
                    pfileDialog.AddExtension = False
                Else
                    '4. Si la lista de FILTROS es distinta de NOTHING, los añadimos como FILTROS
                    pfileDialog.Filter = _FiltrosFicheros.ToFiltros

                    'Ponemos el valor por defecto de la EXTENSION si hemos detectado un
                    'TIPOFILTROFICHERO que tenga un valor por defecto
                    pfileDialog.DefaultExt = _FiltrosFicheros.DefaultExt

                    'Si no tenemos una extensión por defecto indicamos que NO se ADD por
                    'defecto una extensión si tiene un filtro. Fundamentalmente se utiliza
                    'cuando queremos traer TODOS los ficheros
                    If pfileDialog.DefaultExt.Length < 1 Then
                        ' The AddExtension and DefaultExt values chosen in this block are replaced
                        ' further down by the instance properties, so in effect this block only
                        ' decides Filter.
                        pfileDialog.AddExtension = False
                    Else
                        pfileDialog.AddExtension = True
                    End If
                End If

                'FilterIndex 
                'Gets or sets the index of the filter currently selected in the file 
                'dialog box. The default value is 1.
                pfileDialog.FilterIndex = 1

                'RestoreDirectory
                'A value that determines whether the dialog box restores the current 
                'directory before closing title in pixels.
                pfileDialog.RestoreDirectory = _RestoreDirectory

                'CheckFileExists
                'A value indicating whether the dialog box displays a warning if 
                'the user specifies a file name that does not exist
                '-> True si solo quiero ficheros que existan. Suele ser el control que me indica
                '   si estamos en un cuadro de diálogo para SALVAR (False)
                pfileDialog.CheckFileExists = _CheckFileExists

                'CheckPathExists
                'A value indicating whether the dialog box displays a warning if 
                'the user specifies a path that does not exist
                '-> Siempre queremos chequear las ruras que existan
                pfileDialog.CheckPathExists = _CheckPathExists

                'ValidateNames
                'A value indicating whether the dialog box accepts only valid
                'Win32 file names
                pfileDialog.ValidateNames = _ValidateNames

                'AddExtension
                'A value indicating whether the dialog box automatically adds an
                'extension to a file name if the user omits the extension
                pfileDialog.AddExtension = _AddExtension

                ' Assigned last, together with AddExtension just above. Example: filters that
                ' carry a default extension, combined with an empty DefaultExt property, end with
                ' no default extension on the dialog.
                pfileDialog.DefaultExt = DefaultExt

                ' The title may be empty here. The Get*FileDialog callers then set the default
                ' title for their mode on the dialog afterwards.
                pfileDialog.Title = _TituloCuadroDialogo

            Catch ex As Exception
                If ex.InnerException Is Nothing Then
                    ' Same wrapping rule as in the Show methods: only exceptions with no inner
                    ' exception are wrapped.
                    Throw New LoadSaveException(ex)
                Else
                    Throw
                End If

            End Try

            ' The same object that was passed in is returned. The callers' cast back to
            ' OpenFileDialog or SaveFileDialog relies on that.
            Return pfileDialog

        End Function

#End Region

#Region "Dispose ..."

        Private _disposedValue As Boolean
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposedValue
            End Get
        End Property

        ''' <summary>
        ''' Dispose the current object instance
        ''' </summary>
        Protected Overridable Sub Dispose(quienMeLLama As Boolean)

            ' No resources are held. Disposing only sets the flag, and no member checks
            ' IsDisposed, so the instance keeps working after Dispose.
            If Not _disposedValue Then

                'Marcamos el objeto como liberado
                _disposedValue = True

                'Tratamos mis elementos manejados si me llaman
                'desde el dispose
                If quienMeLLama Then

                End If

            End If

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose

            'NO toques este código. Si se necesita métodos de limpieza
            'en el método HacerDispose, tal como cerrar recursos
            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class

End Namespace
