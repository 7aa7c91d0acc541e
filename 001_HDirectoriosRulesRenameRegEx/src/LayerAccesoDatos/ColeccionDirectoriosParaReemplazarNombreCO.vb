Option Explicit On

Imports H_DirectoriosRulesRenameRegEx.LayerAccesoDatos
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.IO

Namespace LayerAccesoDatos

    ''' <summary>
    ''' Colección de directorios a los que se va a reemplazar el nombre
    ''' </summary>
    Public Class ColeccionDirectoriosParaReemplazarNombreCO : Inherits ObservableCollection(Of UnItemColeccionDirectorios)
        Implements IDisposable


#Region "Constructor"

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New()

            ' El resultado de la validacion un estado inicial 
            ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")

        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As ColeccionDirectoriosParaReemplazarNombreCO

            Return New ColeccionDirectoriosParaReemplazarNombreCO

        End Function

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="paramColeccion"></param>
        ''' <returns></returns>
        Public Shared Function Create(paramColeccion As ColeccionDirectoriosParaReemplazarNombreCO) As ColeccionDirectoriosParaReemplazarNombreCO

            Return New ColeccionDirectoriosParaReemplazarNombreCO(paramColeccion)

        End Function

        ''' <summary>
        ''' Constructor a partir de una coleccion
        ''' </summary>
        ''' <param name="paramColeccion"></param>
        Public Sub New(paramColeccion As ColeccionDirectoriosParaReemplazarNombreCO)
            ' Chaining to New() sets the initial invalid validation result. Items go in through
            ' Add as the same objects, so a change to an item shows in both collections.
            Me.New()

            Me.Clear()
            If paramColeccion IsNot Nothing AndAlso paramColeccion.Count <> 0 Then
                For Each UnItem As UnItemColeccionDirectorios In paramColeccion
                    Me.Add(UnItem)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="paramColeccion"></param>
        ''' <returns></returns>
        Public Shared Function Create(paramColeccion As ColeccionDirectoriosOriginalesCO) As ColeccionDirectoriosParaReemplazarNombreCO

            Return New ColeccionDirectoriosParaReemplazarNombreCO(paramColeccion)

        End Function

        ''' <summary>
        ''' Constructor a partir de una OBSERVABLECOLLECTION de Directorios originales
        ''' </summary>
        ''' <param name="paramColeccion"></param>
        Public Sub New(paramColeccion As ColeccionDirectoriosOriginalesCO)
            Me.New()

            Me.Clear()
            If paramColeccion IsNot Nothing AndAlso paramColeccion.Count <> 0 Then
                ' A ColeccionDirectoriosOriginalesCO argument picks this overload over the
                ' ObservableCollection one, and both build items the same way.
                For Each UnDir As System.IO.DirectoryInfo In paramColeccion
                    Dim UnItemLoader As New UnItemColeccionDirectorios

                    UnItemLoader.DirectorioViejoDI = UnDir
                    Me.Add(UnItemLoader)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="paramColeccion"></param>
        ''' <returns></returns>
        Public Shared Function Create(paramColeccion As System.Collections.ObjectModel.ObservableCollection(Of System.IO.DirectoryInfo)) As ColeccionDirectoriosParaReemplazarNombreCO

            Return New ColeccionDirectoriosParaReemplazarNombreCO(paramColeccion)

        End Function

        ''' <summary>
        ''' Constructor desde una Observable collection DE DIRECTORIOS ORIGINALES
        ''' No cargo los archivos ya que se cargan en time execution cuando se selecciona uno
        ''' </summary>
        ''' <param name="paramColeccion"></param>
        Public Sub New(paramColeccion As System.Collections.ObjectModel.ObservableCollection(Of System.IO.DirectoryInfo))
            ' Each item goes through Add, so same-path entries collapse. Sources A, B, a (same
            ' path as A, other case) give two items, with the one built from a sitting where A's
            ' was.
            Me.New()

            Me.Clear()
            If paramColeccion IsNot Nothing AndAlso paramColeccion.Count <> 0 Then
                For Each UnDir As System.IO.DirectoryInfo In paramColeccion
                    Dim UnItemLoader As New UnItemColeccionDirectorios

                    UnItemLoader.DirectorioViejoDI = UnDir
                    Me.Add(UnItemLoader)
                Next
            End If

        End Sub

#End Region

#Region "Metodos para el manejo de la colecion de items"

        ''' <summary>
        ''' Agrega un elemento a la coleccion (llama al OVERWRITE de UPDATE ITEM)
        ''' </summary>
        ''' <param name="paramRenameItem"></param>
        Public Overloads Sub Add(paramRenameItem As UnItemColeccionDirectorios)
            ' This hides the base Add only for calls typed as this class. Code holding an IList or
            ' Collection(Of UnItemColeccionDirectorios) reference reaches the base Add and skips
            ' the path check. Through here, an item whose DirectorioViejoDI is Nothing or has an
            ' empty FullName is dropped silently.
            Me.UpdateDirectorio(paramRenameItem)
        End Sub

        ''' <summary>
        ''' Actualiza o agrega a la coleccion el DirectorioViejoDI a partir de UN OBJETO ^DIRECTORIO
        ''' </summary>
        ''' <param name="paramItemDirectorioNuevo"></param>
        Public Overloads Sub UpdateDirectorio(paramItemDirectorioNuevo As UnItemColeccionDirectorios)

            Dim EncontrePath As Boolean
            Dim UnDirectorioViejoDI As DirectoryInfo

            ' A Nothing item throws NullReferenceException here rather than being ignored.
            If paramItemDirectorioNuevo.DirectorioViejoDI IsNot Nothing AndAlso paramItemDirectorioNuevo.DirectorioViejoDI.FullName.Length <> 0 Then

                Dim UnDirectorioNuevoDI As DirectoryInfo = paramItemDirectorioNuevo.DirectorioViejoDI

                ' i starts at -1 and is incremented before the comparison, so after Exit For it is
                ' the index of the matching item.
                Dim i As Integer = -1
                For Each itemDelObs As UnItemColeccionDirectorios In Me
                    i += 1
                    UnDirectorioViejoDI = itemDelObs.DirectorioViejoDI

                    ' Paths match ignoring case through ToUpper in the current culture, so
                    ' "C:\Fotos\Viaje" and "c:\fotos\VIAJE" count as one folder. Every item
                    ' already held must have a DirectorioViejoDI, or this line throws.
                    If String.Equals(UnDirectorioNuevoDI.FullName.ToUpper, UnDirectorioViejoDI.FullName.ToUpper) Then
                        EncontrePath = True
                        Exit For
                    End If
                Next

                If EncontrePath Then
                    '------------------------------------------------------------------------------
                    ' Si el path del directorio ya existe ==> lo directorioViejo el ya existente con el NUEVO 
                    '------------------------------------------------------------------------------
                    MyBase.SetItem(i, paramItemDirectorioNuevo)

                Else

                    ' Hago un Add
                    MyBase.Add(paramItemDirectorioNuevo)
                End If

            End If


        End Sub

        ''' <summary>
        ''' Borra un item del obs de acuerdo al Index
        ''' </summary>
        ''' <param name="paramItemParaBorrar"></param>
        ''' <returns></returns>
        Public Overloads Function Remove(paramItemParaBorrar As UnItemColeccionDirectorios) As Boolean
            Dim resultado As Boolean = False

            ' Returns False, with no change notification, when the item is not present.
            If Me.Contains(paramItemParaBorrar) Then
                resultado = MyBase.Remove(paramItemParaBorrar)
            End If

            Return resultado
        End Function


