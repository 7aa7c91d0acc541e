' Moves a file aside into a sibling backup named "<name>_Back<extension>" and then deletes the
' original. The file comes from the public constructor or from NombreDeFicheroLogUsadoFI.
' ExecuteTrabajo calls CanExecute, which runs Validate, so every run first checks the file with
' UnFicheroFileInfoValidationRule. A failed check is logged, passed to WpfLanzarNotepad and thrown
' as ArgumentException. A passing one runs HacerCopiaSeguridad, which deletes an old backup,
' copies with FileCopy2024Galvarel, and deletes the original only once the copy has run. Failures
' in those steps are wrapped in LogSencillo2020Exception carrying both names and the copy flag.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.Log
Imports Dll_Infraestructura2024.Util.Lanzar
Imports Dll_Infraestructura2024.Util.NomFic

Namespace IO.Varios
    ''' <summary>
    ''' Dado un nombre de fichero, y enlazada con <see cref="LogSencillo2020"/>, realiza una copia de seguridad del fichero en un fichero Back y borra el original.
    ''' </summary>
    Public Class FileHacerCopiaDeSeguridad2025Galvarel
        Implements IDisposable, ICommandSencilla

#Region "Const"
        ''' <summary>
        ''' Extensión por defecto para los ficheros back up, <value>LandavelLog</value>
        ''' </summary>
        Public Const EXTENSION_POR_DEFECTO As String = "LandavelLog"
#End Region

#Region "Atributos"
        ''' <summary>
        ''' File to back up. HacerCopiaSeguridad reads its Directory, so it must be set through the
        ''' public constructor or the property before a run.
        ''' </summary>
        Private campoNombreDeFicheroLogUsadoFI As FileInfo = Nothing
        ''' <summary>
        ''' Full backup path, filled by HacerCopiaSeguridad. It is empty after the protected
        ''' constructor, unset after the public one, and Nothing after Dispose.
        ''' </summary>
        Private campoNombreCompletoFicheroBackString As String
        ''' <summary>
        ''' Set to False at the start of each HacerCopiaSeguridad run and to True once the copy has
        ''' run. Its value at the moment of a failure goes into each LogSencillo2020Exception.
        ''' </summary>
        Private campoSemaforoCopiaSeguridadRealizada As Boolean = False
#End Region

#Region "Properties"

        ''' <summary>
        ''' Get/Set Fichero original que está trabajando <see cref="LogSencillo2020"/> con este nombre.
        ''' </summary>
        Public Property NombreDeFicheroLogUsadoFI() As FileInfo
            Get
                Return campoNombreDeFicheroLogUsadoFI
            End Get
            Set(ByVal value As FileInfo)
                ' Stores a new FileInfo built from the full path rather than the caller's object.
                ' A Nothing value throws when FullName is read.
                campoNombreDeFicheroLogUsadoFI = New FileInfo(value.FullName)
            End Set
        End Property

        ''' <summary>
        ''' Get Nombre completo del fichero Back que se ha generado como copia de seguridad
        ''' </summary>
        Public ReadOnly Property NombreCompletoFicheroBackString() As String
            Get
                Return campoNombreCompletoFicheroBackString
            End Get
        End Property

#End Region

#Region "Instanciación"
        ''' <summary>
        ''' The result starts invalid with a "not executed" text, so IsValid is False until Validate
        ''' runs.
        ''' </summary>
        Protected Sub New()
            ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")
            campoNombreDeFicheroLogUsadoFI = Nothing
            campoNombreCompletoFicheroBackString = String.Empty
            campoSemaforoCopiaSeguridadRealizada = False
        End Sub

        Public Shared Function CreateNew() As FileHacerCopiaDeSeguridad2025Galvarel
            Return New FileHacerCopiaDeSeguridad2025Galvarel()
        End Function

        ''' <summary>
        ''' Unlike the property setter, this keeps the caller's FileInfo object itself, and it
        ''' leaves the backup name unset.
        ''' </summary>
        Public Sub New(paramValorEntradaNombreFicheroViejoFI As FileInfo)
            ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")
            Me.campoNombreDeFicheroLogUsadoFI = paramValorEntradaNombreFicheroViejoFI
        End Sub
#End Region

