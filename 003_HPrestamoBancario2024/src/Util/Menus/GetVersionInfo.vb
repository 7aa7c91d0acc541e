Imports System.Reflection
Imports System.Security
Imports System.Security.Permissions
Imports System.IO

Namespace Util.Menus

''' <summary>
''' Reads the entry assembly name, the version and a date once, in the constructor. The properties
''' do not change afterwards, except on Dispose.
''' </summary>
<Serializable()> _
Public Class GetVersionInfo
    Implements IDisposable



#Region "  Properties "

    ''' <summary>
    ''' Título que aparecerá en la Ventana ¿Acerca de ...?
    ''' </summary>
    Public ReadOnly Property TituloVentana As String = String.Empty

    ''' <summary>
    ''' Nombre del Ensamblado/Aplicacón (exe/dll)
    ''' </summary>
    Public ReadOnly Property NombreEnsamblado As String = String.Empty

    ''' <summary>
    ''' Versión de dos cifras: Version: 3.0
    ''' </summary>
    Public ReadOnly Property VersionDosCifras As String = String.Empty

    ''' <summary>
    ''' Versión de Cuatro Cifras Version: 3.0.2.1
    ''' </summary>
    Public ReadOnly Property VersionCuatroCifras As String = String.Empty

    ''' <summary>
    ''' Fecha de la ultima Compilacion o (Instalada)
    ''' </summary>
    Public ReadOnly Property FechaCompilacion As String = String.Empty

#End Region

#Region "  Constructor sin Parametros "

    ''' <summary>
    ''' An empty title makes the window title the assembly file name.
    ''' </summary>
    Public Sub New()
        Me.CalculosNew(String.Empty)
    End Sub

#End Region

#Region "  Constructor con Parametros "

    Public Sub New(tituloVentana As String)
        Me.CalculosNew(tituloVentana)
    End Sub

#End Region

#Region "  Método de calculos "

    Private Sub CalculosNew(tituloVentana As String)
        Dim ensamblado As [Assembly]
        ensamblado = [Assembly].GetEntryAssembly()
        ' Este es el que utilizo para sacar la fecha de creación del ensamblado
        Dim rutaEnsamblado As String = ensamblado.Location
        ' Location is empty when the assembly was not loaded from a file. The display name is used
        ' instead, the file check then fails, and the date falls back to now.
        If String.IsNullOrEmpty(rutaEnsamblado) Then
            rutaEnsamblado = ensamblado.FullName
        End If
        Dim fi As New FileInfo(rutaEnsamblado)
        Me._NombreEnsamblado = Path.GetFileNameWithoutExtension(fi.Name)
        ' Obtengo la versión que pone en Propiedades
        Dim ver As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        ' Saco el nombre del ensamblado. 
        If String.IsNullOrWhiteSpace(tituloVentana) Then
            ' A title of only whitespace counts as empty too.
            Me._TituloVentana = Me.NombreEnsamblado
        Else
            Me._TituloVentana = tituloVentana
        End If

        ' Variable para controlar el el nombre final de la fecha.
        Dim fechaEnsamblado As Date = System.DateTime.Now
        ' The creation time is read in local time, the same as the fallback from Now.
        If (File.Exists(fi.FullName)) Then
            fechaEnsamblado = File.GetCreationTime(fi.FullName)
        End If
        ' The format is yyyy/MM/dd T HH:mm, with each part zero padded and a trailing space.
        Me._FechaCompilacion = String.Format("Instalada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", fechaEnsamblado.Year, fechaEnsamblado.Month, fechaEnsamblado.Day, fechaEnsamblado.Hour, fechaEnsamblado.Minute)

        ' En este caso si lo tiene parametrizado y esetado informo de ello y saco esa fecha en lugar
        ' de la creación del ensamblado. 
        If Attribute.IsDefined(ensamblado, GetType(FechaCompilacionAttribute)) Then
            Dim attr As Attribute = Attribute.GetCustomAttribute(ensamblado, GetType(FechaCompilacionAttribute))
            If (attr IsNot Nothing And TypeOf attr Is FechaCompilacionAttribute) Then
                fechaEnsamblado = CType(attr, FechaCompilacionAttribute).FechaDeCompilacion
                Me._FechaCompilacion = String.Format("Compilada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", fechaEnsamblado.Year, fechaEnsamblado.Month, fechaEnsamblado.Day, fechaEnsamblado.Hour, fechaEnsamblado.Minute)
            End If
        End If


        Me._VersionDosCifras = String.Format("Versión: {0}.{1}", ver.Major, ver.Minor)
        Me._VersionCuatroCifras = String.Format("Versión: {0}.{1}.{2}.{3}", ver.Major, ver.Minor, ver.Build, ver.MinorRevision)
    End Sub

    ''' <summary>
    ''' Nombre Versión, Fecha de Compilacion
    ''' </summary>
    Public ReadOnly Property GetNombreVersionFechaCompilacion As String
        Get
            ' Uses the two-figure version, for example "Título - Versión: 3.0 - Compilada: ...".
            Return String.Format("{0} - {1} - {2}", Me.TituloVentana, Me.VersionDosCifras, Me.FechaCompilacion)
        End Get
    End Property

    ''' <summary>
    ''' Información (Versión - Fecha compilación)
    ''' </summary>
    Public ReadOnly Property GetVersionFechaCompilacion As String
        Get
            Return String.Format("{0} - {1}", Me.VersionDosCifras, Me.FechaCompilacion)
        End Get
    End Property

#End Region

#Region " Codigo Interface para el diseño del Método Dispose() "


    Private _disposedValue As Boolean

    ''' <summary> Esta implementado de forma correcta/general el método Dispose() </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me._disposedValue
        End Get
    End Property

    ''' <summary>
    ''' Es desechable esta clase/objeto
    ''' </summary>
    ''' <param name="disposing">Estamos liberando recursos</param>
    Protected Overridable Sub Dispose(disposing As Boolean)

        ' Limpio mis recurso(s) limpos 
        If Not Me._disposedValue Then

            ' The flag is set first, so a second Dispose does nothing. The cleared properties read
            ' Nothing afterwards.
            Me._disposedValue = True

            Me._FechaCompilacion = Nothing
            Me._NombreEnsamblado = Nothing
            Me._TituloVentana = Nothing
            Me._VersionDosCifras = Nothing

        End If
    End Sub

    ''' <summary>Dispose(Liberandoalguna cosa)</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambiar este código. Coloque el código de limpieza en el
        ' método Dispose(Booleano)
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
