Imports System.Reflection
Imports System.IO

Namespace Util.Menus

    ''' <summary>
    ''' Contiene los campos y las propiedades con la información del ensamblado, del asssembly.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class GetVersionInfo
        Implements IDisposable

        'campos necesarios.
        Private _TituloVentana As String = String.Empty  'Se copia del paramentrio de entrada del constructor, (sera utilizado como titulo del menú "Acerca de")
        Private _NombreEnsamblado As String = String.Empty '' Nombre del assembly.
        Private _VersionDosCifras As String = String.Empty '' Version (en formato dos cifras)
        Private _VersionCuatroCifras As String = String.Empty '' Version (en formato cuatro cifras)
        Private _FechaCompilacion As String = String.Empty '' Se calcula en función de a información que proporcione el assembly.

        ''' <summary>
        ''' Constructor por defecto.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
            CalculosNew(String.Empty)   ' llamada al método auxiliar que hace todo el trabajo.
        End Sub

        ''' <summary>
        ''' Constructor con parámetro.
        ''' </summary>
        ''' <param name="tituloVentana">titulo usado en el menú de acerca de.</param>      
        ''' <remarks></remarks>
        Public Sub New(ByVal tituloVentana As String)
            MyBase.New()
            CalculosNew(tituloVentana)
        End Sub

        ''' <summary>
        ''' Both constructors route through here, so every field is filled once at construction and
        ''' never changes until Dispose.
        ''' </summary>
        Private Sub CalculosNew(ByVal tituloVentana As String)
            Dim dato_FechaCompilacion As DateTime   '' dato temporal para la fecha de compilación.
            Dim mi_assembly As [Assembly] = [Assembly].GetEntryAssembly()  '' asignacion del assembly.        
            Dim rutaEnsamblado As String = mi_assembly.Location    '' Ruta del fichero del assembly.
            ' Location is an empty string when the assembly is not loaded from a file on disk.
            ' Falling back to the simple name keeps FileInfo from throwing on an empty path.
            ' File.Exists then usually fails, so the current time is used.
            If String.IsNullOrEmpty(rutaEnsamblado) Then rutaEnsamblado = mi_assembly.GetName().Name
            Dim miFileInfo As New FileInfo(rutaEnsamblado)    '' Objeto para obtener información sobre un fichero.
            ' For example, a path ending in "Tool.dll" gives "Tool".
            _NombreEnsamblado = Path.GetFileNameWithoutExtension(miFileInfo.Name)    '' Asignación del nombre (sin extensión).

            Dim Ahora As System.DateTime
            Dim objectoVersion As Version

            '' asignacion del assembly.
            objectoVersion = [Assembly].GetExecutingAssembly().GetName.Version

            '' Definir el titulo del menú de acerca de.
            If String.IsNullOrWhiteSpace(tituloVentana) Then
                ' An empty or whitespace title falls back to the assembly name, so TituloVentana
                ' is never blank.
                _TituloVentana = NombreEnsamblado
            Else
                _TituloVentana = tituloVentana
            End If

            ' This value is used only when the file is not found.
            Ahora = System.DateTime.Now     '' Para el caso que no exista el fichero.

            '' Nos aseguramos que existe el fichero (*.EXE ó *.DLL)
            If File.Exists(miFileInfo.FullName) Then
                ' The file's creation time, in local time like the fallback, stands in for the build
                ' date, with the label "Instalada". The attribute below can replace it.
                dato_FechaCompilacion = File.GetCreationTime(miFileInfo.FullName)
            Else
                dato_FechaCompilacion = Ahora
            End If

            ' Asignación La fecha de Compilación en formato de texto.
            _FechaCompilacion = String.Format("Instalada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ",
                              dato_FechaCompilacion.Year, dato_FechaCompilacion.Month,
                              dato_FechaCompilacion.Day, dato_FechaCompilacion.Hour, dato_FechaCompilacion.Minute)


            '' Asignación de la versión.
            _VersionDosCifras = String.Format("Versión: {0}.{1}", objectoVersion.Major, objectoVersion.Minor)
            _VersionCuatroCifras = String.Format("Versión: {0}.{1}.{2}.{3}", objectoVersion.Major, objectoVersion.Minor, objectoVersion.Build, objectoVersion.MinorRevision)

            '' localizar si tiene, el atributo con la fecha de compilación.
            If [Attribute].IsDefined(mi_assembly, GetType(FechaCompilacionAttribute)) Then
                Dim atributo As [Attribute]

                ' When present, the attribute's date overrides the file date and the label changes
                ' to "Compilada". If it is absent or of another type, the file date is kept.
                atributo = [Attribute].GetCustomAttribute(mi_assembly, GetType(FechaCompilacionAttribute))
                If atributo IsNot Nothing Then      '' caso ideal.
                    'Extraemos la información del atributo
                    If TypeOf atributo Is FechaCompilacionAttribute Then
                        ' Extraer y remplazar la fecha de compilación.
                        dato_FechaCompilacion = CType(atributo, FechaCompilacionAttribute).FechaDeCompilacion
                        ' The year is padded to four digits and the other parts to two, so month 3
                        ' prints as "03". Seconds are dropped.
                        _FechaCompilacion = String.Format("Compilada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", dato_FechaCompilacion.Year, dato_FechaCompilacion.Month, dato_FechaCompilacion.Day, dato_FechaCompilacion.Hour, dato_FechaCompilacion.Minute)
                    Else
                        '' caso impropio, esto no deberia, pero podria ocurrir que no fuese de la clase FechaCompilacionAttribute.
                    End If
                Else
                    '' caso impropio, esto no deberia pasar, por defecto siempre deberia de estar el FechaCompilacionAttribute.
                End If
            End If

        End Sub


        ''' <summary>
        ''' Devuelve una cadena de caracteres formada por la concatenación de todos los campos
        ''' </summary>
        ''' <value>cadena de caracteres formada por la concatenación de todos los campos</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property GetNombreVersionFechaCompilacion() As String
            Get
                ' The parts are joined with " - ", for example "Title - Versión: 1.2 - Compilada:
                ' ...".
                Return String.Format("{0} - {1} - {2}", Me.TituloVentana, Me.VersionDosCifras, Me.FechaCompilacion)
            End Get
        End Property


        ''' <summary>
        ''' Devuelve una cadena de caracteres formada por la concatenación.
        ''' </summary>
        ''' <value>cadena de caracteres formada por la concatenación.</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property GetVersionFechaCompilacion() As String
            Get
                Return String.Format("{0} - {1}", Me.VersionDosCifras, Me.FechaCompilacion)
            End Get
        End Property

        Public ReadOnly Property TituloVentana() As String
            Get
                Return _TituloVentana
            End Get
        End Property


        Public ReadOnly Property NombreEnsamblado() As String
            Get
                Return _NombreEnsamblado
            End Get
        End Property


        Public ReadOnly Property VersionDosCifras() As String
            Get
                Return _VersionDosCifras
            End Get
        End Property

        Public ReadOnly Property VersionCuatroCifras() As String
            Get
                Return _VersionCuatroCifras
            End Get
        End Property

        Public ReadOnly Property FechaCompilacion() As String
            Get
                Return _FechaCompilacion
            End Get
        End Property

        Private _disposedValue As Boolean = False        ' Para detectar llamadas redundantes.

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The first call marks the instance disposed and clears these strings, so the matching
            ' properties return Nothing afterwards. Later calls do nothing.
            If Not Me._disposedValue Then
                Me._disposedValue = True
                _FechaCompilacion = Nothing
                _NombreEnsamblado = Nothing
                _TituloVentana = Nothing
                _VersionDosCifras = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Esta variable, es para usar fuera de clase,
        ''' y es necesaria cuándo es accedida desde una clase que herede de esta.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return _disposedValue
            End Get
        End Property


#Region " IDisposable Support "
        ' Visual Basic agrega este código para implementar correctamente el modelo Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class

End Namespace
