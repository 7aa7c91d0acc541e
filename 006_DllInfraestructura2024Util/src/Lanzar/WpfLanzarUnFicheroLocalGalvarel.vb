Option Infer On

Imports System.Windows

Namespace Lanzar
    ''' <summary>
    ''' Clase que permite Lanzar un fichero local
    ''' toma una Ruta relativa, y lo trata para que pueda buscarlo
    ''' en la carpeta de ejecución del programa (ensamblado)
    ''' </summary>
    ''' <remarks> 
    ''' Recupera la ruta al fichero local combinando la carpeta del
    ''' módulo (ensamblado) en ejecución con la ruta relativa.
    ''' Ejemplo:
    ''' \bin\debug\ + Settings => \bin\debug\Settings
    ''' </remarks>
    Public Class WpfLanzarUnFicheroLocalGalvarel

        Implements IDisposable

#Region "Fields"

        ''' <summary>
        ''' This field is Shared, so one cached folder serves every instance. Each new instance
        ''' resets it, and Dispose clears it for all of them.
        ''' </summary>
        Private Shared campoRutaDelEnsamblado As String
        Private campoRutaRelativaDelFicheroLocal As String
        Private campoRutaAbsolutaCalculadaDelFicheroLocal As String

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Lanzar un fichero local
        ''' </summary>
        Protected Sub New()

            ' The starting value is True, so the first CanExecute call with an empty path raises
            ' CanExecuteChanged.
            campoCanExecuteAnterior = True

            ' Resetting the Shared cache forces RutaDelEnsamblado to be worked out again on its
            ' next read.
            campoRutaDelEnsamblado = String.Empty
            campoRutaRelativaDelFicheroLocal = String.Empty
            campoRutaAbsolutaCalculadaDelFicheroLocal = String.Empty

        End Sub

        Public Shared Function CreateNew() As WpfLanzarUnFicheroLocalGalvarel

            Return New WpfLanzarUnFicheroLocalGalvarel()
        End Function

        ''' <summary>
        ''' Create(x) and New(x) leave the instance in the same state. The path passes through the
        ''' property setter's normalisation in both.
        ''' </summary>
        Public Shared Function Create(paramRutaRelativaDelFicheroLocal As String) _
            As WpfLanzarUnFicheroLocalGalvarel

            Dim resultado As WpfLanzarUnFicheroLocalGalvarel = New WpfLanzarUnFicheroLocalGalvarel
            resultado.RutaRelativaDelFicheroLocal = paramRutaRelativaDelFicheroLocal

            Return resultado
        End Function

        Public Sub New(paramRutaRelativaDelFicheroLocal As String)
            Me.New()
            Me.RutaRelativaDelFicheroLocal = paramRutaRelativaDelFicheroLocal
        End Sub

#End Region

#Region "Properties"

        Public Shared ReadOnly Property RutaDelEnsamblado() As String
            Get
                ' The folder is computed lazily and tried again on every read while it is still
                ' empty.
                If String.IsNullOrWhiteSpace(campoRutaDelEnsamblado) Then

                    Try

                        ' This is the file of the module that contains this code, which is not
                        ' necessarily the started executable. For example, C:\App\bin\Lib.dll
                        ' gives C:\App\bin\.
                        Dim rutaDeTrabajo As String = _
                            Reflection.MethodInfo. _
                                     GetCurrentMethod().Module.FullyQualifiedName

                        Dim myPath As String = System.IO.Path.GetDirectoryName(rutaDeTrabajo)

                        ' A trailing separator is always added, so the cached value ends in "\"
                        ' when it is not empty.
                        If Not myPath.EndsWith(System.IO.Path.DirectorySeparatorChar) AndAlso
                           Not myPath.EndsWith(System.IO.Path.AltDirectorySeparatorChar) Then

                            myPath &= System.IO.Path.DirectorySeparatorChar

                        End If

                        campoRutaDelEnsamblado = myPath

                    Catch ex As Exception

                        campoRutaDelEnsamblado = String.Empty

                    End Try

                End If

                Return campoRutaDelEnsamblado

            End Get
        End Property

        Public Property RutaRelativaDelFicheroLocal() As String
            Get
                Return campoRutaRelativaDelFicheroLocal
            End Get
            Set(value As String)

                ' Null or blank input is stored as empty, which makes CanExecute False and
                ' LanzarUnFicheroLocal do nothing.
                If String.IsNullOrWhiteSpace(value) Then
                    campoRutaRelativaDelFicheroLocal = String.Empty
                Else

                    '@El problema: Qué pasa si en vez de parar el parámetro es:
                    '@\Dialogos\imagen.jpg
                    '@Arreglado si empieza por el Path.DirectorySeparatorChar lo eliminamos.

                    If value.StartsWith(System.IO.Path.DirectorySeparatorChar) OrElse
                        value.StartsWith(System.IO.Path.AltDirectorySeparatorChar) Then

                        ' Path.Combine drops the first path when the second one is rooted.
                        ' Removing one leading separator keeps the file under the assembly folder,
                        ' so "\Dialogos\imagen.jpg" becomes "Dialogos\imagen.jpg". Only one
                        ' character is removed.
                        value = value.Remove(0,1)

                    End If

                    ' The comparison uses ToUpper, so a value that differs only in case keeps the
                    ' casing already stored.
                    If Not String.Equals(campoRutaRelativaDelFicheroLocal.ToUpper, value.ToUpper) Then

                        campoRutaRelativaDelFicheroLocal = value

                    End If

                End If
            End Set
        End Property

        ''' <summary>
        ''' This stays empty until LanzarUnFicheroLocal has run with a non-empty relative path.
        ''' </summary>
        Public ReadOnly Property RutaAbsolutaCalculadaDelFicheroLocal() As String
            Get
                Return campoRutaAbsolutaCalculadaDelFicheroLocal
            End Get
        End Property

#End Region

#Region "private Sub LanzarUnFicheroLocal()"

        ''' <summary>
        ''' Lanzar un fichero local 
        ''' </summary>
        Private Sub LanzarUnFicheroLocal()

            If String.IsNullOrWhiteSpace(RutaRelativaDelFicheroLocal) Then
                Exit Sub
            End If

            Dim rutaFicheroLocalOriginal As String = RutaRelativaDelFicheroLocal

            Dim rutaDeTrabajo As String = RutaDelEnsamblado

            Try

                Dim sourceUri = _
                    New Uri(System.IO.Path.Combine(rutaDeTrabajo, rutaFicheroLocalOriginal),
                                           UriKind.RelativeOrAbsolute
                            )

                ' This is stored before the launch, so it is kept even when the command throws.
                campoRutaAbsolutaCalculadaDelFicheroLocal = sourceUri.LocalPath

                Using _comandoLanzarProceso = _
                    New Util.Command.InternetProcessStartUrlCommnad()

                    ' The escaped file URI is passed, so spaces reach the command as %20.
                    Call _comandoLanzarProceso.Execute(sourceUri.AbsoluteUri)

                End Using

            Catch ex As Exception
                ' Throw with no argument rethrows and keeps the original stack trace.
                Throw
            End Try

        End Sub

