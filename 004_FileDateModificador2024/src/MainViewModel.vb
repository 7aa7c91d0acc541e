Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Interfaces

''' <summary>
''' Modelo de la vista Uc_FileDateModified: el fichero o directorio, la fecha y hora,
''' y qué fechas ([creación], [última modificación], [último acceso]) se cambian.
''' Para un directorio se cambian también las de todos los directorios y ficheros que contiene, a cualquier profundidad.
''' </summary>
Public Class MainViewModel
    Inherits ImplementacionINotifyPropertyChanged

#Region "Campos"
    Private campoZNombreElemento As String = String.Empty
    Private campoZEsDirectorio As Boolean = False
    Private campoZFechaHora As Date = Date.Now
    Private campoZTextoFechaHora As String = campoZFechaHora.ToString(CultureInfo.CurrentCulture)
    Private campoZCambiarFechaCreacion As Boolean = False
    Private campoZCambiarFechaUltimaModificacion As Boolean = False
    Private campoZCambiarFechaUltimoAcceso As Boolean = False
    Private campoZInforme As String = String.Empty
    Private campoZEsValido As Boolean = False
#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Ruta completa del fichero o directorio.
    ''' </summary>
    Public Property ZNombreElemento As String
        Get
            Return campoZNombreElemento
        End Get
        Set(value As String)
            campoZNombreElemento = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' True: el elemento es un directorio; False: es un fichero.
    ''' </summary>
    Public Property ZEsDirectorio As Boolean
        Get
            Return campoZEsDirectorio
        End Get
        Set(value As Boolean)
            campoZEsDirectorio = value
            OnPropertyChanged()
            OnPropertyChanged(NameOf(ZEsFichero))
        End Set
    End Property

    Public Property ZEsFichero As Boolean
        Get
            Return Not campoZEsDirectorio
        End Get
        Set(value As Boolean)
            ZEsDirectorio = Not value
        End Set
    End Property

    ''' <summary>
    ''' Fecha y hora que se ponen.
    ''' </summary>
    Public Property ZFechaHora As Date
        Get
            Return campoZFechaHora
        End Get
        Set(value As Date)
            campoZFechaHora = value
            campoZTextoFechaHora = value.ToString(CultureInfo.CurrentCulture)
            OnPropertyChanged()
            OnPropertyChanged(NameOf(ZTextoFechaHora))
        End Set
    End Property

    ''' <summary>
    ''' Texto de la caja de la fecha y hora, tal como se escribe; Actualizar lo lee con la cultura actual.
    ''' </summary>
    Public Property ZTextoFechaHora As String
        Get
            Return campoZTextoFechaHora
        End Get
        Set(value As String)
            campoZTextoFechaHora = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ZCambiarFechaCreacion As Boolean
        Get
            Return campoZCambiarFechaCreacion
        End Get
        Set(value As Boolean)
            campoZCambiarFechaCreacion = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ZCambiarFechaUltimaModificacion As Boolean
        Get
            Return campoZCambiarFechaUltimaModificacion
        End Get
        Set(value As Boolean)
            campoZCambiarFechaUltimaModificacion = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ZCambiarFechaUltimoAcceso As Boolean
        Get
            Return campoZCambiarFechaUltimoAcceso
        End Get
        Set(value As Boolean)
            campoZCambiarFechaUltimoAcceso = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Texto del informe: lo que se ha cambiado, o lo que ha fallado.
    ''' </summary>
    Public ReadOnly Property ZInforme As String
        Get
            Return campoZInforme
        End Get
    End Property

    ''' <summary>
    ''' Resultado del último Actualizar (Nothing si no se ha hecho ninguno): IsValid y el texto del informe en ErrorContent.
    ''' </summary>
    Public ReadOnly Property ResultadoValidacion As ValidationResult
        Get
            If String.IsNullOrEmpty(campoZInforme) Then
                Return Nothing
            End If
            Return New ValidationResult(campoZEsValido, campoZInforme)
        End Get
    End Property

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Limpia todos los campos.
    ''' </summary>
    Public Sub Reset()
        ZNombreElemento = String.Empty
        ZEsDirectorio = False
        ZFechaHora = Date.Now
        ZCambiarFechaCreacion = False
        ZCambiarFechaUltimaModificacion = False
        ZCambiarFechaUltimoAcceso = False
        PonerInforme(False, String.Empty)
    End Sub

    ''' <summary>
    ''' Pone la fecha y hora actuales.
    ''' </summary>
    Public Sub Ahora()
        ZFechaHora = Date.Now
    End Sub

    ''' <summary>
    ''' Cambia las fechas marcadas del fichero, o del directorio y de todo lo que contiene.
    ''' </summary>
    ''' <returns>True si se han cambiado las fechas.</returns>
    Public Function Actualizar() As Boolean
        Dim ruta As String = campoZNombreElemento

        If String.IsNullOrWhiteSpace(ruta) Then
            PonerInforme(False, "No se ha indicado ningún fichero o directorio.")
            Return False
        End If

        If campoZEsDirectorio AndAlso Not Directory.Exists(ruta) Then
            PonerInforme(False, $"No existe el directorio [{ruta}].")
            Return False
        End If

        If Not campoZEsDirectorio AndAlso Not File.Exists(ruta) Then
            PonerInforme(False, $"No existe el fichero [{ruta}].")
            Return False
        End If

        If Not (campoZCambiarFechaCreacion OrElse campoZCambiarFechaUltimaModificacion OrElse campoZCambiarFechaUltimoAcceso) Then
            PonerInforme(False, "No se ha marcado ninguna fecha para cambiar.")
            Return False
        End If

        Dim fechaHora As Date
        If Not Date.TryParse(campoZTextoFechaHora, CultureInfo.CurrentCulture, DateTimeStyles.None, fechaHora) Then
            PonerInforme(False, $"La fecha y hora [{campoZTextoFechaHora}] no es una fecha válida.")
            Return False
        End If
        ZFechaHora = fechaHora

        Try
            Dim cuantosFicheros As Integer = 0
            Dim cuantosDirectorios As Integer = 0

            If campoZEsDirectorio Then
                ' Everything the folder holds is listed before any date is set; the folder itself goes last.
                For Each elemento As String In Directory.GetFileSystemEntries(ruta, "*", SearchOption.AllDirectories)
                    If Directory.Exists(elemento) Then
                        CambiarFechasDirectorio(elemento)
                        cuantosDirectorios += 1
                    Else
                        CambiarFechasFichero(elemento)
                        cuantosFicheros += 1
                    End If
                Next
                CambiarFechasDirectorio(ruta)
                cuantosDirectorios += 1
            Else
                CambiarFechasFichero(ruta)
                cuantosFicheros += 1
            End If

            Using informe As New StringWriter()
                informe.WriteLine("Fechas cambiadas a [{0}]: {1}", campoZFechaHora.ToString("F"), TextoFechasMarcadas())
                informe.WriteLine("Elemento: [{0}]", ruta)
                informe.WriteLine("Directorios cambiados: {0}", cuantosDirectorios)
                informe.WriteLine("Ficheros cambiados: {0}", cuantosFicheros)
                PonerInforme(True, informe.ToString())
            End Using
            Return True

        Catch ex As Exception
            PonerInforme(False, $"Error al cambiar las fechas de [{ruta}]: {ex.Message}")
            Return False
        End Try
    End Function

    Private Sub CambiarFechasFichero(paramRuta As String)
        If campoZCambiarFechaCreacion Then File.SetCreationTime(paramRuta, campoZFechaHora)
        If campoZCambiarFechaUltimaModificacion Then File.SetLastWriteTime(paramRuta, campoZFechaHora)
        If campoZCambiarFechaUltimoAcceso Then File.SetLastAccessTime(paramRuta, campoZFechaHora)
    End Sub

    Private Sub CambiarFechasDirectorio(paramRuta As String)
        If campoZCambiarFechaCreacion Then Directory.SetCreationTime(paramRuta, campoZFechaHora)
        If campoZCambiarFechaUltimaModificacion Then Directory.SetLastWriteTime(paramRuta, campoZFechaHora)
        If campoZCambiarFechaUltimoAcceso Then Directory.SetLastAccessTime(paramRuta, campoZFechaHora)
    End Sub

    Private Function TextoFechasMarcadas() As String
        Dim fechas As New List(Of String)
        If campoZCambiarFechaCreacion Then fechas.Add("creación")
        If campoZCambiarFechaUltimaModificacion Then fechas.Add("última modificación")
        If campoZCambiarFechaUltimoAcceso Then fechas.Add("último acceso")
        Return String.Join(", ", fechas)
    End Function

    Private Sub PonerInforme(paramEsValido As Boolean, paramTexto As String)
        campoZEsValido = paramEsValido
        campoZInforme = paramTexto
        OnPropertyChanged(NameOf(ZInforme))
        OnPropertyChanged(NameOf(ResultadoValidacion))
    End Sub

#End Region

End Class
