Option Explicit On
Imports System.IO
Imports System.Globalization
Imports System.Reflection

Namespace LayerAccesoDatos

    ''' <summary>
    ''' Colección de directorios originales
    ''' </summary>
    Public Class ColeccionDirectoriosOriginalesCO : Inherits ObjectModel.ObservableCollection(Of DirectoryInfo) : Implements IDisposable

        ' To detect redundant calls to Dispose()
        Private campoDisposedValue As Boolean

#Region "Constructor"

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Protected Sub New()

        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As ColeccionDirectoriosOriginalesCO

            Return New ColeccionDirectoriosOriginalesCO

        End Function


        ''' <summary>
        ''' Constructor a partir de una OBSERVABLECOLLECTION
        ''' </summary>
        ''' <param name="paramColeccion"></param>
        ''' <returns></returns>
        Public Shared Function Create(paramColeccion As System.Collections.ObjectModel.ObservableCollection(Of System.IO.DirectoryInfo)) As ColeccionDirectoriosOriginalesCO

            Return New ColeccionDirectoriosOriginalesCO(paramColeccion)

        End Function

        ''' <summary>
        ''' Constructor desde una Observable collection
        ''' </summary>
        ''' <param name="paramColeccion"></param>
        Public Sub New(paramColeccion As System.Collections.ObjectModel.ObservableCollection(Of DirectoryInfo))
            ' Items are added by reference with no path check, so a folder listed twice in the
            ' source stays twice here. A Nothing or empty source gives an empty collection.
            Me.New()

            Me.Clear()
            If paramColeccion IsNot Nothing AndAlso paramColeccion.Count <> 0 Then
                For Each UnDir As DirectoryInfo In paramColeccion
                    Me.Add(UnDir)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function Empty() As ColeccionDirectoriosOriginalesCO

            ' Each call returns a new instance, so a caller can fill it without affecting any
            ' other empty collection.
            Return CreateNew()

        End Function

        ''' <summary>
        ''' Informa si esta vacio
        ''' </summary>
        ''' <returns></returns>
        Public Function IsEmpty() As Boolean

            Dim resultado As Boolean

            If Me.Count = 0 Then
                resultado = True
            Else
                resultado = False
            End If

            Return resultado

        End Function

#End Region

#Region "Metodos"

        ''' <summary>
        ''' Text report: a header, one full path per line in collection order, then the count.
        ''' </summary>
        Friend Function ToInforme() As String

            Dim informe As String

            Using writer As New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                ' DeclaringType is the class that declares ToInforme, so the header always reads
                ' ColeccionDirectoriosOriginalesCO, even when called on a derived instance.
                writer.WriteLine("Clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)

                writer.WriteLine("Datos de esta clase")

                For Each directorioitem As DirectoryInfo In Me
                    writer.WriteLine(directorioitem.FullName)
                Next

                ' With three folders listed this line reads " - Directorios Listados : [3]", with
                ' the count formatted in the current culture.
                writer.WriteLine(" - Directorios Listados : [{0}]", Me.Count)

                writer.Flush()
                informe = writer.ToString
            End Using

            Return informe

        End Function

#End Region

#Region "Structured Exception Handling (SEH), Cleanup Code, and Disposable Objects "

        ''' <summary>
        ''' Stays True once Dispose has run.
        ''' </summary>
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

                    ' The flag is set before clearing so a second Dispose call does nothing, and
                    ' Dispose(False) never clears. Clear raises a Reset CollectionChanged, so
                    ' bound views empty too.
                    Me.campoDisposedValue = True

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