#Region "Hacer validación"

        ''' <summary>
        ''' Get y Set del resultado de validación
        ''' </summary>
        Public Property ResultadoValidacion() As ValidationResult

        ''' <summary>
        ''' The rule object is disposed after a single check. Each call replaces
        ''' ResultadoValidacion, so the result reflects the file as it was at the latest call.
        ''' </summary>
        Public Function Validate() As ValidationResult
            Using validador As New UnFicheroFileInfoValidationRule
                Me.ResultadoValidacion = validador.Validate(Me.NombreDeFicheroLogUsadoFI)
            End Using
            Return Me.ResultadoValidacion
        End Function

        Public ReadOnly Property IsValid() As Boolean
            Get
                ' ResultadoValidacion has a public setter and may hold Nothing, which counts as
                ' invalid.
                If Me.ResultadoValidacion Is Nothing Then Return False
                Return Me.ResultadoValidacion.IsValid
            End Get
        End Property
#End Region

#Region "Implementar ICommand"

        Public Event CanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs) Implements ICommandSencilla.CanExecuteChanged

        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Validates on every call, so asking also refreshes ResultadoValidacion. CanExecuteChanged
        ''' fires only when the answer changes from the previous call, whose stored value starts as
        ''' True.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            Dim result As Boolean = True

            'Realizar una validación y ver si es correcta
            Me.Validate()

            result = Me.IsValid


            'Control de cambio del estado para disparar LA FUNCION
            If Not campoCanExecuteAnterior = result Then
                campoCanExecuteAnterior = result
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return result

        End Function

        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            If Me.CanExecute = False Then
                AuxDisparararErrorExecute()
            Else
                HacerCopiaSeguridad()
            End If
        End Sub

        ''' <summary>
        ''' Uses the failed validation's ErrorContent. It logs it through LogAplicacion2020 named
        ''' after the current module, hands it to WpfLanzarNotepad, then throws, so ExecuteTrabajo
        ''' does not return normally for an invalid file.
        ''' </summary>
        Private Sub AuxDisparararErrorExecute()
            Dim texto As String = Me.ResultadoValidacion.ErrorContent.ToString

            Using LogInterno As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                LogInterno.WriteEntryError(texto)
            End Using
            WpfLanzarNotepad.MostarTextoToNotePad(texto)
            Throw New ArgumentException(texto)
        End Sub

#End Region

