Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Windows.Media.Imaging
Imports Dll_Infraestructura2024.Util.Log

Namespace Converter
    ''' <summary>
    ''' Clase que lee un Un fichero y lo devuelve en un objeto [System.Windows.Media.Imaging.BitmapImage]
    ''' 
    ''' La clase puede recibir alternativamente:
    ''' - Un String con el nombre completo del Fichero
    ''' - Un FileInfo con los datos (y ruta) del fichero la imagen
    ''' 
    ''' </summary>
    ''' <remarks>
    ''' COMENTARIOS:
    ''' 
    ''' Esta clase convierte el valor de una Imagen  guardada en disco
    ''' a un objeto  [System.Windows.Media.Imaging.BitmapImage]
    ''' 
    ''' - FileInfo de la imagen
    ''' 
    ''' </remarks>
    <ValueConversion(GetType(FileInfo), GetType(BitmapImage))>
    Public Class FileInfoToBitmapImageConverter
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
        ''' <summary>
        ''' Convierte la Imagen de un fichero asociado con el nombre completo de el  en el formato [BitmapImage]
        ''' </summary>
        ''' 
        ''' <param name="paramNombreCompletoDeFichero">Nombre del fichero y ruta del disco duro donde está guardado, o su FileInfo </param>
        ''' 
        ''' <returns>Devuelve el objeto [BitmapImage]  en el que se deposita la imagen del fichero que nos pasan por parametro
        ''' </returns>
        ''' 
        Public Shared Function ConvertFileInfoToBitmapImage(paramNombreCompletoDeFichero As Object) As BitmapImage

            ' Created up front, so an empty, never-initialized BitmapImage is returned, rather
            ' than Nothing or an error, for: null input, a type other than String or FileInfo, a
            ' blank string, or a FileInfo whose file does not exist.
            Dim resultado As BitmapImage = New BitmapImage()
            ' Declared outside the Try so the catch can report which input was being handled.
            Dim cadenaConNombreCompletoDeFichero As String = String.Empty
            Dim objetoFileInfoAsociadoConUnFichero As FileInfo = Nothing

            Try

                '   El parámetro esta declarado [Object] pues podemos trabajar con un string con el nombre completo del fichero 
                ' o con un FileInfo
                If paramNombreCompletoDeFichero Is Nothing = False Then
                    If TypeOf paramNombreCompletoDeFichero Is String OrElse TypeOf paramNombreCompletoDeFichero Is FileInfo Then

                        '   El parámetro esta declarado [Object] pues podemos trabajar con un string con el nombre completo del fichero 
                        ' o con un FileInfo
                        If TypeOf paramNombreCompletoDeFichero Is String Then
                            cadenaConNombreCompletoDeFichero = CStr(paramNombreCompletoDeFichero)
                            ' A string path is not checked for existence, unlike the FileInfo
                            ' branch. UriKind.RelativeOrAbsolute accepts relative paths as well as
                            ' absolute ones.
                            If String.IsNullOrWhiteSpace(cadenaConNombreCompletoDeFichero) = False Then
                                Dim ur As Uri = New Uri(cadenaConNombreCompletoDeFichero, UriKind.RelativeOrAbsolute)
                                ' UriSource must be set between BeginInit and EndInit; a
                                ' BitmapImage refuses it outside that window.
                                resultado.BeginInit()
                                resultado.UriSource = ur
                                resultado.EndInit()
                            End If
                        End If

                        If TypeOf paramNombreCompletoDeFichero Is FileInfo Then
                            objetoFileInfoAsociadoConUnFichero = DirectCast(paramNombreCompletoDeFichero, FileInfo)
                            If objetoFileInfoAsociadoConUnFichero Is Nothing = False Then
                                ' Si el fichero Existe 
                                If objetoFileInfoAsociadoConUnFichero.Exists Then
                                    Dim ur As Uri = New Uri(objetoFileInfoAsociadoConUnFichero.FullName, UriKind.RelativeOrAbsolute)
                                    resultado.BeginInit()
                                    resultado.UriSource = ur
                                    resultado.EndInit()
                                End If
                            End If

                        End If

                    End If
                End If

                Return resultado

            Catch exc As Exception
                Dim cadenaSalidaExc As String ' Imagen spool 
                Using tw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                    tw.WriteLine("----")
                    tw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                    tw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                    tw.WriteLine("Esta clase recibe por parámetro:")
                    tw.WriteLine("O bien, un objeto FileInfo")
                    tw.WriteLine("O bien, Un string con un nombre completo de un fichero")
                    tw.WriteLine("El fichero DEBE ser el de una imagen")
                    tw.WriteLine("La clase lee el fichero y lo devuelve en un objeto [BitmapImage]")
                    tw.WriteLine("PROBLEMAS")
                    tw.WriteLine("----")
                    tw.WriteLine("Valores de trabajo de la clase")
                    tw.WriteLine("Uno de los dos valores (la cadena o el FileInfo) tiene que tener un valor")
                    ' resultado is never Nothing here, so in practice this reports whether
                    ' UriSource had been set before the failure.
                    If resultado Is Nothing Then
                        tw.WriteLine("El objeto [BitmaImage] tiene un valor [NULL]")
                    Else
                        tw.WriteLine("El objeto [BitmaImage] esta instanciado")
                        If resultado.UriSource Is Nothing Then
                            tw.WriteLine("El objeto [BitmaImage.UriSource] tiene un valor [NULL]")
                        Else
                            tw.WriteLine("El objeto [BitmaImage.UriSource] [{0}]", resultado.UriSource)
                        End If
                    End If

                    If String.IsNullOrWhiteSpace(cadenaConNombreCompletoDeFichero) Then
                        tw.WriteLine("La cadena con el nombre completo del fichero tiene un valor [NULL]")
                    Else
                        tw.WriteLine("Cadena con el nombre del fichero: [{0}]", cadenaConNombreCompletoDeFichero)
                    End If

                    If objetoFileInfoAsociadoConUnFichero Is Nothing Then
                        tw.WriteLine("El Objeto FileInfo con el nombre completo del fichero tiene un valor [NULL]")
                    Else
                        tw.WriteLine("El Objeto FileInfo tiene el valor: [{0}]", objetoFileInfoAsociadoConUnFichero.FullName)
                    End If

                    If String.IsNullOrWhiteSpace(cadenaConNombreCompletoDeFichero) AndAlso objetoFileInfoAsociadoConUnFichero Is Nothing Then
                        tw.WriteLine("----")
                        tw.WriteLine("Error")
                        tw.WriteLine("La cadena con el nombre completo del fichero tiene un valor [NULL]")
                        tw.WriteLine("El Objeto FileInfo con el nombre completo del fichero tiene un valor [NULL]")
                        tw.WriteLine("Hay un problema importante")
                        tw.WriteLine("----")
                    End If

                    tw.WriteLine("----")
                    tw.WriteLine("Datos del error")
                    tw.WriteLine("Mensaje de error del sistema:")
                    If exc Is Nothing Then
                        tw.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If exc.GetType Is Nothing Then
                            tw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            tw.WriteLine("GetType: [{0}]", exc.GetType.ToString)
                        End If

                        tw.WriteLine("Message: [{0}]", exc.Message)
                    End If

                    tw.WriteLine("/ Eof")
                    tw.Flush()
                    cadenaSalidaExc = tw.ToString

                End Using

                ' Logged under "ErroresEnInfraestructura" before the rethrow. The binding Convert
                ' catches the ArgumentException and returns UnsetValue, so this log entry is the
                ' only record of the failure.
                Using unLogAplicacion2020 As New LogAplicacion2020("ErroresEnInfraestructura")
                    unLogAplicacion2020.WriteEntryError(cadenaSalidaExc)
                End Using

                ' The whole report becomes the message of an ArgumentException naming
                ' paramNombreCompletoDeFichero.
                Throw New ArgumentException(cadenaSalidaExc, NameOf(paramNombreCompletoDeFichero))
            End Try

        End Function
