Option Explicit On
Option Infer Off
Option Strict On

Imports System
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.Interfaces


Namespace NomFic


    ''' <summary>
    ''' Permite generar un FileInfo tomando como base un nombre y una extension.
    ''' ADEMÁS, permite generar una subruta haciendo referencia a la versión.
    ''' </summary>
    Public Class NombreFicheroGeneradorGalvarel2021
        Inherits NombreDeFichero2020
        Implements ICommandSencilla

        ''' <summary>
        ''' Campo con el nombre sin extension del nuevo fichero (o la clase). 
        ''' No incluye la ruta.
        ''' Leido en el constructor.
        ''' </summary>
        Private campoSoloNuevoNombreFichero As String
        Private campoSoloNuevaExtension As String

        ''' <summary>
        ''' Defaults to True, so the path includes the version subfolder unless the caller turns it
        ''' off.
        ''' </summary>
        Public Property IncluirEnLaRutaLaVersion As Boolean = True


        ''' <summary>
        ''' Sets placeholder values so that an instance from CreateNew passes CanExecute and yields
        ''' a usable path.
        ''' </summary>
        Protected Sub New ' Used by ~Create~
            Me.campoSoloNuevoNombreFichero = "NombreProvisional"
            Me.campoSoloNuevaExtension = ".logLandavel"
        End Sub

        Public Shared Function CreateNew() As NombreFicheroGeneradorGalvarel2021
            ' NO hay nada que hacer
            Return New NombreFicheroGeneradorGalvarel2021
        End Function

        ''' <summary>
        ''' Values are stored as given. A missing dot is added and blank values are rejected only
        ''' when ExecuteTrabajo runs.
        ''' </summary>
        Public Shared Function Create(ByVal paramNuevoNombreFichero As String,
                                      ByVal paramNuevaExtension As String) As NombreFicheroGeneradorGalvarel2021
            Dim nuevaInstancia As New NombreFicheroGeneradorGalvarel2021
            nuevaInstancia.campoSoloNuevoNombreFichero = paramNuevoNombreFichero
            nuevaInstancia.campoSoloNuevaExtension = paramNuevaExtension
            Return nuevaInstancia
        End Function


        Public Sub New(paramNuevoNombreFichero As String,
                       paramNuevaExtension As String)
            Me.campoSoloNuevoNombreFichero = paramNuevoNombreFichero
            Me.campoSoloNuevaExtension = paramNuevaExtension
        End Sub

        Public Sub New(paramNuevoNombreFichero As String,
                       paramNuevaExtension As String,
                       paramIncluirEnLaRutaLaVersion As Boolean)
            Me.campoSoloNuevoNombreFichero = paramNuevoNombreFichero
            Me.campoSoloNuevaExtension = paramNuevaExtension
            Me.IncluirEnLaRutaLaVersion = paramIncluirEnLaRutaLaVersion
        End Sub


        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged


        ''' <summary>
        ''' Starts True, so the first call raises CanExecuteChanged only if the result is False.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' CanExecuteChanged is raised only from here and only when the result differs from the
        ''' previous call. Subscribers are notified only when someone calls this method.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim resultado As Boolean
            If String.IsNullOrWhiteSpace(Me.campoSoloNuevoNombreFichero) OrElse
           String.IsNullOrWhiteSpace(Me.campoSoloNuevaExtension) Then
                resultado = False
            Else
                resultado = True
            End If

            ' Si el canExecute actual es ¿-distinto-? al canExecute anterior:
            ' lanzamos el evento (que estará suscrito por el metodo CanExecuteChanged)
            If Not Object.Equals(Me.campoCanExecuteAnterior, resultado) Then
                Me.campoCanExecuteAnterior = resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return resultado
        End Function

        ''' <summary>
        ''' Throws ArgumentException when the name or extension is blank, so call CanExecute first.
        ''' This replaces NombreFicheroFileInfo.
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            Me.NombreFicheroFileInfo =
                GenerarNombreFichero(Me.campoSoloNuevoNombreFichero,
                                     Me.campoSoloNuevaExtension,
                                     Me.IncluirEnLaRutaLaVersion)
        End Sub

        ''' <summary>
        ''' Genera un nombre de fichero usando los datos del Assembly que está en ejecución.
        ''' </summary>
        ''' <param name="paramNuevoNombreParaElFichero">Indica el nombre del fichero (sin su extension).
        ''' Este parametro no debe contener una ruta.
        ''' TAMBIEN podria contener el nombre de la clase (sin su extension).</param>
        ''' <param name="paramExtension">Es una extension, p.ej: ".LogLandavel". OJO, si no hay '.', el Control lo añade.</param>
        ''' <param name="paramIncluirEnLaRutaLaVersion">Si es TRUE, se genera una ruta con las partes ~Major~Minor~Build~Provate
        ''' de la versión, por ejemplo: "1_0_0_0/"</param>
        ''' <returns>Un objeto ~FileInfo~, que se puede usar para "Crear" o borrar ficheros, así como
        ''' para informar de la ruta completa o el nombre completo del fichero.</returns>
        Private Shared Function GenerarNombreFichero(ByVal paramNuevoNombreParaElFichero As String,
                                   ByVal paramExtension As String,
                                   ByVal paramIncluirEnLaRutaLaVersion As Boolean) As FileInfo

            If String.IsNullOrWhiteSpace(paramNuevoNombreParaElFichero) Then
                Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "paramNuevoNombreParaElFichero")
            End If

            If String.IsNullOrWhiteSpace(paramExtension) Then
                Throw New ArgumentException("Falta la extension (con su punto)", "paramExtension")
            End If

            ' "log" becomes ".log". A value that already starts with a dot is kept as is.
            If paramExtension.StartsWith("."c) = False Then
                paramExtension = "." & paramExtension
            End If

            ' This is the assembly that contains this class, so the path is built beside this
            ' library's file.
            Dim assemblyEnEjecucion As Assembly = Assembly.GetExecutingAssembly

            ' Datos del Assembly que está en ejecución:
            Dim fileInfoDelAss As New FileInfo(assemblyEnEjecucion.Location)
            Dim versionInfoDelAss As FileVersionInfo = FileVersionInfo.GetVersionInfo(assemblyEnEjecucion.Location)

            ' A name with a dot loses its last extension, and any directory part, so "Clase.vb"
            ' becomes "Clase".
            If paramNuevoNombreParaElFichero.IndexOf("."c) <> -1 Then
                paramNuevoNombreParaElFichero = Path.GetFileNameWithoutExtension(paramNuevoNombreParaElFichero)
            End If

            ' Claculo del nombre base y extension solicitados:
            Dim nombreBase As String = paramNuevoNombreParaElFichero & paramExtension
            ' Añadimos la ruta del Assembly el propio nombre:
            Dim nombreCompletoDelFichero As String = fileInfoDelAss.DirectoryName
            ' Files always go under a "DatosPrograma" subfolder of the assembly's folder.
            nombreCompletoDelFichero = Path.Combine(nombreCompletoDelFichero, "DatosPrograma")
            If paramIncluirEnLaRutaLaVersion Then
                ' Incluimos una subruta con la version del Assembly
                Dim subRutaDeLaVersion As String =
              String.Format(CultureInfo.CurrentCulture,
                            "{0}_{1}_{2}_{3}",
                            versionInfoDelAss.FileMajorPart,
                            versionInfoDelAss.FileMinorPart,
                            versionInfoDelAss.FileBuildPart,
                            versionInfoDelAss.FilePrivatePart)
                nombreCompletoDelFichero = Path.Combine(nombreCompletoDelFichero, subRutaDeLaVersion)
            End If
            ' Makes sure the folder part ends in a separator before the file name is appended.
            If nombreCompletoDelFichero.Substring(startIndex:=nombreCompletoDelFichero.Length - 1, length:=1) <> Path.DirectorySeparatorChar Then
                nombreCompletoDelFichero += Path.DirectorySeparatorChar
            End If
            ' Y el nombre concreto:
            nombreCompletoDelFichero = Path.Combine(nombreCompletoDelFichero, nombreBase)

            ' Example result: "<assembly folder>\DatosPrograma\1_2_3_4\Traza.log". Building the
            ' FileInfo does not create the file or the folders.
            Return New FileInfo(nombreCompletoDelFichero)
        End Function


        ''' <summary>
        ''' After disposal the name and extension are Nothing, so CanExecute returns False and
        ''' ExecuteTrabajo throws.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.IsDisposed Then
                If paramQuienMeLLama Then
                    ' Liberar recursos gestionados
                End If

                ' Liberar recursos no gestionados:
                Me.campoSoloNuevoNombreFichero = Nothing
                Me.campoSoloNuevaExtension = Nothing
                Me.IncluirEnLaRutaLaVersion = False

                MyBase.Dispose(True)
            End If
        End Sub

    End Class

End Namespace
