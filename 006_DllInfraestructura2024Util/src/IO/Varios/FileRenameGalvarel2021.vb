' Renames one file on disk and records the outcome as a validation result. Both names are kept as
' private clones of NombreDeFichero2020 and are reached only through the cloning properties.
' ExecuteTrabajo runs ProcesoCambioNombre, which rejects empty or identical names and then retries
' the rename for about ten seconds while the file is locked. After that it falls back once to
' copying through FileCopyGalvarel2021, which leaves the original in place. Any other failure is
' wrapped in FileRenameException. CanExecute checks only that both names are non-empty, and raises
' CanExecuteChanged whenever that answer flips.
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.NomFic

Namespace IO.Varios
    ''' <summary>
    ''' Ejemplo Fichero GALVAREL
    ''' Cambiar nombre
    ''' </summary>
    ''' <remarks>El método y propiedades que tenga que ser atómicas tendrán que llevar un lock(object) {}</remarks>
    <Obsolete("Usar  Util.NomFic.FileRename2024Galvarel")>
    Public Class FileRenameGalvarel2021
        Inherits ImplementacionValidationResult
        Implements ICommandSencilla

#Region "Variables internas Propiedades"
        ''' <summary>
        ''' Never Nothing once the object is constructed, because the property setter replaces
        ''' Nothing with a fresh empty name.
        ''' </summary>
        Private campoNombreFicheroOriginal As NombreDeFichero2020

        Private campoNuevoNombreDeFichero As NombreDeFichero2020

#End Region

#Region "Metodos Compartidos"
        ''' <summary>
        ''' Runs first in every public constructor, so the fields hold empty names and the result is
        ''' valid before any argument is applied.
        ''' </summary>
        Protected Sub New()
            MyBase.New()

            NombreFicheroOriginal = NombreDeFichero2020.CreateNew

            NuevoNombreDeFichero = NombreDeFichero2020.CreateNew

            SetResultadoValidacion = ValidationResult.ValidResult

        End Sub

        ''' <summary>
        ''' Gives an instance with two empty names, on which CanExecute returns False until both
        ''' names are set.
        ''' </summary>
        Public Shared Function CreateNew() As FileRenameGalvarel2021
            Return New FileRenameGalvarel2021()
        End Function
        Public Shared Function Create(paramNombreFicheroOriginal As NombreDeFichero2020, paramNuevoNombreDeFichero As NombreDeFichero2020) As FileRenameGalvarel2021
            Return New FileRenameGalvarel2021(paramNombreFicheroOriginal, paramNuevoNombreDeFichero)
        End Function

#End Region

#Region "Constructores"

        ''' <summary>
        ''' The arguments are cloned, so later changes made by the caller to its own objects do not
        ''' reach this instance.
        ''' </summary>
        Public Sub New(paramNombreFicheroOriginal As NombreDeFichero2020, paramNuevoNombreDeFichero As NombreDeFichero2020)
            Me.New()

            NombreFicheroOriginal = paramNombreFicheroOriginal.Clone
            NuevoNombreDeFichero = paramNuevoNombreDeFichero.Clone

        End Sub

        Public Sub New(paramNombreFicheroOriginalString As String, paramNuevoNombreDeFicheroString As String)
            Me.New()
            NombreFicheroOriginal = New NombreDeFichero2020(paramNombreFicheroOriginalString)
            NuevoNombreDeFichero = New NombreDeFichero2020(paramNuevoNombreDeFicheroString)
        End Sub

        Public Sub New(paramNombreFicheroOriginalFileInfo As System.IO.FileInfo, paramNuevoNombreDeFicheroFileInfo As System.IO.FileInfo)
            Me.New()

            NombreFicheroOriginal = New NombreDeFichero2020(paramNombreFicheroOriginalFileInfo)
            NuevoNombreDeFichero = New NombreDeFichero2020(paramNuevoNombreDeFicheroFileInfo)
        End Sub

#Region "Propiedades publicas"
        ''' <remarks>
        ''' Ejemplo de Objeto mutable con ( observar que se utiliza clone) para los gett y setts
        ''' </remarks>
        Public Property NombreFicheroOriginal() As NombreDeFichero2020
            Get
                ' Returns a copy, so a caller that edits the returned object cannot change the
                ' name this instance will rename.
                Return Me.campoNombreFicheroOriginal.Clone()
            End Get
            Set(value As NombreDeFichero2020)

                ' Nothing becomes an empty name instead of a null field, which keeps IsEmpty and
                ' Clone callable everywhere else in the class.
                If value Is Nothing Then
                    campoNombreFicheroOriginal = NombreDeFichero2020.CreateNew
                Else
                    ' When the value equals the stored name, the stored object is kept and no
                    ' clone is made.
                    If Not NombreDeFichero2020.Equals(campoNombreFicheroOriginal, value) Then
                        campoNombreFicheroOriginal = value.Clone()
                    End If
                End If
            End Set
        End Property

        ''' <remarks>
        ''' Ejemplo de Objeto mutable con ( observar que se utiliza clone) para los gett y setts
        ''' </remarks>
        Public Property NuevoNombreDeFichero() As NombreDeFichero2020
            Get
                ' Same copy-on-read rule as NombreFicheroOriginal.
                Return Me.campoNuevoNombreDeFichero.Clone()
            End Get
            Set(value As NombreDeFichero2020)

                If value Is Nothing Then
                    campoNuevoNombreDeFichero = NombreDeFichero2020.CreateNew
                Else
                    If Not NombreDeFichero2020.Equals(campoNuevoNombreDeFichero, value) Then
                        campoNuevoNombreDeFichero = value.Clone()
                    End If
                End If
            End Set
        End Property
#End Region

#End Region

#Region "Metodos públicos"

#Region "FileRename"
        ''' <summary>
        ''' Sets the result through SetResultadoValidacion on success and while lock retries run.
        ''' Every argument problem or non-lock failure leaves by throwing FileRenameException
        ''' instead.
        ''' </summary>
        Private Sub ProcesoCambioNombre()
            'Fijamos la validación a inicial por si se ha ejecutado con anterioridad

            SetResultadoValidacion = New ValidationResult(True, Nothing)
            Dim auxMensaje As String

            Dim auxAccion As String = "Rename"

            ' Despite its name, True here means the loop is finished. It becomes False only after
            ' a lock-type IOException, when another attempt is wanted.
            Dim auxExistenProblemasFicheTemporal As Boolean
            Dim auxLimiteReintentos As DateTime
            Dim auxSegundaVez As Boolean = False

            ' Checked before the new name, so when both names are empty the message refers to the
            ' original.
            If NombreFicheroOriginal Is Nothing OrElse NombreFicheroOriginal.IsEmpty Then
                Dim auxMensajeException As String

                Using sw As New System.IO.StringWriter()
                    sw.WriteLine("ArgumentException")
                    sw.WriteLine("Cadena con el nombre de fichero ORIGINAL con valor Null Empty o WhiteSpace")
                    sw.Flush()
                    auxMensajeException = sw.ToString()
                End Using

                Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, auxMensajeException, Nothing)
            End If

            If NuevoNombreDeFichero Is Nothing OrElse NuevoNombreDeFichero.IsEmpty Then
                Dim auxMensajeException As String

                Using sw As New System.IO.StringWriter()
                    sw.WriteLine("ArgumentException")
                    sw.WriteLine("Cadena con el nombre de fichero NUEVO con valor Null Empty o WhiteSpace")
                    sw.Flush()
                    auxMensajeException = sw.ToString()
                End Using

                Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, auxMensajeException, Nothing)
            End If

            ' Two equal names are rejected before any disk access, so the call never reaches
            ' RenameFile.
            If NombreDeFichero2020.Equals(NombreFicheroOriginal, NuevoNombreDeFichero) Then
                Dim auxMensajeException As String

                Using sw As New System.IO.StringWriter()
                    sw.WriteLine("ArgumentException")
                    sw.WriteLine("Los nombres de ficheros viejo y nuevo son IGUALES")
                    sw.Flush()
                    auxMensajeException = sw.ToString()
                End Using

                Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, auxMensajeException, Nothing)

            End If

            'Variables auxiliares utilizando lo antes utilizado
            auxLimiteReintentos = DateTime.Now
            ' The retry window is ten seconds from this point. With a 500 ms pause per failed
            ' attempt, a file that stays locked gets roughly twenty rename attempts before the
            ' copy fallback.
            auxLimiteReintentos = auxLimiteReintentos.AddSeconds(10)

            Do
                Try

                    ' This is reset on every pass, so a successful rename after earlier failures
                    ' ends the loop.
                    auxExistenProblemasFicheTemporal = True

                    ' Only the file name part of the new name is passed, so the file keeps the
                    ' directory of the original whatever directory the new name holds.
                    Microsoft.VisualBasic.FileIO.FileSystem.RenameFile(NombreFicheroOriginal.FullName, NuevoNombreDeFichero.Name)

                    ' The success message carries the original's full path and the new bare name.
                    auxMensaje = ImplementacionValidationResult.ComponerMensajeParaErrorContent(True, auxAccion, NombreFicheroOriginal.NombreFicheroFileInfo.FullName, "", String.Format(" OK. Nombre cambiado por [{0}] ", NuevoNombreDeFichero.Name))
                    SetResultadoValidacion = New ValidationResult(True, auxMensaje)

                Catch ex As ArgumentNullException
                    Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                Catch ex As ArgumentException
                    Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                Catch ex As System.IO.FileNotFoundException
                    Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                Catch ex As System.IO.PathTooLongException
                    Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                Catch ex As System.IO.IOException

                    ' Each lock failure overwrites the result with a message flagged as valid. If
                    ' a later attempt succeeds, that message is replaced by the success message.
                    Dim auxMensajeIOException As String = ImplementacionValidationResult.ComponerMensajeParaErrorContent(False, auxAccion, NombreFicheroOriginal.NombreFicheroFileInfo.FullName, "IOException", String.Format("{0} - {1}", "Este error se debe a bloqueos por ficheros ocupados. Volver a intentarlo", ex.Message))
                    SetResultadoValidacion = New ValidationResult(True, auxMensajeIOException)

                    auxExistenProblemasFicheTemporal = False

                    ' Se sale    
                    If Not (DateTime.Compare(auxLimiteReintentos, DateTime.Now) > 0) Then

                        ' Reached only once the ten-second window has passed.
                        If auxSegundaVez Then
                            Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                        End If

                        auxSegundaVez = True

                        ' MantenerViejoCopiarConNuevoNombre copies to the new name and keeps the
                        ' original, so after this path both files exist under the two names.
                        Using objetoAUX2 = New FileCopyGalvarel2021(NombreFicheroOriginal, NuevoNombreDeFichero, FileCopyGalvarel2021.AccionesSiExisteFicheroDestinoE.MantenerViejoCopiarConNuevoNombre)

                            objetoAUX2.ExecuteTrabajo()

                            ' A successful copy ends the loop as a success. A failed copy throws,
                            ' carrying the copy object's names and the last IOException.
                            If objetoAUX2.IsValid Then
                                auxExistenProblemasFicheTemporal = True

                                auxMensaje = ImplementacionValidationResult.ComponerMensajeParaErrorContent(True, auxAccion, objetoAUX2.NombreFicheroOriginal.NombreFicheroFileInfo.FullName, "", String.Format(" OK. Nombre COPIADO por [{0}] ", objetoAUX2.NombreFicheroDestino.Name))
                                SetResultadoValidacion = New ValidationResult(True, auxMensaje)
                                ' te quedas con los dos
                            Else
                                Throw New FileRenameException(objetoAUX2.NombreFicheroOriginal, objetoAUX2.NombreFicheroDestino, Nothing, ex)
                            End If
                        End Using

                    End If

                Catch ex As NotSupportedException
                    Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                Catch ex As System.Security.SecurityException
                    Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                Catch ex As UnauthorizedAccessException
                    Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                Catch ex As Exception
                    Throw New FileRenameException(NombreFicheroOriginal, NuevoNombreDeFichero, Nothing, ex)
                End Try

                ' Once the window has closed and the copy fallback has been tried, the loop ends
                ' after this pass whatever happened, so the copy fallback is tried at most once.
                If auxSegundaVez AndAlso Not (DateTime.Compare(auxLimiteReintentos, DateTime.Now) > 0) Then
                    auxExistenProblemasFicheTemporal = True
                End If

                If Not auxExistenProblemasFicheTemporal Then
                    Threading.Thread.Sleep(500)
                End If

            Loop Until auxExistenProblemasFicheTemporal

        End Sub