#Region "Funcional"

        ''' <summary>
        ''' Método que copia el fichero en otro fichero Back y borra el fichero original
        ''' </summary> 
        Protected Overridable Sub HacerCopiaSeguridad()

            ' Reset first, so any exception raised during this run reports False until the copy
            ' has run.
            Me.campoSemaforoCopiaSeguridadRealizada = False

            Dim LaRuta As String
            Dim NombreNuevo As String
            Dim extension As String

            LaRuta = Me.campoNombreDeFicheroLogUsadoFI.Directory.FullName
            ' Example: C:\logs\app.LandavelLog gives C:\logs\app_Back.LandavelLog. A file without
            ' an extension gives "app_Back", because Extension is then empty.
            NombreNuevo = Path.GetFileNameWithoutExtension(Me.campoNombreDeFicheroLogUsadoFI.FullName) & "_Back"
            extension = Me.campoNombreDeFicheroLogUsadoFI.Extension

            Me.campoNombreCompletoFicheroBackString = Path.Combine(LaRuta, NombreNuevo & extension)

            'Hemos generado Un nuevo fichero estudiamos el estado generado

            If File.Exists(Me.campoNombreCompletoFicheroBackString) Then
                'Ya existe lo BORRAMOS

                Try
                    ' A FileDeleteException here is swallowed, so a locked old backup does not
                    ' stop the run and the copy step follows with that file still present.
                    Dim deleteFile2013Galvarel As New FileDeleteGalvarel(Me.campoNombreCompletoFicheroBackString)
                    deleteFile2013Galvarel.ExecuteTrabajo()
                    If deleteFile2013Galvarel.IsValid = False Then
                        ' Thrown inside the Try, so unless it is a FileDeleteException it reaches
                        ' the general handler below and becomes the inner exception of a new
                        ' LogSencillo2020Exception.
                        Throw New LogSencillo2020Exception(New NombreDeFichero2020(Me.NombreDeFicheroLogUsadoFI),
                                                         New NombreDeFichero2020(Me.campoNombreCompletoFicheroBackString),
                                                         Me.campoSemaforoCopiaSeguridadRealizada,
                                                         FileHacerCopiaDeSeguridad2025Galvarel.EXTENSION_POR_DEFECTO,
                                                         Nothing,
                                                         "Ha intentado borrar un fichero que no existe y previamente comprobado. error paranoico. Proceso de borrado del fichero BACK",
                                                         Nothing)
                    End If
                Catch ex As FileDeleteException
                    'No importe, a veces tenemos bloqueado el fichero
                Catch ex2 As Exception
                    Throw New LogSencillo2020Exception(New NombreDeFichero2020(Me.NombreDeFicheroLogUsadoFI),
                                                         New NombreDeFichero2020(Me.campoNombreCompletoFicheroBackString),
                                                         Me.campoSemaforoCopiaSeguridadRealizada,
                                                         FileHacerCopiaDeSeguridad2025Galvarel.EXTENSION_POR_DEFECTO,
                                                         Nothing,
                                                         "Ha ocurrido haciendo una copia de seguridad. Proceso de borrado del fichero BACK",
                                                         ex2)
                End Try

            End If

            ' When the original is missing, the method ends quietly: nothing is copied or deleted,
            ' and the flag stays False.
            If File.Exists(Me.campoNombreDeFicheroLogUsadoFI.FullName) Then

                'Copiamos el fichero en el BACK 
                Try
                    Dim copy2024 = FileCopy2024Galvarel.CreateNew()
                    copy2024.ValorEntradaFicheroViejoFI = New FileInfo(campoNombreDeFicheroLogUsadoFI.FullName)
                    copy2024.ValorEntradaFicheroNuevoFI = New FileInfo(campoNombreCompletoFicheroBackString)
                    ' When the copy does not validate, nothing is copied and no exception is
                    ' raised. The flag stays False, so the original is kept.
                    copy2024.Validate()
                    If copy2024.IsValid Then
                        copy2024.ExecuteTrabajo()
                        ' Reached only after ExecuteTrabajo of the copy returns without throwing.
                        campoSemaforoCopiaSeguridadRealizada = True
                    Else
                        campoSemaforoCopiaSeguridadRealizada = False
                    End If
                Catch ex As FileCopyException
                    Throw New LogSencillo2020Exception(New NombreDeFichero2020(Me.NombreDeFicheroLogUsadoFI),
                                                   New NombreDeFichero2020(Me.campoNombreCompletoFicheroBackString),
                                                   Me.campoSemaforoCopiaSeguridadRealizada,
                                                   FileHacerCopiaDeSeguridad2025Galvarel.EXTENSION_POR_DEFECTO,
                                                   Nothing,
                                                   "Ha ocurrido haciendo una copia de seguridad. Proceso de copiado del fichero viejo en el fichero BACK",
                                                   ex)
                Catch ex2 As Exception
                    Throw New LogSencillo2020Exception(New NombreDeFichero2020(Me.NombreDeFicheroLogUsadoFI),
                                                   New NombreDeFichero2020(Me.campoNombreCompletoFicheroBackString),
                                                   Me.campoSemaforoCopiaSeguridadRealizada,
                                                   FileHacerCopiaDeSeguridad2025Galvarel.EXTENSION_POR_DEFECTO,
                                                   Nothing,
                                                   "Ha ocurrido haciendo una copia de seguridad. Proceso de copiado del fichero viejo en el fichero BACK",
                                                   ex2)
                End Try

                'Ya no lo quiero más
                If Me.campoSemaforoCopiaSeguridadRealizada Then
                    ' The original is deleted only when the flag shows the copy ran, never after a
                    ' copy that failed or was skipped.
                    Try
                        ' Passes the FileInfo, whereas the old-backup delete above passes a path
                        ' string.
                        Dim deleteFile2013Galvarel As New FileDeleteGalvarel(Me.NombreDeFicheroLogUsadoFI)
                        deleteFile2013Galvarel.ExecuteTrabajo()
                    Catch ex As FileDeleteException
                        Throw New LogSencillo2020Exception(New NombreDeFichero2020(Me.NombreDeFicheroLogUsadoFI),
                                                           New NombreDeFichero2020(Me.campoNombreCompletoFicheroBackString),
                                                           Me.campoSemaforoCopiaSeguridadRealizada,
                                                           FileHacerCopiaDeSeguridad2025Galvarel.EXTENSION_POR_DEFECTO,
                                                           Nothing,
                                                           "Ha ocurrido haciendo una copia de seguridad. Proceso de borrado del fichero viejo LOG",
                                                           ex)
                    Catch ex2 As Exception
                        Throw New LogSencillo2020Exception(New NombreDeFichero2020(Me.NombreDeFicheroLogUsadoFI),
                                                           New NombreDeFichero2020(Me.campoNombreCompletoFicheroBackString),
                                                           Me.campoSemaforoCopiaSeguridadRealizada,
                                                           FileHacerCopiaDeSeguridad2025Galvarel.EXTENSION_POR_DEFECTO,
                                                           Nothing,
                                                           "Ha ocurrido haciendo una copia de seguridad. Proceso de borrado del fichero viejo LOG",
                                                           ex2)
                    End Try
                End If

            End If

        End Sub

#End Region

#Region "Implementar IDisposable"
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        ''' <summary>
        ''' Valor lógico que indica la clase ha sido eliminado (liberados sus recursos)
        ''' </summary>
        ''' <remarks>MSDN: 23 de octubre 2020, Último acceso
        ''' https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-implement-a-disposable-class
        ''' </remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The disposed flag is set only in the paramQuienMeLLama branch. A call with False
        ''' therefore leaves IsDisposed False, and a later Dispose() still clears the fields.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then

                    ' libere otros objetos gestionados aquí
                    ' libere sus propios recursos no gestionados aquí
                    ' haga que los campos grandes se conviertan en Null
                    campoDisposedValue = True
                    If Not Me.campoNombreDeFicheroLogUsadoFI Is Nothing Then
                        Me.campoNombreDeFicheroLogUsadoFI = Nothing
                    End If

                    Me.campoNombreCompletoFicheroBackString = Nothing
                    Me.campoSemaforoCopiaSeguridadRealizada = False
                Else
                    'Esta parte se ejecuta Cuando FRACASA EL PROGRAMA PARA LIMPIAR BASURA
                End If
            End If
        End Sub


        ' Visual Basic agrega código correctamente cuando se implementa Dispose(ByVal paramQuienMeLLama As Boolean) en Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class
End Namespace
