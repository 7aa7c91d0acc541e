Imports System
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows.Controls
Namespace Directorios
''' <remarks>
''' <para>
''' Nombre del fichero que contiene NOmbre Completo de fichero
''' (aún no se hace responsable de la validez de los datos,
''' pero si controla que sea válido en tiempo de ejecución
''' el asignarle un valor - Propiedad SET)
''' </para>
''' </remarks>
Public Class NombreDirectorioDirectoryInfo
    Implements IDisposable

#Region "Eventos"

    ''' <summary>
    ''' Raised by the setter only when the stored path really changes: the first value, a reset to
    ''' Nothing, or a different FullName ignoring case.
    ''' </summary>
    Public Event NombreDirectorioChanged As EventHandler(Of EventArgs)

    Protected Sub OnNombreDirectorioChanged(sender As Object, e As EventArgs)
        RaiseEvent NombreDirectorioChanged(sender, e)
    End Sub

    Protected Sub OnNombreDirectorioChanged()
        RaiseEvent NombreDirectorioChanged(Me, New EventArgs)
    End Sub
#End Region

#Region "Campos"
    ''' <summary>
    ''' Campo ( Private )
    ''' </summary>
    Private campoNombreDirectorioDI As System.IO.DirectoryInfo

#End Region ' Campos 

#Region "Propiedades de Acceso a los Campos"

    Public Property ValorEntradaNombreDirectorioDI As System.IO.DirectoryInfo
        Get
            If campoNombreDirectorioDI Is Nothing Then
                Return Nothing
            Else
                Return campoNombreDirectorioDI
            End If

        End Get
        Set(value As System.IO.DirectoryInfo)

            ' The four If blocks are not exclusive and each tests the field as left by the ones
            ' before. After the second block stores a value, the fourth sees equal paths and
            ' leaves cambioDelaPropiedad True.
            Dim cambioDelaPropiedad As Boolean = False

            ' ---------------------------
            '  NULL <> campoContenidoFileInfo
            ' ---------------------------
            If campoNombreDirectorioDI Is Nothing And value Is Nothing Then
                ' Primera vez y ahora siguen siendo NULL
                cambioDelaPropiedad = False
            End If
            If campoNombreDirectorioDI Is Nothing And Not (value Is Nothing) Then
                ' Primera vez y ahora se le asigna un valor
                ' (que una vez vueltas las vueltas)
                Me.campoNombreDirectorioDI = New System.IO.DirectoryInfo(value.FullName)
                cambioDelaPropiedad = True
            End If
            If Not (campoNombreDirectorioDI Is Nothing) And value Is Nothing Then
                ' Tenía un valor y ahora se le asigna NULL
                cambioDelaPropiedad = True
                Me.campoNombreDirectorioDI = Nothing
            End If
            If Not (campoNombreDirectorioDI Is Nothing) And Not (value Is Nothing) Then
                ' Tenía un valor y ahora se le asigna otro
                If String.Equals(Me.campoNombreDirectorioDI.FullName, value.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                    ' Son iguales
                Else
                    Me.campoNombreDirectorioDI = New System.IO.DirectoryInfo(value.FullName)
                    cambioDelaPropiedad = True
                End If

            End If
            If cambioDelaPropiedad Then
                Me.OnNombreDirectorioChanged()
            End If

        End Set
    End Property


#End Region ' Propiedades de Acceso a los Campos


    Protected Sub New()

        ' A False placeholder, so IsValid is False until Validate runs.
        Me.ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")
        ' The field is already Nothing here, so this assignment raises no event.
        Me.ValorEntradaNombreDirectorioDI = Nothing
    End Sub
    Public Sub New(paramNombreDirectorioDI As System.IO.DirectoryInfo)

        Me.new()
        Me.ValorEntradaNombreDirectorioDI = paramNombreDirectorioDI

    End Sub

    Public Shared Function CreateNew() As NombreDirectorioDirectoryInfo
        Return New NombreDirectorioDirectoryInfo
    End Function
    Public Shared Function Create(paramNombreDirectorioDI As System.IO.DirectoryInfo) As NombreDirectorioDirectoryInfo
        ' The initializer runs the setter after the protected constructor, so one change event
        ' fires when the value is not Nothing.
        Dim newObj As New NombreDirectorioDirectoryInfo With {
            .ValorEntradaNombreDirectorioDI = paramNombreDirectorioDI
        }
        Return newObj
    End Function

#Region "Implementar INotifyDataErrorInfo"


#End Region ' Implementar INotifyDataErrorInfo

#Region "Implementación - Validación sin (INotifyDataErrorInfo)"
    ''' <summary>
    ''' Función que me valida todo el Objeto
    ''' <list type="bullet">
    ''' <item>La primera ejecución tiene un valor falso</item>
    ''' <item>Tiene que ser de sólo lectura (readonly) o privado</item>
    ''' </list>
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Validate() As ValidationResult
        ' Delegates to UnDirectoryInfoValidacionRule with the current culture and stores the
        ' result. IsValid reflects only the last Validate call.
        Using rulesDirectoryInfoValidacionRule As UnDirectoryInfoValidacionRule = UnDirectoryInfoValidacionRule.CreateNew
            Me.ResultadoValidacion = rulesDirectoryInfoValidacionRule.Validate(Me.ValorEntradaNombreDirectorioDI, Globalization.CultureInfo.CurrentCulture)
        End Using
        Return Me.ResultadoValidacion
    End Function


    ''' <summary>
    ''' Never validates by itself. With no stored result it returns False.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            If Me.ResultadoValidacion Is Nothing Then
                Return False
            End If
            Return Me.ResultadoValidacion.IsValid
        End Get
    End Property

    Public Property ResultadoValidacion As System.Windows.Controls.ValidationResult

#End Region ' Implementación - Validación sin (INotifyDataErrorInfo)

#Region "Implementation Dispouse Pattern"

    ''' <summary>
    ''' Control del estado del Dispose
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Codigo propio del elemento a borrar (Todos los elementos internos)
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' <list type="bullet">
    '''     <item>
    '''         None (Llamada)[False]
    '''     </item>
    '''     <item>
    '''         Dispose [System.idisposable.Dipose - Sub New(); End Sub](Llamada)[True]
    '''     </item>
    ''' </list>
    ''' 
    ''' </param>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Me.campoDisposedValue Then ' Si ya han llamado el objeto a Dipose, pasamos de él.
            Return ' Objeto ya borrado 
        End If
        ' (1) Si llega aquí es que NO está Borrado
        If Not paramQuienMeLLama Then ' Si ha sido el GC ... por mucho que se empeñe no sabemos nada
            Return ' El GC ha detectado el Ojeto en las teorias del GC es Basura, para nosotros... NO
        End If
        ' (2) Si ha llegado aquí es que han llamado desde L. 'End Sub': Instrucción System.IDispose 
        Me.campoDisposedValue = True ' El objeto lo voy a Borrar a partir de esta instrucción 

        ' Clears the field directly, not through the property, so disposing raises no change
        ' event.
        If Not Me.campoNombreDirectorioDI Is Nothing Then
            Me.campoNombreDirectorioDI = Nothing
        End If

    End Sub

    Private campoDisposedValue As Boolean

    ''' <summary>
    '''     LIBERACION DE - Recursos No - Administrados
    ''' LIBERACION DE - Recursos Administrados
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region ' Implementation Dispouse Pattern

End Class
End Namespace
