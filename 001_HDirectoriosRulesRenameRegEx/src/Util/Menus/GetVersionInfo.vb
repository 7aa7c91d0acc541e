' Collects display data about the running program once, in the constructor, and exposes it as
' read-only strings for window titles and menus. Both constructors go through one private routine.
' That routine reads the entry assembly's file name and file creation time, an optional
' compile-date attribute on that assembly, and the version of the assembly that holds this class.
' The two composite properties join those strings with " - " separators. After Dispose the cleared
' fields make their properties return Nothing.
Imports System.IO
Imports System.Reflection

Namespace Util.Menus
    <Serializable>
    Public Class GetVersionInfo
        Implements IDisposable

        ' Campos privados
        Private _TituloVentana As String = String.Empty
        ''' <summary>
        ''' File name of the entry assembly without its extension; it is also the fallback window
        ''' title.
        ''' </summary>
        Private _NombreEnsamblado As String = String.Empty
        Private _VersionDosCifras As String = String.Empty
        Private _VersionCuatroCifras As String = String.Empty
        ''' <summary>
        ''' Starts with "Instalada:" when built from the file time, or with "Compilada:" when taken
        ''' from the compile-date attribute.
        ''' </summary>
        Private _FechaCompilacion As String = String.Empty
        ' Dispose
        Private _disposedValue As Boolean

#Region "Properties"
        Public ReadOnly Property TituloVentana As String
            Get
                Return _TituloVentana
            End Get
        End Property

        Public ReadOnly Property NombreEnsamblado As String
            Get
                Return _NombreEnsamblado
            End Get
        End Property

        Public ReadOnly Property VersionDosCifras As String
            Get
                Return _VersionDosCifras
            End Get
        End Property

        Public ReadOnly Property VersionCuatroCifras As String
            Get
                Return _VersionCuatroCifras
            End Get
        End Property

        Public ReadOnly Property FechaCompilacion As String
            Get
                Return _FechaCompilacion
            End Get
        End Property
#End Region

#Region "Constructor"
        Public Sub New()
            Me.CalculosNew(String.Empty)
        End Sub

        ''' <summary>
        ''' A blank or whitespace title falls back to the assembly name, so New() and New("  ") give
        ''' the same result.
        ''' </summary>
        Public Sub New(ByVal tituloVentana As String)
            Me.CalculosNew(tituloVentana)
        End Sub

        Private Sub CalculosNew(ByVal tituloVentana As String)

            Dim EnsambladoActual As Assembly
            ' GetEntryAssembly is the program's startup assembly, not necessarily the one holding
            ' this class; its Location supplies both the name and the date below.
            EnsambladoActual = System.Reflection.Assembly.GetEntryAssembly
            Dim FileAssemblyInfo As System.IO.FileInfo
            FileAssemblyInfo = New FileInfo(EnsambladoActual.Location)
            Me._NombreEnsamblado = Path.GetFileNameWithoutExtension(FileAssemblyInfo.Name)
            ' The version comes from the assembly containing this class, which can differ from the
            ' entry assembly used above when this code lives in a library.
            Dim Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version

            If String.IsNullOrWhiteSpace(tituloVentana) = True Then
                Me._TituloVentana = Me.NombreEnsamblado
            Else
                Me._TituloVentana = tituloVentana
            End If

            Dim DateLastCompile As DateTime

            ' DateTime.Now is the last fallback, kept only if the file check below fails.
            DateLastCompile = DateTime.Now

            ' When the file exists, its creation time replaces the fallback. That time is local,
            ' the same as the fallback.
            If File.Exists(FileAssemblyInfo.FullName) = True Then
                DateLastCompile = File.GetCreationTime(FileAssemblyInfo.FullName)
            End If

            ' Every field is zero-padded and a trailing space is kept, so an hour of 9 and a
            ' minute of 7 print as "T 09:07 ".
            Me._FechaCompilacion = $"Instalada: {DateLastCompile.Year:0000}/{DateLastCompile.Month:00}/{DateLastCompile.Day:00} T {DateLastCompile.Hour:00}:{DateLastCompile.Minute:00} "

            ' When the entry assembly carries the compile-date attribute, its date overrides the
            ' file time and the prefix changes to Compilada; otherwise the Instalada text stays.
            If Attribute.IsDefined(EnsambladoActual, GetType(H_DirectoriosRulesRenameRegEx.FechaCompilacionAttribute)) Then
                Dim childAtt As Attribute = Attribute.GetCustomAttribute(EnsambladoActual, GetType(H_DirectoriosRulesRenameRegEx.FechaCompilacionAttribute))
                If childAtt IsNot Nothing And TypeOf childAtt Is H_DirectoriosRulesRenameRegEx.FechaCompilacionAttribute Then
                    Dim myChild = CType(childAtt, H_DirectoriosRulesRenameRegEx.FechaCompilacionAttribute)
                    DateLastCompile = myChild.FechaDeCompilacion
                    Me._FechaCompilacion = $"Compilada: {DateLastCompile.Year:0000}/{DateLastCompile.Month:00}/{DateLastCompile.Day:00} T {DateLastCompile.Hour:00}:{DateLastCompile.Minute:00} "
                End If
            End If

            Me._VersionDosCifras = $"Versión: {Version.Major}.{Version.Minor}"
            Me._VersionCuatroCifras = $"Versión: {Version.Major}.{Version.Minor}.{Version.Build}.{Version.MinorRevision}"
        End Sub
#End Region

#Region "PropsGet"
        Public ReadOnly Property GetNombreVersionFechaCompilacion As String
            Get
                ' Title, two-part version and date joined by " - "; the date's trailing space
                ' stays at the end of the result.
                Return $"{Me.TituloVentana} - {Me.VersionDosCifras} - {Me.FechaCompilacion}"
            End Get
        End Property

        Public ReadOnly Property GetVersionFechaCompilacion As String
            Get
                Return $"{Me.VersionDosCifras} - {Me.FechaCompilacion}"
            End Get
        End Property

        '--------

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me._disposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Runs once because the flag guards later calls; the disposing argument is not
            ' consulted, so the fields are cleared the same way on every path.
            If Not Me._disposedValue Then
                Me._disposedValue = True
                Me._FechaCompilacion = Nothing
                Me._NombreEnsamblado = Nothing
                Me._TituloVentana = Nothing
                Me._VersionDosCifras = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método 'Dispose(disposing As Boolean)'
            Me.Dispose(disposing:=True)
            ' Skips finalization of this object, since all cleanup has already run.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