#End Region

#Region "Variables de instancia"

        Private campoDisposedValue As Boolean ' Detectar llamadas redundantes

#End Region

#Region "Procedimientos, Constructores, Destructores "

        ''' <summary>
        ''' Parameterless counterpart that always throws: an image cannot be turned back into a file
        ''' name.
        ''' </summary>
        Public Sub ConvertBack()
            Throw New NotImplementedException("No es posible convertir una imagen [BitmapImage] en un nombre de fichero completo")
        End Sub

        ''' <summary>
        ''' Convierte la Imagen de un fichero asociado con el nombre completo de el  en el formato [BitmapImage]
        ''' </summary>
        ''' <param name="value">El nombre completo del fichero en formato [cadena de caracteres] </param>
        ''' <param name="targetType"></param>
        ''' <param name="parameter"></param>
        ''' <param name="culture"></param>
        ''' <returns></returns>
        ''' 
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' Null is rejected outside the Try and reaches the binding as an exception, even
            ' though ConvertFileInfoToBitmapImage itself accepts null.
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            End If

            ' A null targetType skips the check. Otherwise it must accept a BitmapImage, so a
            ' target typed as a base class such as ImageSource is allowed.
            If targetType IsNot Nothing Then
                If Not targetType.IsAssignableFrom(GetType(BitmapImage)) Then
                    Throw New ArgumentException("El tipo  convertido tiene que ser exactamente [System.Windows.Media.Imaging.BitmapImage] ", NameOf(targetType))
                End If
            End If

            ' A failure here has already been logged by ConvertFileInfoToBitmapImage; the binding
            ' only sees UnsetValue.
            Try
                ' Recibe un String con el Valor del control que me interesa obtener
                ' Leer el valor del Objeto asociado a el
                ' Modificar el Objeto
                Dim resultado As BitmapImage = ConvertFileInfoToBitmapImage(value)

                If resultado Is Nothing OrElse resultado.UriSource Is Nothing Then
                    Return Nothing
                End If

                Return resultado

            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function

        ''' <summary>
        ''' operación No posible
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="targetType"></param>
        ''' <param name="parameter"></param>
        ''' <param name="culture"></param>
        ''' <returns></returns>
        ''' <exception cref="NotImplementedException"></exception>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Always throws, so a binding using this converter must be one-way.
            Throw New NotImplementedException("No es posible convertir una imagen [BitmapImage] en un nombre de fichero completo")
        End Function

        ''' <summary>
        ''' Returning the instance lets XAML use the converter inline as a markup extension.
        ''' </summary>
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
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property


        ' "Dispose(args)" tiene lógica que aún no me queda  clara del todo
        ' se ha de revisar.
        ' Este código está muchas veces asociado con la liberación de los erroes no 
        ' gestionados 
        ' Asociado  con otra clase de VisualBasic cuyo puntero es gestionado también por Windows. 

        '''' <summary>
        '''' Este código de Visual Basic se agregó para implementar correctamente el modelo descartable.
        '''' </summary>
        '''' <remarks>
        '''' No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean), que se encuentra más arriba.
        '''' </remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' ************************************************************************************
                    ' Libera otros objetos. Pueden incluir objetos gestionados 
                    ' ************************************************************************************
                    Finalize()

                Else
                    ' ************************************************************************************
                    ' Libera los recursos no administrados que se asignan explícitamente
                    ' ************************************************************************************

                End If
            End If
            ' Set whichever branch ran, so the guarded body runs at most once.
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
