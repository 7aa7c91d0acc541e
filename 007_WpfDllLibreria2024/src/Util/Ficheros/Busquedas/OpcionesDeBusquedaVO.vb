' Holds the switches and size bounds that decide which directories and files a search accepts, as
' a mutable value object. New instances start from the defaults in Reset. Values move between
' instances through the copy constructor, Create, FromClone/FromVO and ToClone/ToVO, which copy
' all twelve properties one by one. EstablecerValoresComoFalse and Dispose both set every flag to
' False and both sizes to zero, which is the only state IsEmpty reports as empty. ToInforme
' renders the current values as a labelled text report.
Option Explicit On
Option Infer On
Option Strict On

Imports System.IO
Imports System.Globalization

Namespace Util.Ficheros.Busquedas

    Public Class OpcionesDeBusquedaVO
        Implements IDisposable

        Public Property PermitirBusquedasRecursivasEnSubdirectorios As Boolean
        Public Property PermitirDirectoriosRaizDeUnidades As Boolean
        Public Property PermitirDirectoriosVacios As Boolean
        Public Property PermitirDirectoriosReadOnly As Boolean
        Public Property PermitirDirectoriosOcultos As Boolean
        Public Property PermitirDirectoriosQueNoExistenEnDisco As Boolean

        Public Property PermitirFicherosVacios As Boolean
        Public Property PermitirFicherosReadOnly As Boolean
        Public Property PermitirFicherosOcultos As Boolean
        Public Property PermitirFicherosQueNoExistenEnDisco As Boolean

        ''' <summary>
        ''' Both bounds are 0 after Reset, EstablecerValoresComoFalse and Dispose, and nothing in
        ''' this class checks that TamañoMinimo is not above TamañoMaximo.
        ''' </summary>
        Public Property TamañoMinimo As Long
        Public Property TamañoMaximo As Long


