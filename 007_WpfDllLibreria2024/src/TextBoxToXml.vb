''' <summary>
'''   Clase para serialización a XML de un TextBox
''' </summary>
<Serializable()> Public Class TextBoxToXml : Implements IDisposable

    ''' <summary>
    '''   Fuente
    ''' </summary>
    ''' <remarks></remarks>
    Private campoCadenaFontFamily As String = "Courier New"

    ''' <summary>
    '''    Estilo de la fuente
    ''' </summary>
    ''' <remarks></remarks>
    Private campoCadenaFontStyle As String = Windows.FontStyles.Normal.ToString

    ''' <summary>
    '''    Negrita de la fuente
    ''' </summary>
    ''' <remarks></remarks>
    Private campoCadenaFontWeight As String = Windows.FontWeights.Normal.ToString

    ''' <summary>
    '''    Ancho de la fuente
    ''' </summary>
    ''' <remarks></remarks>
    Private campoCadenaFontStretch As String = Windows.FontStretches.Normal.ToString

    ''' <summary>
    '''   Tamaño de la fuente
    ''' </summary>
    ''' <remarks></remarks>
    Private campoCadenaFontSize As String = "10"

    ''' <summary>
    '''   Color en hexadecimal  14 bytes entre en nº aleatorios y letras
    '''   Formato recibido [#FFffffff]
    '''   Llega uno de 8 bytes alfanumerico   [#ffffff]
    ''' </summary>
    ''' <remarks></remarks>
    Private campoCadenaColorHexadecimalBackground As String = "#FFFFFFFF"

    ''' <summary>
    '''   Color en hexadecimal  14 bytes entre en nº aleatorios y letras
    '''   Formato recibido [#FFffffff]
    '''   Llega uno de 8 bytes alfanumerico   [#ffffff]
    ''' </summary>
    ''' <remarks></remarks>
    Private campoCadenaColorHexadecimalForeground As String = "#FF000000"


#Region "Grupo de propiedades que representan 1:1 a un Textblock"

    Public Property ZFontFamily As Windows.Media.FontFamily
        Get
            ' A new FontFamily is built from the stored text on every read.
            Return New Windows.Media.FontFamily(campoCadenaFontFamily)
        End Get
        Set(ByVal value As Windows.Media.FontFamily)
            ' value must not be Nothing. The family is kept as its ToString text.
            campoCadenaFontFamily = value.ToString
        End Set
    End Property

    Public Property ZFontStyle As Windows.FontStyle
        Get
            ' The comparison ignores case. Any unrecognised text, including a hand-edited file
            ' value, reads as Normal.
            Select Case campoCadenaFontStyle.ToUpper
                Case Windows.FontStyles.Normal.ToString.ToUpper
                    Return Windows.FontStyles.Normal
                Case Windows.FontStyles.Italic.ToString.ToUpper
                    Return Windows.FontStyles.Italic
                Case Windows.FontStyles.Oblique.ToString.ToUpper
                    Return Windows.FontStyles.Oblique
                Case Else
                    Return Windows.FontStyles.Normal
            End Select
        End Get
        Set(ByVal value As Windows.FontStyle)
            ' Only the three named styles are stored; any other value is stored as Normal.
            Select Case value
                Case Windows.FontStyles.Normal
                    campoCadenaFontStyle = Windows.FontStyles.Normal.ToString
                Case Windows.FontStyles.Italic
                    campoCadenaFontStyle = Windows.FontStyles.Italic.ToString
                Case Windows.FontStyles.Oblique
                    campoCadenaFontStyle = Windows.FontStyles.Oblique.ToString
                Case Else
                    campoCadenaFontStyle = Windows.FontStyles.Normal.ToString
            End Select
        End Set
    End Property

    Public Property ZFontWeight As Windows.FontWeight
        Get
            Dim zzrta As Windows.FontWeight = Windows.FontWeights.Normal
            ' Alias names in the text are accepted without regard to case and mapped to one
            ' weight. Unknown text reads as Normal.
            Select Case campoCadenaFontWeight.ToUpper
                Case Windows.FontWeights.Thin.ToString.ToUpper
                    zzrta = Windows.FontWeights.Thin
                Case Windows.FontWeights.ExtraLight.ToString.ToUpper
                    zzrta = Windows.FontWeights.ExtraLight
                Case Windows.FontWeights.UltraLight.ToString.ToUpper
                    zzrta = Windows.FontWeights.ExtraLight
                Case Windows.FontWeights.Light.ToString.ToUpper
                    zzrta = Windows.FontWeights.Light
                Case Windows.FontWeights.Normal.ToString.ToUpper
                    zzrta = Windows.FontWeights.Normal
                Case Windows.FontWeights.Regular.ToString.ToUpper
                    zzrta = Windows.FontWeights.Normal
                Case Windows.FontWeights.Medium.ToString.ToUpper
                    zzrta = Windows.FontWeights.Medium
                Case Windows.FontWeights.DemiBold.ToString.ToUpper
                    zzrta = Windows.FontWeights.DemiBold
                Case Windows.FontWeights.SemiBold.ToString.ToUpper
                    zzrta = Windows.FontWeights.DemiBold
                Case Windows.FontWeights.Bold.ToString.ToUpper
                    zzrta = Windows.FontWeights.Bold
                Case Windows.FontWeights.ExtraBold.ToString.ToUpper
                    zzrta = Windows.FontWeights.ExtraBold
                Case Windows.FontWeights.UltraBold.ToString.ToUpper
                    zzrta = Windows.FontWeights.ExtraBold
                Case Windows.FontWeights.Black.ToString.ToUpper
                    zzrta = Windows.FontWeights.Black
                Case Windows.FontWeights.Heavy.ToString.ToUpper
                    zzrta = Windows.FontWeights.Black
                Case Windows.FontWeights.ExtraBlack.ToString.ToUpper
                    zzrta = Windows.FontWeights.ExtraBlack
                Case Windows.FontWeights.UltraBlack.ToString.ToUpper
                    zzrta = Windows.FontWeights.ExtraBlack
            End Select
            Return zzrta
        End Get
        Set(ByVal value As Windows.FontWeight)
            ' Aliases are stored under one name: UltraLight as ExtraLight, Regular as Normal,
            ' SemiBold as DemiBold, UltraBold as ExtraBold, Heavy as Black and UltraBlack as
            ' ExtraBlack. A weight equal to none of the named values, such as an OpenType
            ' weight of 350, is stored as Normal.
            Select Case value
                Case Windows.FontWeights.Thin
                    campoCadenaFontWeight = Windows.FontWeights.Thin.ToString
                Case Windows.FontWeights.ExtraLight
                    campoCadenaFontWeight = Windows.FontWeights.ExtraLight.ToString
                Case Windows.FontWeights.UltraLight
                    campoCadenaFontWeight = Windows.FontWeights.ExtraLight.ToString
                Case Windows.FontWeights.Light
                    campoCadenaFontWeight = Windows.FontWeights.Light.ToString
                Case Windows.FontWeights.Normal
                    campoCadenaFontWeight = Windows.FontWeights.Normal.ToString
                Case Windows.FontWeights.Regular
                    campoCadenaFontWeight = Windows.FontWeights.Normal.ToString
                Case Windows.FontWeights.Medium
                    campoCadenaFontWeight = Windows.FontWeights.Medium.ToString
                Case Windows.FontWeights.DemiBold
                    campoCadenaFontWeight = Windows.FontWeights.DemiBold.ToString
                Case Windows.FontWeights.SemiBold
                    campoCadenaFontWeight = Windows.FontWeights.DemiBold.ToString
                Case Windows.FontWeights.Bold
                    campoCadenaFontWeight = Windows.FontWeights.Bold.ToString
                Case Windows.FontWeights.ExtraBold
                    campoCadenaFontWeight = Windows.FontWeights.ExtraBold.ToString
                Case Windows.FontWeights.UltraBold
                    campoCadenaFontWeight = Windows.FontWeights.ExtraBold.ToString
                Case Windows.FontWeights.Black
                    campoCadenaFontWeight = Windows.FontWeights.Black.ToString
                Case Windows.FontWeights.Heavy
                    campoCadenaFontWeight = Windows.FontWeights.Black.ToString
                Case Windows.FontWeights.ExtraBlack
                    campoCadenaFontWeight = Windows.FontWeights.ExtraBlack.ToString
                Case Windows.FontWeights.UltraBlack
                    campoCadenaFontWeight = Windows.FontWeights.ExtraBlack.ToString
                Case Else
                    campoCadenaFontWeight = Windows.FontWeights.Normal.ToString
            End Select
        End Set
    End Property

    Public Property ZFontStretch As Windows.FontStretch
        Get
            Dim zzrta As Windows.FontStretch = Windows.FontStretches.Normal
            ' The comparison ignores case, and unknown text reads as Normal.
            Select Case campoCadenaFontStretch.ToUpper
                Case Windows.FontStretches.UltraCondensed.ToString.ToUpper
                    zzrta = Windows.FontStretches.UltraCondensed
                Case Windows.FontStretches.ExtraCondensed.ToString.ToUpper
                    zzrta = Windows.FontStretches.ExtraCondensed
                Case Windows.FontStretches.Condensed.ToString.ToUpper
                    zzrta = Windows.FontStretches.Condensed
                Case Windows.FontStretches.SemiCondensed.ToString.ToUpper
                    zzrta = Windows.FontStretches.SemiCondensed
                Case Windows.FontStretches.Normal.ToString.ToUpper
                    zzrta = Windows.FontStretches.Normal
                Case Windows.FontStretches.Medium.ToString.ToUpper
                    zzrta = Windows.FontStretches.Medium
                Case Windows.FontStretches.SemiExpanded.ToString.ToUpper
                    zzrta = Windows.FontStretches.SemiExpanded
                Case Windows.FontStretches.Expanded.ToString.ToUpper
                    zzrta = Windows.FontStretches.Expanded
                Case Windows.FontStretches.ExtraExpanded.ToString.ToUpper
                    zzrta = Windows.FontStretches.ExtraExpanded
                Case Windows.FontStretches.UltraExpanded.ToString.ToUpper
                    zzrta = Windows.FontStretches.UltraExpanded
            End Select
            Return zzrta
        End Get
        Set(ByVal value As Windows.FontStretch)
            ' There is no Case Else here. A stretch that matches none of these leaves the
            ' previously stored text in place.
            Select Case value
                Case Windows.FontStretches.UltraCondensed
                    campoCadenaFontStretch = Windows.FontStretches.UltraCondensed.ToString
                Case Windows.FontStretches.ExtraCondensed
                    campoCadenaFontStretch = Windows.FontStretches.ExtraCondensed.ToString
                Case Windows.FontStretches.Condensed
                    campoCadenaFontStretch = Windows.FontStretches.Condensed.ToString
                Case Windows.FontStretches.SemiCondensed
                    campoCadenaFontStretch = Windows.FontStretches.SemiCondensed.ToString
                Case Windows.FontStretches.Normal
                    campoCadenaFontStretch = Windows.FontStretches.Normal.ToString
                Case Windows.FontStretches.Medium
                    campoCadenaFontStretch = Windows.FontStretches.Medium.ToString
                Case Windows.FontStretches.SemiExpanded
                    campoCadenaFontStretch = Windows.FontStretches.SemiExpanded.ToString
                Case Windows.FontStretches.Expanded
                    campoCadenaFontStretch = Windows.FontStretches.Expanded.ToString
                Case Windows.FontStretches.ExtraExpanded
                    campoCadenaFontStretch = Windows.FontStretches.ExtraExpanded.ToString
                Case Windows.FontStretches.UltraExpanded
                    campoCadenaFontStretch = Windows.FontStretches.UltraExpanded.ToString
            End Select
        End Set
    End Property

    Public Property ZFontSize As Double
        Get
            Dim rta As Double
            Try
                ' The setter stores the size with the current culture, so a saved size may use
                ' a comma or a dot as decimal mark. A font size has no group separator, so a
                ' comma is read as the decimal mark. Any text that does not convert gives 10.
                If Not Double.TryParse(campoCadenaFontSize.Replace(","c, "."c), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, rta) Then
                    rta = CDbl(campoCadenaFontSize)
                End If
            Catch ex As Exception
                'No mas comprobaciones
                rta = 10
            End Try
            Return rta
        End Get
        Set(ByVal value As Double)
            campoCadenaFontSize = value.ToString
        End Set
    End Property

    Public Property ZBackground As Windows.Media.Brush
        Get
            ' The colour is kept as hexadecimal text. Each read converts it with a fresh
            ' converter, which is disposed afterwards.
            Using miConversor As New Dll_Infraestructura2024.Util.Converter.ColorHexademialToBrochaConverter
                Return miConversor.Convert(campoCadenaColorHexadecimalBackground)
            End Using
        End Get
        Set(ByVal value As Windows.Media.Brush)
            Using miConversor As New Dll_Infraestructura2024.Util.Converter.ColorHexademialToBrochaConverter
                ' Only the text that ConvertBack returns is kept.
                campoCadenaColorHexadecimalBackground = miConversor.ConvertBack(value)
            End Using
        End Set
    End Property

    Public Property ZForeground As Windows.Media.Brush
        Get
            Using miConversor As New Dll_Infraestructura2024.Util.Converter.ColorHexademialToBrochaConverter
                Return miConversor.Convert(campoCadenaColorHexadecimalForeground)
            End Using
        End Get
        Set(ByVal value As Windows.Media.Brush)
            Using miConversor As New Dll_Infraestructura2024.Util.Converter.ColorHexademialToBrochaConverter
                campoCadenaColorHexadecimalForeground = miConversor.ConvertBack(value)
            End Using
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks>No se permite su uso</remarks>
    Protected Sub New()
        'Nada que hacer
    End Sub

    ''' <summary>
    '''   Crea una instancia. Nuevo Control sin valores asignados 
    ''' </summary>
    ''' <returns>New CtrlTextblock</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateNew() As TextBoxToXml
        Return New TextBoxToXml()
    End Function


    ''' <summary>
    '''   Crea una instancia. 
    ''' </summary>
    ''' <param name="unControl">Control a serializar</param>
    ''' <returns>New CtrlTextblock</returns>
    ''' <remarks></remarks>
    Public Shared Function Create(unControl As Windows.Controls.Control) As TextBoxToXml
        ' Any Control is accepted, not only a TextBox, and unControl must not be Nothing. Each
        ' value passes through its property setter, so styles, weights and stretches are
        ' normalised as those setters describe.
        Return New TextBoxToXml With {.ZFontFamily = unControl.FontFamily,
                                              .ZFontStyle = unControl.FontStyle,
                                              .ZFontWeight = unControl.FontWeight,
                                              .ZFontStretch = unControl.FontStretch,
                                              .ZFontSize = unControl.FontSize,
                                              .ZBackground = unControl.Background,
                                              .ZForeground = unControl.Foreground}
    End Function

    ''' <summary>
    ''' Asigna valores por defecto los miembros de esta clase
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Reset()
        ' These values must stay equal to the field initialisers. XMLFromCadena relies on
        ' Reset for every element a file leaves out.
        campoCadenaFontFamily = "Courier New"
        campoCadenaFontStyle = Windows.FontStyles.Normal.ToString
        campoCadenaFontWeight = Windows.FontWeights.Normal.ToString
        campoCadenaFontStretch = Windows.FontStretches.Normal.ToString
        campoCadenaFontSize = "10"
        campoCadenaColorHexadecimalBackground = "#FFFFFFFF"
        campoCadenaColorHexadecimalForeground = "#FF000000"
    End Sub

    ''' <summary>
    ''' Crea una instancia con los valores por defecto de los miembros
    ''' </summary>
    ''' <returns>Nuevo objeto</returns>
    ''' <remarks></remarks>
    Public Shared Function Empty() As TextBoxToXml
        ' Same result as CreateNew: the protected constructor leaves every field at its
        ' initial default.
        Return CreateNew()
    End Function

    ''' <summary>
    '''   Cadena con información sobre este objeto
    ''' </summary>
    ''' <returns>información sobre este objeto</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' FontStretch and both colours are left out of this text; ToInforme lists every field.
        Return String.Format("Fuente [{0}] Estilo [{1}] Negrita [{2}] Tamaño [{3}]",
                             campoCadenaFontFamily,
                             campoCadenaFontStyle,
                             campoCadenaFontWeight,
                             campoCadenaFontSize)
    End Function

    ''' <summary>
    ''' Devuelve un informe con el contenido de esta clase para depuración
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ToInforme() As String
        ' The date is local time in the current culture's format, so the report differs
        ' between machines and runs.
        Using miSW As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            miSW.WriteLine(" ' ----")
            miSW.WriteLine(" ' {0,-17} [{1}]", "Clase", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
            miSW.WriteLine(" ' {0,-17} [{1}]", "Fecha local ", Date.Now.ToString("F"))
            miSW.WriteLine(" ' Datos de esta clase")
            miSW.WriteLine(" ' ------------------------------------")
            miSW.WriteLine(" ' {0,-17}: [{1}]", " - FontFamily  ", campoCadenaFontFamily)
            miSW.WriteLine(" ' {0,-17}: [{1}]", " - FontStyle   ", campoCadenaFontStyle)
            miSW.WriteLine(" ' {0,-17}: [{1}]", " - FontWeight  ", campoCadenaFontWeight)
            miSW.WriteLine(" ' {0,-17}: [{1}]", " - FontStretch ", campoCadenaFontStretch)
            miSW.WriteLine(" ' {0,-17}: [{1}]", " - FontSize    ", campoCadenaFontSize)
            miSW.WriteLine(" ' {0,-17}: [{1}]", " - Background  ", campoCadenaColorHexadecimalBackground)
            miSW.WriteLine(" ' {0,-17}: [{1}]", " - Foreground  ", campoCadenaColorHexadecimalForeground)
            miSW.WriteLine(" ' ----")
            miSW.WriteLine(" ' / Eof")
            miSW.Flush()
            Return miSW.ToString
        End Using
    End Function

#Region "Dispose"

    ''' <summary>
    '''   Propiedad isDisposed.
    '''   Se utiliza para determinar si el objeto ya se ha destruido de memoria
    '''   Esarmando un objeto ya destruido da error
    ''' </summary>
    ''' <value>True si ya ha sido destruido y false en caso contrario</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    '''   Uso interno
    '''   Utiliza IsDisposed para controlar que solo se libera la memoria una vez
    '''   Y ademas destruye campos privados en esta clase, de tal forma que lanzara
    '''   una exepcion si por error es utilizado despues de destruido
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    '''   true si se invoca desde Dispose
    '''   false si se llama a través del destructor [Finalizers]
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' A second call does nothing. After the first call, every text field is Nothing. The
        ' font family, style, weight and stretch getters then throw, ZFontSize falls back to
        ' 10, and XMLToCadena writes empty elements.
        If (Not Me.campoDisposedValue) Then
            'Si se ha invocado manualmente
            'Marca a los objetos **Gestionados** para liberarlos
            If paramQuienMeLLama Then
                'Aqui los recursos que ha creado esta clase
            End If
            'nada que liberar de memoria los objetos
            'marcamos esta clase como disponde ya
            campoDisposedValue = True

            'Asignamos a nothing las variables de esta clase
            campoCadenaFontFamily = Nothing
            campoCadenaFontStyle = Nothing
            campoCadenaFontWeight = Nothing
            campoCadenaFontStretch = Nothing
            campoCadenaFontSize = Nothing
            campoCadenaColorHexadecimalBackground = Nothing
            campoCadenaColorHexadecimalForeground = Nothing
        End If
    End Sub

    ''' <summary>
    '''    Destruye todos los recursos utilizados por este objeto
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' A class-level Dim is Private. The value stays False until Dispose runs.
    ''' </summary>
    Dim campoDisposedValue As Boolean
    ' Para detectar llamadas redundantes

#End Region


#Region "Gestion de XML"

    ''' <summary>
    ''' Codificación utilizada en el XML
    ''' </summary>
    ''' <remarks></remarks>
    Private campoCodificacionXML As Text.Encoding = Text.Encoding.Unicode

    ''' <summary>
    ''' Codificación para el almacenamiento en disco.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property XMLCodificacion As Text.Encoding
        Get
            Return campoCodificacionXML
        End Get
        Set(ByVal value As Text.Encoding)
            ' Saving and loading both use this encoding, and XMLToCadena writes it into the
            ' declaration. The default, Encoding.Unicode, is UTF-16 little-endian. Set it
            ' before saving and keep the same value when loading.
            campoCodificacionXML = value
        End Set
    End Property

    Private Const XML_Nodo_campoCadenaFontFamily As String = "FontFamily"
    Private Const XML_Nodo_campoCadenaFontStyle As String = "FontStyle"
    Private Const XML_Nodo_campoCadenaFontWeight As String = "FontWeight"
    Private Const XML_Nodo_campoCadenaFontStretch As String = "FontStretch"
    Private Const XML_Nodo_campoCadenaFontSize As String = "FontSize"
    Private Const XML_Nodo_campoCadenaColorHexadecimalBackground As String = "Background"
    Private Const XML_Nodo_campoCadenaColorHexadecimalForeground As String = "Foreground"

    ''' <summary>
    ''' Devuelve el nombre del nodo Raiz que se utiliza en éste objeto.
    ''' Detalla que el objeto es del tipo de ésta clase
    ''' </summary>
    ''' <returns>Nombre de la raiz</returns>
    ''' <remarks></remarks>
    Public Function XMLGetNombreNodoRaiz() As String
        ' GetCurrentMethod.DeclaringType is the class that declares this method, not the
        ' runtime type. The root is therefore always "ControlTextBoxToXml", also for derived
        ' classes. XMLFromCadena never checks this name.
        Return String.Format("Control{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
    End Function

    Friend Function XMLGetTextoComentarioFichero() As String
        ' The generation time is UTC but printed in the current culture's date format. The
        ' trailing four spaces line the end of the comment up with the root's indented
        ' children.
        Using mystream As New IO.StringWriter
            mystream.WriteLine("")
            mystream.WriteLine("     ............................................................ ")
            mystream.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Now.ToUniversalTime)
            mystream.WriteLine("     Generado por la clase: {0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
            mystream.WriteLine("     Contiene serializados los datos (que me interesan) de un control")
            mystream.WriteLine("     Autor: mailto:autor@correo.example")
            mystream.WriteLine("     ............................................................ ")
            mystream.Write("    ")
            mystream.Flush()
            Return mystream.ToString
        End Using
    End Function


    ''' <summary>
    ''' Devuelve el nombre del fichero con la ruta completa para guardar el XML.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function XMLGetNombreFichero(ByVal soloElNombreFicheroSinExtension As String) As String
        'Obtiene la ruta absoluta del fichero de salida
        Dim carpetaLocal As String
        ' The given name is used twice, as the folder and as the file stem. For "Ajustes" the
        ' result is ApplicationData, then the shared folder, then Ajustes\Ajustes.xml.
        Dim ficheroCompleto As String
        '
        If String.IsNullOrEmpty(soloElNombreFicheroSinExtension) Then
            ' Empty text is rejected just like Nothing, with ArgumentNullException. It is
            ' thrown before the Try, so it reaches the caller unwrapped.
            Using mystream As New IO.StringWriter
                mystream.Write("ERROR EN:")
                mystream.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                mystream.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                mystream.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                mystream.WriteLine(".")
                mystream.WriteLine("DESCRIPCION: ")
                mystream.WriteLine("La cadena recibida como [solo] el nombre del fichero no es correcta ")
                mystream.WriteLine("Cadena recibida = [{0} ]", soloElNombreFicheroSinExtension)
                mystream.WriteLine("/Eof")
                Throw New ArgumentNullException(mystream.ToString)
            End Using
        End If
        '
        Try
            ' Obtener una ubicación segura para el archivo. 
            ' En este caso se utiliza para guardar información específica del usuario 
            '   para que no sea itinerante
            carpetaLocal = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            'La meto en una carpeta comun para todas las aplicaciones
            carpetaLocal = IO.Path.Combine(carpetaLocal, "evsatix")
            'y dentro de ella en una por aplicación
            carpetaLocal = IO.Path.Combine(carpetaLocal, soloElNombreFicheroSinExtension)
            'Completo nombre de ruta + fichero
            ficheroCompleto = System.IO.Path.Combine(carpetaLocal, soloElNombreFicheroSinExtension & ".xml")

            'Si no existe la carpeta la creamos
            If Not IO.Directory.Exists(carpetaLocal) Then
                ' Asking for the path is enough to leave the folder on disk. CreateDirectory
                ' also creates the shared parent folder if it is missing.
                IO.Directory.CreateDirectory(carpetaLocal)
            End If

        Catch ex As Exception
            Using mystream As New IO.StringWriter
                mystream.Write("ERROR EN:")
                mystream.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                mystream.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                mystream.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                mystream.WriteLine(".")
                mystream.WriteLine("MENSAJE DEL SISTEMA: ")
                mystream.WriteLine(ex.Message)
                mystream.WriteLine("/Eof")
                Throw New Exception(mystream.ToString, ex)
            End Using
        End Try
        Return ficheroCompleto
    End Function

    ''' <summary>
    ''' Devuelve el nombre del fichero con la ruta completa para guardar el XML.
    ''' Por convención el nombre del fichero y de su carpeta es el nombre del nodo raíz
    ''' </summary>
    ''' <remarks></remarks>
    Public Function XMLGetNombreFichero() As String
        'Obtiene la ruta absoluta del fichero de salida
        Return XMLGetNombreFichero(XMLGetNombreNodoRaiz)
    End Function

    ''' <summary>
    ''' Abre un fichero XML y rellena los datos del documento
    ''' </summary>
    ''' <param name="paramNombreFicheroXML">Nombre del archivo con extensión, ruta completa</param>
    ''' <remarks></remarks>
    Public Function XMLOpenFile(ByVal paramNombreFicheroXML As String) As String
        'Utilizo un bloque [try] porq con la [ñ] hay problemas
        Try
            Dim zcadenaEnXML As String = String.Empty
            ' A byte order mark in the file takes precedence. Without one, the text is decoded
            ' with XMLCodificacion, which should match the setting used when saving.
            Using miStreamReader As New IO.StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                zcadenaEnXML = miStreamReader.ReadToEnd
            End Using
            'Ahora la cadena la llevo al XMLDocumento
            XMLFromCadena(zcadenaEnXML)
            ' A malformed document makes XMLFromCadena throw XmlException, which the general
            ' Catch below wraps, so no file text is returned for it.
            Return zcadenaEnXML
        Catch ex As IO.FileNotFoundException
            Using miSW As New IO.StringWriter
                miSW.Write("ERROR EN:")
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                miSW.WriteLine(".")
                miSW.WriteLine("MENSAJE DEL SISTEMA: ")
                miSW.WriteLine(ex.Message)
                miSW.WriteLine("/Eof")
                Throw New IO.FileNotFoundException(miSW.ToString, ex)
            End Using
        Catch ex As Exception
            Using miSW As New IO.StringWriter
                miSW.Write("ERROR EN:")
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                miSW.WriteLine(".")
                miSW.WriteLine("MENSAJE DEL SISTEMA: ")
                miSW.WriteLine(ex.Message)
                miSW.WriteLine("/Eof")
                Throw New Exception(miSW.ToString, ex)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Salva el documento XML generado como [string]
    ''' </summary>
    ''' <remarks>Lanza una excepcion si hay error</remarks>
    Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)
        Try
            'Instancia el metodo Documento
            Dim datosEnElDocumentoXML As String = XMLToDocumento()
            ' FileMode.Create overwrites an existing file. The document text is built before
            ' the file is opened, so a failure while building it leaves an existing file
            ' untouched.
            Dim miFS As New IO.FileStream(paramNombreFicheroXML,
                                          IO.FileMode.Create)
            Using miSW As New IO.StreamWriter(miFS, Me.XMLCodificacion)
                miSW.Write(datosEnElDocumentoXML)
            End Using

        Catch ex As Exception
            Using miSW As New IO.StringWriter
                miSW.Write("ERROR EN:")
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                miSW.WriteLine(".")
                miSW.WriteLine("MENSAJE DEL SISTEMA: ")
                miSW.WriteLine(ex.Message)
                miSW.WriteLine("/Eof")
                Throw New Exception(miSW.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Lanza un dialogo para guardar el XML
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub XMLSaveFileDialog()
        Try
            ' ShowDialog returns a nullable Boolean. Cancelling or closing the dialog does not
            ' give True, so nothing is saved.
            Dim dialogoSave As New Microsoft.Win32.SaveFileDialog
            'Filtro para documentos xml y extensión por defecto
            With dialogoSave
                .DefaultExt = ".xml"
                .Filter = "xml documents (.xml)|*.xml"
            End With

            'Compruebo que el usuario ha pulsado el botón correcto
            If dialogoSave.ShowDialog = True Then
                'Si pulsó, guardo en el fichero elegido
                XMLSaveFile(dialogoSave.FileName)
            End If
        Catch ex As Exception
            Using miSW As New IO.StringWriter
                miSW.Write("ERROR EN:")
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                miSW.WriteLine(".")
                miSW.WriteLine("MENSAJE DEL SISTEMA: ")
                miSW.WriteLine(ex.Message)
                miSW.WriteLine("/Eof")
                Throw New Exception(miSW.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Lanza un dialogo para abrir el XML
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub XMLOpenFileDialog()
        Try
            ' As with saving, only a True result opens the chosen file; otherwise the fields
            ' are left as they are.
            Dim dialogoOpen As New Microsoft.Win32.OpenFileDialog
            'Filtro para documentos xml y extensión por defecto
            With dialogoOpen
                .DefaultExt = ".xml"
                .Filter = "Xml documents (.xml)|*.xml"
            End With

            'Compruebo que el usuario ha pulsado el botón correcto
            If dialogoOpen.ShowDialog = True Then
                'Si pulsó, abro el fichero elegido
                XMLOpenFile(dialogoOpen.FileName)
            End If
        Catch ex As Exception
            Using miSW As New IO.StringWriter
                miSW.Write("ERROR EN:")
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                miSW.WriteLine(".")
                miSW.WriteLine("MENSAJE DEL SISTEMA: ")
                miSW.WriteLine(ex.Message)
                miSW.WriteLine("/Eof")
                Throw New Exception(miSW.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Devuelve el texto XML codificado
    ''' </summary>
    ''' <returns>Una cadena con el documento XML, con declaración y comentarios</returns>
    ''' <remarks></remarks>
    ''' <see cref="http://www.utas.net.nz/about/support/infotechnologies/docs/XMLFormattingGuidelines" >
    ''' http://www.utas.net.nz/about/support/infotechnologies/docs/XMLFormattingGuidelines
    ''' </see>
    Public Function XMLToDocumento() As String
        Try
            ' True adds the declaration and the generation comment. This is the form
            ' XMLSaveFile writes.
            Return Me.XMLToCadena(True)
        Catch ex As Exception
            Using miSW As New IO.StringWriter
                miSW.Write("ERROR EN:")
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                miSW.WriteLine(".")
                miSW.WriteLine("MENSAJE DEL SISTEMA: ")
                miSW.WriteLine(ex.Message)
                miSW.WriteLine("/Eof")
                Throw New Exception(miSW.ToString, ex)
            End Using
        End Try
    End Function


    ''' <summary>
    ''' Obtiene los datos serializables o de un objeto en una cadena
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLToCadena() As String
        ' No declaration and no comment are written; use XMLToDocumento for the form saved to
        ' disk.
        Return XMLToCadena(False)
    End Function


    ''' <summary>
    ''' Obtiene los datos serializables o de un objeto en una cadena
    ''' </summary>
    ''' <param name="paramMostrarComentarios"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String
        Dim rta As String = String.Empty
        Try
            Dim miStream As New System.IO.MemoryStream(1024)
            Dim miConfigXML As New Xml.XmlWriterSettings()
            With miConfigXML
                .Indent = True
                .IndentChars = ("    ")
                .ConformanceLevel = Xml.ConformanceLevel.Document
                .Encoding = campoCodificacionXML
                .OmitXmlDeclaration = True
            End With
            ' Only the commented form carries an XML declaration. XMLToDocumento uses it, and
            ' so does every saved file, while XMLToCadena() returns a bare root element.
            If paramMostrarComentarios Then
                miConfigXML.OmitXmlDeclaration = False
            End If
            'Creamos el objeto que nos generara el fichero XML
            Using miXML As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(miStream, miConfigXML)
                With miXML
                    ' The root name also serves as the default folder and file name in
                    ' XMLGetNombreFichero().
                    .WriteStartElement(XMLGetNombreNodoRaiz)
                    If paramMostrarComentarios Then
                        ' XmlWriter rejects comment text that contains "--" or ends in "-".
                        ' Any change to XMLGetTextoComentarioFichero must avoid both.
                        .WriteComment(XMLGetTextoComentarioFichero())
                    End If
                    .WriteElementString(XML_Nodo_campoCadenaFontFamily, campoCadenaFontFamily)
                    .WriteElementString(XML_Nodo_campoCadenaFontStyle, campoCadenaFontStyle)
                    .WriteElementString(XML_Nodo_campoCadenaFontWeight, campoCadenaFontWeight)
                    .WriteElementString(XML_Nodo_campoCadenaFontStretch, campoCadenaFontStretch)
                    .WriteElementString(XML_Nodo_campoCadenaFontSize, campoCadenaFontSize)
                    .WriteElementString(XML_Nodo_campoCadenaColorHexadecimalBackground, campoCadenaColorHexadecimalBackground)
                    .WriteElementString(XML_Nodo_campoCadenaColorHexadecimalForeground, campoCadenaColorHexadecimalForeground)
                    '
                    .WriteEndElement()
                    ' Flush pushes the buffered output into miStream. Reading before it would
                    ' miss part or all of the document.
                    .Flush()
                    'Y devolvemos el resultado
                    Using miSR As New IO.StreamReader(miStream)
                        ' The writer left the stream at its end; without rewinding, ReadToEnd
                        ' returns an empty string. The StreamReader is given no encoding, so
                        ' it decodes from a byte order mark at the start of the stream, or as
                        ' UTF-8 when there is none.
                        miStream.Seek(0, System.IO.SeekOrigin.Begin)
                        rta = miSR.ReadToEnd
                    End Using
                End With
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return rta
    End Function


    ''' <summary>
    ''' Obtiene los datos serializables o de un objeto en una cadena
    ''' </summary>
    ''' <param name="paramUnaCadenaXML"></param>
    ''' <remarks></remarks>
    Public Sub XMLFromCadena(ByVal paramUnaCadenaXML As String)
        'Comprobamos que la cadena no sea nula.
        If paramUnaCadenaXML Is Nothing Then
            Throw New ArgumentNullException("UnaCadenaXML", "La [cadena] con el documento XML no puede ser nothing")
        End If
        'si llega una cadena en blanco, no report eror Y salimos
        If paramUnaCadenaXML.Length = 0 Then
            ' An empty string is not an error; the object simply returns to its defaults. Only
            ' Nothing throws.
            Reset()
            Exit Sub
        End If
        '
        Reset()
        ' A bad cast ends reading silently, and a malformed document is rethrown as its
        ' XmlException. Fields read before the error keep their new values and the rest keep
        ' the defaults from Reset. Any other error is wrapped in a plain Exception with the
        ' original as inner exception.
        Try
            'Abrimos el objeto para lectura de XML'
            Using miStream As New IO.MemoryStream(2048)
                Using miStreamWriter As New IO.StreamWriter(miStream, Me.XMLCodificacion)
                    'Escribimos la cadena en el objeto
                    miStreamWriter.Write(paramUnaCadenaXML)
                    miStreamWriter.Flush()
                    miStream.Seek(0, System.IO.SeekOrigin.Begin)
                    '
                    '
                    Dim miConfigXML As New Xml.XmlReaderSettings()
                    With miConfigXML
                        .Async = False
                        ' Skips the generation comment that XMLToDocumento writes.
                        .IgnoreComments = True
                    End With
                    'Creamos el objeto que gestionara el fichero XML
                    Using miXML As Xml.XmlReader = Xml.XmlReader.Create(miStream, miConfigXML)
                        With miXML
                            ' Moves past the declaration and whitespace to the root element.
                            ' The root's name is not checked, so any document whose elements
                            ' use these names loads.
                            .MoveToContent()
                            ' The checks below run in the same order XMLToCadena writes the
                            ' elements. ReadElementString leaves the reader on the node after
                            ' the element it consumed, so a later check in the same pass can
                            ' match the next element directly. The While's Read then steps
                            ' past one more node. Keep this order in step with the writer.
                            While .Read
                                If .NodeType = Xml.XmlNodeType.Element Then
                                    If .Name.Equals(XML_Nodo_campoCadenaFontFamily) Then
                                        campoCadenaFontFamily = .ReadElementString
                                    End If
                                    If .Name.Equals(XML_Nodo_campoCadenaFontStyle) Then
                                        campoCadenaFontStyle = .ReadElementString
                                    End If
                                    If .Name.Equals(XML_Nodo_campoCadenaFontWeight) Then
                                        campoCadenaFontWeight = .ReadElementString
                                    End If
                                    If .Name.Equals(XML_Nodo_campoCadenaFontStretch) Then
                                        campoCadenaFontStretch = .ReadElementString
                                    End If
                                    If .Name.Equals(XML_Nodo_campoCadenaFontSize) Then
                                        campoCadenaFontSize = .ReadElementString
                                    End If
                                    If .Name.Equals(XML_Nodo_campoCadenaColorHexadecimalBackground) Then
                                        campoCadenaColorHexadecimalBackground = .ReadElementString
                                    End If
                                    If .Name.Equals(XML_Nodo_campoCadenaColorHexadecimalForeground) Then
                                        campoCadenaColorHexadecimalForeground = .ReadElementString
                                    End If
                                End If
                            End While
                        End With
                    End Using
                End Using
            End Using
        Catch ex As Xml.XmlException
            'XML mal formado: se relanza para que el llamador lo sepa
            Throw
        Catch ex As System.InvalidCastException
        Catch ex As Exception
            Using miSW As New IO.StringWriter
                miSW.Write("ERROR EN:")
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Module.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                miSW.Write(">{0}", Reflection.MethodBase.GetCurrentMethod.Name)
                miSW.WriteLine(".")
                miSW.WriteLine("MENSAJE DEL SISTEMA: ")
                miSW.WriteLine(ex.Message)
                miSW.WriteLine("/Eof")
                Throw New Exception(miSW.ToString, ex)
            End Using
        End Try
    End Sub

#End Region

End Class
