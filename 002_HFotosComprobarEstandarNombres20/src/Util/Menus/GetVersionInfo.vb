' Builds display strings that describe the running program: its title, assembly name, version in
' two-part and four-part form, and a date labelled as install or compile time. Both constructors
' hand off to one private routine that fills all five properties once. The two composite
' properties then only join those stored strings. Dispose blanks most of the strings, so read the
' composites before disposing.
Imports System.IO
Imports Dll_Infraestructura2024.Util


Namespace Util.Menus
<Serializable()>
Public Class GetVersionInfo
    Implements IDisposable

    Public ReadOnly Property TituloVentana As String = String.Empty 'Vacio ==> Es El Menu Principal
    Public ReadOnly Property NombreEnsamblado As String = String.Empty
    Public ReadOnly Property VersionDosCifras As String = String.Empty
    Public ReadOnly Property VersionCuatroCifras As String = String.Empty
    Public ReadOnly Property FechaCompilacion As String = String.Empty

    Public Sub New()
        CalculosNew(String.Empty)
    End Sub

    Public Sub New(tituloVentana As String)
        CalculosNew(tituloVentana)
    End Sub

    ''' <summary>
    ''' The title falls back to the entry assembly's file name when the given title is null, empty
    ''' or whitespace. For example, an entry file Program.exe makes both NombreEnsamblado and
    ''' TituloVentana "Program".
    ''' </summary>
    Private Sub CalculosNew(tituloVentana As String)

        Dim ensambladoActual As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly
        Dim infoEnsamblado As FileInfo = New FileInfo(ensambladoActual.Location)

        _NombreEnsamblado = System.IO.Path.GetFileNameWithoutExtension(infoEnsamblado.Name)

        ' The version comes from the assembly that contains this class, while the name and the
        ' date come from the entry assembly, so they describe different files when this class sits
        ' in a library.
        Dim versionEnsamblado As Version = Reflection.Assembly.GetExecutingAssembly().GetName().Version
        If String.IsNullOrWhiteSpace(tituloVentana) Then
            _TituloVentana = Me.NombreEnsamblado
        Else
            _TituloVentana = tituloVentana
        End If

        ' The date starts as the current time and is replaced by the entry file's creation time
        ' when that file exists. Hour 9, minute 7, month 3, day 5 pad to "/03/05 T 09:07 ", which
        ' ends with a space.
        Dim xFecha As Date = Date.Now
        If System.IO.File.Exists(infoEnsamblado.FullName) = True Then
            ' Creation time is read as local time, the same as the fallback above.
            xFecha = System.IO.File.GetCreationTime(infoEnsamblado.FullName)
        End If
        _FechaCompilacion = String.Format("Instalada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", xFecha.Year, xFecha.Month, xFecha.Day, xFecha.Hour, xFecha.Minute)

        'Mostrar En La Ventana La Fecha de Compilacion del Menu Principal
        If Attribute.IsDefined(ensambladoActual, GetType(Dll_Infraestructura2024.Util.Atributos.FechaCompilacionAttribute)) Then
            ' When the entry assembly carries the compile-date attribute, its parsed date
            ' overrides the install date and the label becomes "Compilada:".
            Dim unAtributo As Attribute = Attribute.GetCustomAttribute(ensambladoActual, GetType(Dll_Infraestructura2024.Util.Atributos.FechaCompilacionAttribute))
            If unAtributo IsNot Nothing And TypeOf unAtributo Is Dll_Infraestructura2024.Util.Atributos.FechaCompilacionAttribute Then
                Dim atr As Dll_Infraestructura2024.Util.Atributos.FechaCompilacionAttribute = TryCast(unAtributo, Dll_Infraestructura2024.Util.Atributos.FechaCompilacionAttribute)
                xFecha = atr.FechaDeCompilacion
                _FechaCompilacion = String.Format("Compilada: {0:0000}/{1:00}/{2:00} T {3:00}:{4:00} ", xFecha.Year, xFecha.Month, xFecha.Day, xFecha.Hour, xFecha.Minute)
            End If
        End If

        _VersionDosCifras = String.Format("Versión: {0}.{1}", versionEnsamblado.Major, versionEnsamblado.Minor)
        _VersionCuatroCifras = String.Format("Versión: {0}.{1}.{2}.{3}", versionEnsamblado.Major, versionEnsamblado.Minor, versionEnsamblado.Build, versionEnsamblado.MinorRevision)
    End Sub

    Public ReadOnly Property GetNombreVersionFechaCompilacion As String
        Get
            Return $"{Me.TituloVentana} - {VersionDosCifras} - {Me.FechaCompilacion}"
        End Get
    End Property

    Public ReadOnly Property GetVersionFechaCompilacion As String
        Get
            Return $"{VersionDosCifras} - {Me.FechaCompilacion}"
        End Get
    End Property

#Region "IDisposable Support"
    Private _disposedValue As Boolean ' Para detectar llamadas redundantes

    ' Visual Basic agrega este código para implementar correctamente el patrón descartable.
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag is set first, so a repeated Dispose does nothing. VersionCuatroCifras is kept,
        ' while the other four strings become Nothing and appear as empty pieces in the
        ' composites.
        If Not Me._disposedValue Then
            Me._disposedValue = True

            If disposing Then
            End If

            _FechaCompilacion = Nothing
            _NombreEnsamblado = Nothing
            _TituloVentana = Nothing
            _VersionDosCifras = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Ponga el código de limpieza en el método Dispose(disposing As Boolean).
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
