Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Converter

    ''' <summary>
    ''' Convertidor que  Convierte un tamaño de archivo (en bytes) a una cadena 
    ''' </summary>
    <ValueConversion(GetType(Single), GetType(String))>
    Public Class FileSizeBytesToStringMenorTamañoPosibleConverter
        Inherits MarkupExtension
        Implements IValueConverter, IDisposable

#Region "Constructor-destructor"

        Public Sub New()
            MyBase.New()
            ' ************************************************************************************
            ' poner en New las llamadas a instancia de variables
            ' ************************************************************************************

            ' ************************************************************************************
            ' Poner en Load las llamadas a rutinas de inicio
            ' ************************************************************************************
        End Sub
#End Region

#Region "Properties"

#End Region

#Region "Settings para esta clase"

#End Region

#Region "Variables de instancia"
        Private campoDisposedValue As Boolean ' Detectar llamadas redundantes

#End Region

#Region "Procedimientos, Constructores, Destructores "
        ''' <summary>
        ''' Convierte un tamaño de archivo (en bytes) a una cadena 
        ''' </summary>
        ''' <param name="Bytes">Single</param>
        ''' <returns>Cadena  </returns>
        ''' <remarks>
        ''' == NOTA IMPORTANTE == ==
        ''' Esta clase es muy simple, pero mas util que limpiar datos que serían erroneos
        ''' - Solo devuelve algo bien hecho para ficheros con tamaño mayor o igual a KiloBytes
        ''' </remarks>
        Public Function Convert(Bytes As Single) As String

            ' OJO, solo para ficheros > 1 KiloByte
            Dim unidadesDeBytes = {"Bytes", "KB", "MB", "GB", "TB"}
            Dim i = 0
            ' Divides by 1024 while at least 1024 remains, stepping one unit each time. 512 stays
            ' "512.00 Bytes", 1536 gives "1.50 KB" and 1048576 gives "1.00 MB". Negative input is
            ' never divided: -2048 gives "-2048.00 Bytes".
            While Bytes >= 1024 AndAlso i < unidadesDeBytes.Length - 1
                Bytes /= 1024
                i = i + 1
            End While
            ' The interpolated format uses the thread's current culture, not the binding culture,
            ' so a comma may appear as the decimal sign.
            Return $"{Bytes:0.00} {unidadesDeBytes(i)}"
        End Function

        ''' <summary>
        ''' Convert que se adapta al interfaz binding value COnverter
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="targetType"></param>
        ''' <param name="parameter"></param>
        ''' <param name="culture"></param>
        ''' <returns></returns>
        ''' 
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            ' Null is rejected before the Try and reaches the binding as an exception, not as
            ' UnsetValue.
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")

            Try
                ' CType accepts numeric types and numeric strings; anything else ends in
                ' UnsetValue. Single keeps about seven significant digits, so very large byte
                ' counts are rounded before division.
                Dim resultado As Single = CType(value, Single)
                Return Convert(resultado)

            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function

        ''' <summary>
        ''' No Posible hacerlo 
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="targetType"></param>
        ''' <param name="parameter"></param>
        ''' <param name="culture"></param>
        ''' <returns></returns>
        ''' <exception cref="NotImplementedException"></exception>
        ''' 
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Always throws, so a binding using this converter must be one-way.
            Throw New NotImplementedException
        End Function

        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return Me
        End Function

#End Region

#Region "Implementación de  IDisposable"


        ''' <summary>
        ''' Acceso público  al campo campoDisposedValue  
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Holds no resources; only the flag changes, and it is set on every call.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' *************************************************************************************************
                    ' Se pueden poner aquí las nuevas liberaciones de objetos 
                    ' quedaría mas claro 
                    ' *************************************************************************************************

                End If

            End If

            ' *************************************************************************************************
            'Se pueden liberar nuevos recursos no gestionados.
            ' *************************************************************************************************

            Me.campoDisposedValue = True
        End Sub

        ' No Cambiar este código 
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean), que se encuentra más arriba.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
