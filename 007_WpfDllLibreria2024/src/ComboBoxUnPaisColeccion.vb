Imports System.Windows.Controls

Public Class ComboBoxUnPaisColeccion
    Inherits ComboBox

#Region "Constructores"


    Public Sub New()
        MyBase.New()
        ' cargo la coleccion
        ZCargaColeccionMinima()
        ' selecciono el primero !!
        Me.SelectedIndex = 0

        ' A fixed-width font keeps space-padded item text lined up in columns.
        Me.FontFamily = New System.Windows.Media.FontFamily("Courier New")
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Selecciona el pais por defecto
    ''' (si lo hubiera por negocio... ) en nuestro caso el primero.
    ''' </summary>
    ''' <remarks>El pais por defecto es un concepto de negocio, Nunca debe ir
    ''' en el codigo el 'numero' correspondiente a ese pais en el codigo, ya que
    ''' su significado entronca con el negocio, con cada negocio </remarks>
    Friend Sub ZPaisPorDefecto()
        ' The default is whatever item the collection loads first, so changing the load order
        ' changes the default.
        Me.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Esta SUB se invoca en el contructor de esta clase, para generar los objetos
    ''' que se mostraran en la coleccion del combo.
    ''' </summary>
    Friend Sub ZCargaColeccionMinima()
        Dim mColeccion_paises As UnPaisColeccion

        ' Clearing first makes a reload replace the list instead of appending to it. It also
        ' drops the selection, which this method does not restore.
        Me.Items.Clear()
        mColeccion_paises = New UnPaisColeccion()
        mColeccion_paises.ZCargaColeccionMinima()

        For Each item In mColeccion_paises
            Me.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Same as the minimal load but with the full list; callers must reselect afterwards.
    ''' </summary>
    Friend Sub ZCargaColeccionTodaLa()
        Dim mColeccion_paises As UnPaisColeccion

        Me.Items.Clear()
        mColeccion_paises = New UnPaisColeccion()
        mColeccion_paises.ZCargaColeccionTodaLa()

        For Each item In mColeccion_paises
            Me.Items.Add(item)
        Next
    End Sub
#End Region


End Class