#Region "Constructores y otros métodos de creación"

        ''' <summary>
        ''' A fresh instance gets the Reset defaults, not the all-False state, so it allows
        ''' recursion, drive roots, and empty and read-only items, but rejects hidden and missing
        ''' ones.
        ''' </summary>
        Public Sub New()
            Reset()
        End Sub

        Public Shared Function CreateNew() As OpcionesDeBusquedaVO

            Return New OpcionesDeBusquedaVO

        End Function

        ''' <summary>
        ''' When the argument is Nothing, FromClone does nothing, so the instance keeps the type
        ''' defaults (every flag False, sizes 0) rather than the Reset defaults that New() applies.
        ''' </summary>
        Public Sub New(ByVal paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO)
            FromClone(paramObjetoVentanaOpcionesDeBusquedaVO)
        End Sub

        ''' <summary>
        ''' Create(Nothing) returns a Reset-default instance, while New(Nothing) leaves every flag
        ''' False, so the two give different results for a null source.
        ''' </summary>
        Public Shared Function Create(ByVal paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO) As OpcionesDeBusquedaVO

            If paramObjetoVentanaOpcionesDeBusquedaVO Is Nothing Then
                Return CreateNew()
            Else
                Return New OpcionesDeBusquedaVO(paramObjetoVentanaOpcionesDeBusquedaVO)
            End If

        End Function


#End Region

#Region "Metodos para interactuar con interface comun o con otras Clases"

        ''' <summary>
        ''' Returns an independent copy, so later changes to the result do not reach this instance.
        ''' </summary>
        Public Function ToVO() As OpcionesDeBusquedaVO
            Return ToClone()
        End Function
        Public Sub FromVO(ByVal paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO)
            FromClone(paramObjetoVentanaOpcionesDeBusquedaVO)
        End Sub

        ''' <summary>
        ''' A Nothing argument leaves this instance unchanged. The private disposed flag is not
        ''' copied. A property added to the class must also be added here and in ToClone, or copies
        ''' keep their old or default value for it.
        ''' </summary>
        Public Sub FromClone(ByVal paramObjetoVentanaOpcionesDeBusquedaVO As OpcionesDeBusquedaVO)

            If paramObjetoVentanaOpcionesDeBusquedaVO IsNot Nothing Then
                Me.PermitirBusquedasRecursivasEnSubdirectorios = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirBusquedasRecursivasEnSubdirectorios
                Me.PermitirDirectoriosRaizDeUnidades = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosRaizDeUnidades
                Me.PermitirDirectoriosVacios = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosVacios
                Me.PermitirDirectoriosReadOnly = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosReadOnly
                Me.PermitirDirectoriosOcultos = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosOcultos
                Me.PermitirDirectoriosQueNoExistenEnDisco = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirDirectoriosQueNoExistenEnDisco

                Me.PermitirFicherosVacios = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosVacios
                Me.PermitirFicherosReadOnly = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosReadOnly
                Me.PermitirFicherosOcultos = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosOcultos
                Me.PermitirFicherosQueNoExistenEnDisco = paramObjetoVentanaOpcionesDeBusquedaVO.PermitirFicherosQueNoExistenEnDisco

                Me.TamañoMinimo = paramObjetoVentanaOpcionesDeBusquedaVO.TamañoMinimo
                Me.TamañoMaximo = paramObjetoVentanaOpcionesDeBusquedaVO.TamañoMaximo
            End If
        End Sub

        Public Function ToClone() As OpcionesDeBusquedaVO
            ' The new instance first runs Reset in its constructor, then every property is
            ' overwritten, so its values come only from Me; its IsDisposed is False even when Me
            ' is disposed.
            ToClone = New OpcionesDeBusquedaVO
            With ToClone
                .PermitirBusquedasRecursivasEnSubdirectorios = Me.PermitirBusquedasRecursivasEnSubdirectorios
                .PermitirDirectoriosRaizDeUnidades = Me.PermitirDirectoriosRaizDeUnidades
                .PermitirDirectoriosVacios = Me.PermitirDirectoriosVacios
                .PermitirDirectoriosReadOnly = Me.PermitirDirectoriosReadOnly
                .PermitirDirectoriosOcultos = Me.PermitirDirectoriosOcultos
                .PermitirDirectoriosQueNoExistenEnDisco = Me.PermitirDirectoriosQueNoExistenEnDisco

                .PermitirFicherosVacios = Me.PermitirFicherosVacios
                .PermitirFicherosReadOnly = Me.PermitirFicherosReadOnly
                .PermitirFicherosOcultos = Me.PermitirFicherosOcultos
                .PermitirFicherosQueNoExistenEnDisco = Me.PermitirFicherosQueNoExistenEnDisco

                .TamañoMinimo = Me.TamañoMinimo
                .TamañoMaximo = Me.TamañoMaximo
            End With
        End Function

        ''' <summary>
        ''' Public wrapper over the protected Object.MemberwiseClone. Unlike ToClone, it also copies
        ''' the private disposed flag, so a copy of a disposed instance reports IsDisposed True.
        ''' </summary>
        Public Function MemberwiseClone() As Object

            'Retorna una copia superficial de la referencia actual del objeto Object, por lo que
            'los tipos de valor de este objeto se copiarán nuevamente en el objeto de destino, mientras que
            'los objetos de referencia seguirán haciendo referencia al mismo objeto que la referencia original.

            Return MyBase.MemberwiseClone()

        End Function


        ''' <summary>
        ''' These are the defaults every parameterless construction gets: hidden and nonexistent
        ''' directories and files are off, the other flags are on, and both sizes are 0.
        ''' </summary>
        Public Sub Reset()
            Me.PermitirBusquedasRecursivasEnSubdirectorios = True
            Me.PermitirDirectoriosRaizDeUnidades = True
            Me.PermitirDirectoriosVacios = True
            Me.PermitirDirectoriosReadOnly = True
            Me.PermitirDirectoriosOcultos = False
            Me.PermitirDirectoriosQueNoExistenEnDisco = False

            Me.PermitirFicherosVacios = True
            Me.PermitirFicherosReadOnly = True
            Me.PermitirFicherosOcultos = False
            Me.PermitirFicherosQueNoExistenEnDisco = False

            Me.TamañoMinimo = 0
            Me.TamañoMaximo = 0
        End Sub
        Public Sub EstablecerValoresComoFalse()
            Me.PermitirBusquedasRecursivasEnSubdirectorios = False
            Me.PermitirDirectoriosRaizDeUnidades = False
            Me.PermitirDirectoriosVacios = False
            Me.PermitirDirectoriosReadOnly = False
            Me.PermitirDirectoriosOcultos = False
            Me.PermitirDirectoriosQueNoExistenEnDisco = False

            Me.PermitirFicherosVacios = False
            Me.PermitirFicherosReadOnly = False
            Me.PermitirFicherosOcultos = False
            Me.PermitirFicherosQueNoExistenEnDisco = False

            Me.TamañoMinimo = 0
            Me.TamañoMaximo = 0

        End Sub

        ''' <summary>
        ''' Returns a Reset-default instance, so IsEmpty on the result is False because several
        ''' default flags are True.
        ''' </summary>
        Public Shared Function Empty() As OpcionesDeBusquedaVO
            Return CreateNew()
        End Function
        Public Function IsEmpty() As Boolean

            ' A single True flag or a nonzero size makes this False; the all-False, zero-size
            ' state comes from EstablecerValoresComoFalse or Dispose.
            If Me.PermitirBusquedasRecursivasEnSubdirectorios = False AndAlso
                Me.PermitirDirectoriosRaizDeUnidades = False AndAlso
                Me.PermitirDirectoriosVacios = False AndAlso
                Me.PermitirDirectoriosReadOnly = False AndAlso
                Me.PermitirDirectoriosOcultos = False AndAlso
                Me.PermitirDirectoriosQueNoExistenEnDisco = False AndAlso
                Me.PermitirFicherosVacios = False AndAlso
                Me.PermitirFicherosReadOnly = False AndAlso
                Me.PermitirFicherosOcultos = False AndAlso
                Me.PermitirFicherosQueNoExistenEnDisco = False AndAlso
                Me.TamañoMinimo = 0 AndAlso
                Me.TamañoMaximo = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        Friend Function ToInforme() As String

            ' CurrentCulture decides how the date and sizes are formatted, and the Using block
            ' disposes the writer once its text has been taken.
            Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                With sw

                    .WriteLine("----")
                    ' Labels are left-aligned and padded to 50 characters so the values line up in
                    ' one column; the class name comes from reflection and is OpcionesDeBusquedaVO
                    ' here.
                    .WriteLine("{0,-50}: [{1}]", " Clase", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    ' The "F" pattern prints the full long date and time of the current culture,
                    ' so two reports of the same options differ on this line.
                    .WriteLine("{0,-50}: [{1}]", " - Fecha local ", Date.Now.ToString("F"))
                    .WriteLine("{0,-50}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", Me.PermitirBusquedasRecursivasEnSubdirectorios)
                    .WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", Me.PermitirDirectoriosRaizDeUnidades)
                    .WriteLine("{0,-50}: [{1}]", " - Permitir Directorios ReadOnly                ", Me.PermitirDirectoriosReadOnly)
                    .WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Ocultos                 ", Me.PermitirDirectoriosOcultos)
                    .WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Vacíos                  ", Me.PermitirDirectoriosVacios)
                    .WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", Me.PermitirDirectoriosQueNoExistenEnDisco)
                    .WriteLine("----")
                    .WriteLine("{0,-50}: [{1}]", " - Permitir ficheros Vacíos                    ", Me.PermitirFicherosVacios)
                    .WriteLine("{0,-50}: [{1}]", " - Permitir ficheros ReadOnly                  ", Me.PermitirFicherosReadOnly)
                    .WriteLine("{0,-50}: [{1}]", " - Permitir ficheros Ocultos                   ", Me.PermitirFicherosOcultos)
                    .WriteLine("{0,-50}: [{1}]", " - Permitir ficheros Que No Existen En Disco   ", Me.PermitirFicherosQueNoExistenEnDisco)

                    .WriteLine("----")
                    .WriteLine("{0,-50}: [{1}]", " - Tamaño mínimo de búsqueda                   ", Me.TamañoMinimo)
                    .WriteLine("{0,-50}: [{1}]", " - Tamaño máximo de búsqueda                   ", Me.TamañoMaximo)

                    .WriteLine(" /Eof")
                    .Flush()
                    ToInforme = .ToString
                End With
            End Using
        End Function

#End Region

#Region "Dispose"

        ''' <summary>
        ''' Set once by Dispose and never cleared; FromClone and ToClone ignore it.
        ''' </summary>
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Repeated calls are harmless because the flag is set before clearing, and a second call
        ''' finds it True and skips everything. The cleared values match EstablecerValoresComoFalse,
        ''' so IsEmpty is True afterwards.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            If Not Me.campoDisposedValue Then

                campoDisposedValue = True

                PermitirBusquedasRecursivasEnSubdirectorios = False

                PermitirDirectoriosRaizDeUnidades = False
                PermitirDirectoriosVacios = False
                PermitirDirectoriosReadOnly = False
                PermitirDirectoriosOcultos = False
                PermitirDirectoriosQueNoExistenEnDisco = False

                PermitirFicherosVacios = False
                PermitirFicherosReadOnly = False
                PermitirFicherosOcultos = False
                PermitirFicherosQueNoExistenEnDisco = False

                TamañoMaximo = 0
                TamañoMinimo = 0

            End If
        End Sub

        ' Visual Basic agregó este código para implementar correctamente el patrón descartable.
        Public Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)

            System.GC.SuppressFinalize(Me)


        End Sub

#End Region

    End Class

End Namespace