#End Region

#Region "Comando"

#Region "  Public Event CanExecuteChanged As EventHandler"

        Public Event CanExecuteChanged As EventHandler

#End Region

#Region "Protected Friend Sub OnCanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs)"
        ''' <summary>
        ''' This holds the last value reported by CanExecute. The event is raised only when the
        ''' value changes.
        ''' </summary>
        Dim campoCanExecuteAnterior As Boolean

        Protected Friend Sub OnCanExecuteChanged _
        (ByVal sender As Object, ByVal e As EventArgs)

            RaiseEvent CanExecuteChanged(sender, e)
        End Sub

#End Region

#Region "Public Sub OnCanExecuteChanged()"

        Protected Friend Sub OnCanExecuteChanged()

            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End Sub

#End Region

#Region "Public Function CanExecute()  As Boolean"

        Public Function CanExecute _
        () As Boolean

            Dim lFlagResultadoCanExecute As Boolean = True

            If String.IsNullOrWhiteSpace(RutaRelativaDelFicheroLocal) Then
                lFlagResultadoCanExecute = False
            End If

            If Not Object.Equals(campoCanExecuteAnterior,
                                 lFlagResultadoCanExecute
                                ) Then
                campoCanExecuteAnterior = lFlagResultadoCanExecute
                ' The stored value is updated before the event, so a handler that calls CanExecute
                ' again does not raise it a second time.
                OnCanExecuteChanged()
            End If

            Return lFlagResultadoCanExecute

        End Function
#End Region

#Region "Public Sub ExecuteOperacion()"

        Public Sub ExecuteOperacion()

            Try

                Call LanzarUnFicheroLocal()

            Catch ex As Exception

                Throw

            End Try

        End Sub

#End Region


#End Region

#Region "IDisposable"

#Region "State"

        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

#End Region
#Region "Methods"

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            ' The disposed flag is set only when called with True, and a second call does nothing.
            If Not campoDisposedValue Then
                If paramQuienMeLLama Then
                    '** 1 Liberar TODOS los objetos "managed"  

                    campoDisposedValue = True

                    ' Clearing a Shared field affects every instance. Because Nothing counts as
                    ' blank, the next read computes it again.
                    campoRutaDelEnsamblado = Nothing

                    campoRutaRelativaDelFicheroLocal = Nothing

                    campoRutaAbsolutaCalculadaDelFicheroLocal = Nothing
                    '** 2 Liberar TODOS los objetos "Non-Managed"

                Else
                    ' paramQuienMeLLama == false
                    ' significa que este Dispose ha sido llamado por el 
                    ' runtime del Finalizer, y no se debe referenciar 
                    ' otros objetos, solo se deben liberar los recursos 
                    ' no manejador

                    'OJO: {campoDisposedValue} será TRUE y no se podrá saber
                    ' si se ha llamado al DesTructor y si el Objeto 
                    ' Se ha destruido por el DesTructor.

                End If


            End If

        End Sub

#End Region

#Region "Public Sub Dispose() Implements IDisposable.Dispose"

        ''' + Code to dispose the managed resources of the class
        Public Sub Dispose() _
        Implements IDisposable.Dispose


            Dispose(True)

            GC.SuppressFinalize(Me)

        End Sub

#End Region

#End Region

    End Class

End Namespace
