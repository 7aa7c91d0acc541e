Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Directorios.Conversiones
''' <summary>
''' 
''' <list type="bullet">
'''    <item>
'''       [string] -> [Ruta Nombre fichero] 
'''    </item>
'''    <item>
'''       [string] <- [Ruta Nombre fichero]
'''    </item>
''' </list>
''' <para>
'''             [PROBLEMAS OBSERVADOS] 
''' </para>
''' <code>
'''        Si por cualquier problema se detecta que no existe una ruta en el sistema
'''        de ficheros de la máquina, dice.... 
'''              -> Tinene que crear de manera explícita una ruta en el
'''                 sistema de ficheros de la maquina , o
'''              -> (????) Verificar, si se puede, que no exite esa ruta o que hay que
'''                 tomar otro determinado proceso para obtener el mismo resultado
'''                  
'''        (Determinar si he tomado las mejores decisiones, las mas correctas, las
'''        mas sensatas y la mas adecuadas,...... SIEMPRE, dentro de un determinado
'''        marco de conocimientos ¿ -Por lo tanto, no podemos decir... UNO está mas
'''        capacitado que otro, ni ..."Yo tomo las mejores decisiones que he podido
'''        tomar" ¿Y..? si el conocimiento era, es y será un lastre, ¿cómo podría
'''        tomar las mejores decisiones sin conocer, al máximo, las aristas del problema? 
'''           Pues eso, que el problema está determinado por el conocimiento que asumamos
'''          
'''        De todas maneras y como pasa en la vida......
'''           Así que ni puñetero caso, tomar las mejores decisiones que se han podido
'''           tomar y pico palante y que sean.....¿Las que sean?..... Pues que sean
'''           Y punto (para mi se acabó)
'''        
''' </code>
''' </summary>
''' <remarks></remarks>
<ValueConversion(GetType(String), GetType(FileInfo))>
Class StringRutaToRutaConUriSchemeFileConverter
    Implements IValueConverter
    Implements IDisposable

    ''' <summary>
    ''' Convierte de un string a un Ruta con un Uri (SchemeHostDpmain) Windows Registry:
    ''' </summary>
    ''' <param name="paramNombreFicheroString">Un fichero sin Uri de Windows</param>
    ''' <returns>Un fichero con el Scheme -> ej:
    ''' <list type="bullet">
    '''    <item>
    '''       file:// -> Windows  
    '''    </item>
    '''    <item>
    '''       file:/ -> Windows
    '''    </item>
    '''    <item>
    '''       registry:HKEY_CURRENT_USER -> Windows Registry, Current User
    '''    </item>
    ''' </list>
    ''' </returns>
    Public Shared Function Convert(
                                    paramNombreFicheroString As String) _
    As String
        ' Whitespace-only input is rejected as well, and ArgumentNullException is thrown even for
        ' non-null empty text.
        If String.IsNullOrWhiteSpace(paramNombreFicheroString) Then
            Throw New ArgumentNullException("paramNombreFicheroString",
                                            "(1)No se permiten  nombres de fichero vacíos o nulos")
        End If

        Dim nombreCompletoUriFicheroString As String = paramNombreFicheroString

        ' Uri.UriSchemeFile is the bare scheme name. Text that already starts with it and a colon,
        ' compared case-sensitively here, is returned untouched, separators included.
        If Not nombreCompletoUriFicheroString.StartsWith(Uri.UriSchemeFile & ":", StringComparison.CurrentCulture) Then
            nombreCompletoUriFicheroString = Uri.UriSchemeFile & Uri.SchemeDelimiter & nombreCompletoUriFicheroString
            ' Backslashes become forward slashes only when the prefix was just added.
            nombreCompletoUriFicheroString = nombreCompletoUriFicheroString.Replace(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        End If
        Return nombreCompletoUriFicheroString
    End Function

    ''' <summary>
    ''' Convierte de una Ruta con un Uri (SchemeHostDpmain) Windows - Registry
    ''' hasta un fichero sin Uri de Windows
    ''' </summary>
    ''' <param name="paramNombreFicheroString">Un fichero de Windows</param>
    ''' <returns>Un fichero
    ''' <list type="bullet">
    '''    <item>
    '''       file:// -> Windows  
    '''    </item>
    '''    <item>
    '''       file:/ -> Windows
    '''    </item>
    '''    <item>
    '''       registry:HKEY_CURRENT_USER -> Windows Registry, Current User
    '''    </item>
    ''' </list>
    '''  con el Scheme -> ej:</returns>
    Public Shared Function ConvertBack(paramNombreFicheroString As String) As String

        ' Only null or empty is rejected here. Whitespace-only text passes through.
        If String.IsNullOrEmpty(paramNombreFicheroString) Then
            Throw New ArgumentNullException("paramNombreFicheroString", "(1)No se permiten  nombres de fichero vacíos o nulos")
        End If
        ' Text that is just the scheme, in any case, is rejected because nothing would remain
        ' after stripping it.
        If String.Compare(paramNombreFicheroString.ToUpper, Uri.UriSchemeFile.ToUpper, StringComparison.CurrentCulture) = 0 Then
            Throw New ArgumentException("(2)Nombre completo del fichero no es valido, Solo tiene el Host [" & paramNombreFicheroString & "]", "paramNombreFicheroString")
        End If


        Dim nombreCompletoUriFicheroString As String = paramNombreFicheroString

        ' Both sides are uppercased, so "FILE" and "file" both count as the prefix.
        If nombreCompletoUriFicheroString.ToUpper(CultureInfo.CurrentCulture).StartsWith((Uri.UriSchemeFile & ":").ToUpper(CultureInfo.CurrentCulture), StringComparison.CurrentCulture) Then
            ' Nos quitamos el Scheme-Uri
            nombreCompletoUriFicheroString = nombreCompletoUriFicheroString.Substring(Uri.UriSchemeFile.Length + 1).TrimStart(System.IO.Path.AltDirectorySeparatorChar)
            ' Forward slashes turn back into backslashes only when the prefix was stripped.
            ' "C:\Datos\a" survives a Convert/ConvertBack round trip, but a path typed with "/"
            ' comes back with "\".
            nombreCompletoUriFicheroString = nombreCompletoUriFicheroString.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)
        End If
        Return nombreCompletoUriFicheroString
    End Function


    ''' <summary>
    ''' Binding entry point. A null value yields DependencyProperty.UnsetValue. Any exception raised while
    ''' converting, such as the empty-text rejection, yields Nothing instead of an error.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        '1,2> Cojo el valor que pasa WPF al Convert y me lo llevo a una variable del tipo del valor origen
        '2,6> Llamo a mi función para que me devuelva el valor derivado
        '3,7> Cojo el valor que pasa WPF al ConvertBack y me lo llevo a una variable del tipo del valor origen
        '4,8> Retorno el valor de la función
        ' ---

        If value Is Nothing Then
            ' A null source yields UnsetValue, so the binding uses its fallback value.
            Return DependencyProperty.UnsetValue
        End If

        Try
            Dim itemValueString As String = CType(value, String)
            Convert = StringRutaToRutaConUriSchemeFileConverter.Convert(itemValueString) '2
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Unlike Convert, a null value throws; any failure inside the Try returns Nothing.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        '1,2> Cojo el valor que pasa WPF al Convert y me lo llevo a una variable del tipo del valor origen
        '2,6> Llamo a mi función para que me devuelva el valor derivado
        '3,7> Cojo el valor que pasa WPF al ConvertBack y me lo llevo a una variable del tipo del valor origen
        '4,8> Retorno el valor de la función
        ' ---

        If value Is Nothing Then
            Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
        End If

        Try
            Dim itemValuetring As String = CType(value, String) '3
            ConvertBack = StringRutaToRutaConUriSchemeFileConverter.ConvertBack(itemValuetring) '4
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Es solo lectura (ReadOnly) porque no necesita settearse
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' En este sentido esta función se utiliza para limpiar
    ''' los campos internos (Field) de la clase. 
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' Si vale (false) el obejto quien me ha llamado
    ''' es GCollector.
    ''' Si vale (true) el objeto quien me ha llamado
    ''' es la función pública IDIsposable.Dispose
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' The converter holds no fields to release. Dispose only marks it as disposed.
        If campoDisposedValue Then

            Return
        End If

        campoDisposedValue = True
        If paramQuienMeLLama Then
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(paramQuienMeLLama:=True)
        GC.SuppressFinalize(Me)

    End Sub

    Private campoDisposedValue As Boolean
End Class
End Namespace