#End Region

#End Region


#Region "Interface ICommandSencilla"

        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Esta función devuelve True cuando TODO ESTA OK para llamar a execute 
        ''' Devuelve False en cualquier otro caso.
        ''' </summary>
        ''' <returns>False en cualuier caso que No se pueda llamar a Execute 
        ''' Devuelve LO PRIMERO QUE SE PONGA NI DIEZ 
        ''' </returns>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim retorno As Boolean

            ' The names are never Nothing here, because of the setters. Only emptiness is checked,
            ' so existence, equality and locks can still make ExecuteTrabajo throw.
            If NombreFicheroOriginal.IsEmpty OrElse NuevoNombreDeFichero.IsEmpty Then
                retorno = False
            Else
                retorno = True
            End If


            ' The stored value starts at True, so the first call made with an empty name raises
            ' CanExecuteChanged.
            If Not Object.Equals(campoCanExecuteAnterior, retorno) Then
                campoCanExecuteAnterior = retorno

                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return retorno
        End Function

        ''' <summary>
        ''' CanExecute is not consulted here. Empty or equal names surface as a FileRenameException
        ''' from ProcesoCambioNombre.
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            ProcesoCambioNombre()
        End Sub

#End Region

#Region "Interface Dispose"

        ''' <summary>
        ''' Exceptions are not caught by this class's Dispose, and the base class always receives
        ''' True.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            'Con esto nos curamos en salud cuando nos llamen varias veces
            If Not Me.IsDisposed Then

                If paramQuienMeLLama Then
                    'Libera recursos administrados cuando nos llaman explicitamente Dispose()

                    'sobra con poner ObjetoInterno = null ya se encarga Microsoft de liberar los recursos administrados
                    If NombreFicheroOriginal IsNot Nothing Then
                        ' The assignment goes through the setter, so the field ends up holding a
                        ' fresh empty name, not Nothing.
                        NombreFicheroOriginal = Nothing
                    End If
                    If NuevoNombreDeFichero IsNot Nothing Then
                        NuevoNombreDeFichero = Nothing
                    End If

                End If

                ' Llamada al Dispose de mi clase padre
                MyBase.Dispose(True)

            End If

        End Sub
#End Region


    End Class

End Namespace