#End Region

#Region "Validacion      -------------------------"

        ''' <summary>
        ''' Conserva el resultado de la ultima validacion
        ''' </summary>
        Private _ResultadoValidacion As ValidationResult
        Public Property ResultadoValidacion() As ValidationResult
            Get
                Return _ResultadoValidacion
            End Get
            Set(ByVal Value As ValidationResult)
                _ResultadoValidacion = Value
            End Set
        End Property

        ''' <summary>
        ''' Valida el resultado
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Validate() As ValidationResult

            '------------------------------------------------------------------------------
            ' Voy a validar el objeto completo
            '------------------------------------------------------------------------------
            ResultadoValidacion = New ValidationResult(True, Nothing)

            ' A new rule is created and disposed on every call. Its result replaces the stored one
            ' and is also returned.
            Using ReglasDeValidacion = ColeccionObsevableDirectoriosParaCambioDeNombreValidationRule.CreateNew
                ResultadoValidacion = ReglasDeValidacion.Validate(Me, Globalization.CultureInfo.CurrentCulture)
            End Using

            Return ResultadoValidacion

        End Function

        ''' <summary>
        ''' This is False until Validate runs, because the constructor stores an invalid result.
        ''' After Dispose, ResultadoValidacion is Nothing and reading this throws
        ''' NullReferenceException.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Me.ResultadoValidacion.IsValid
            End Get
        End Property

#End Region

#Region "Structured Exception Handling (SEH), Cleanup Code, and Disposable Objects "

        ' To detect redundant calls to Dispose()
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ' This method is called by the Public Sub Dispose.
        ''' <summary>
        ''' Dispose de los recursos utilizados en esta clase
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Indica si es llamado desde public Dispose de la clase</param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            '------------------------------------------------------------------------------
            ' Si el Objeto ya ha sido liberado entonces no lo libero nuevamente
            '------------------------------------------------------------------------------
            If Not Me.campoDisposedValue Then

                '------------------------------------------------------------------------------
                ' Si el Objeto esta siendo llamado desde Public Dispose() 
                ' si paramQuienMeLLama = TRUE
                '------------------------------------------------------------------------------
                If paramQuienMeLLama Then

                    ' The flag is set first so a repeat call does nothing, and Dispose(False)
                    ' leaves items and result untouched. Clear raises a Reset notification for
                    ' bound views.
                    Me.campoDisposedValue = True

                    ' Libero los recursos del objeto RESULT
                    If ResultadoValidacion IsNot Nothing Then
                        ResultadoValidacion = Nothing
                    End If

                    'Saco todos los datos
                    Me.Clear()

                End If

            End If

        End Sub

        ''' <summary>
        ''' Libera los recursos usados por esta clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose

            ' Call the Protected Sub Dispose with True. This forces a call from Public Dispose()
            ' Do not change this code. Put cleanup code in Protected Sub Dispose(ByVal disposing As Boolean) Above
            Dispose(True)

            ' Disposed already called; no need for finalizer to call. Suppress finalization of this object
            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class

End Namespace
