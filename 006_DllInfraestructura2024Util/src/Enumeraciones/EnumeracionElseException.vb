' Builds an InvalidEnumArgumentException whose message is a multi-line diagnostic report for an
' enumeration value that reached a Case Else. There are two ways to call it. The caller can pass
' class, function, enumeration name and value as plain strings. Or the caller can pass only the
' enum value and let the compiler fill in member name, file path and line through the Caller
' attributes. Each route goes through its own overload of GenerarTextoParaError, and the text it
' returns becomes the exception message. The class is marked obsolete with a message pointing to
' EnumeracionElseException2020, so any use of it produces a compiler warning.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Globalization
Imports System.ComponentModel

Namespace Enumeraciones
''' <summary>
''' Excepción especializada para manejar este tipo de problemas en el Case Else de las Enum
''' </summary>
<ObsoleteAttribute("Usar la del 2020")>
<Serializable> _
Public Class EnumeracionElseException
    Inherits InvalidEnumArgumentException
    ''' <summary>
    ''' The standard exception constructors forward straight to the base and add no report text.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, _
                   ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    ''' <summary>
    ''' In the string form, the same report is used twice: once as this exception's message and
    ''' once, wrapped in a separate plain InvalidEnumArgumentException, as its InnerException. A
    ''' full exception dump therefore shows the text twice.
    ''' </summary>
    Public Sub New(ByVal clase As String,
                     ByVal funcion As String,
                     ByVal nombreEnumeracion As String,
                     ByVal valorElseDelError As String)

        MyBase.New(GenerarTextoParaError(clase, funcion, nombreEnumeracion, valorElseDelError),
                   GenerarInvalidEnumArgumentException(clase, funcion, nombreEnumeracion, valorElseDelError))
    End Sub
    ''' <summary>
    ''' Esta nueva forma de gestionar debe de poderse usar en cualquier aplicación posterior al 2020
    ''' </summary>
    ''' <param name="variableLocalEnumeracion">Variable local de la Enumeration que produce el error</param>
    ''' <param name="memberName">Propiedad ó funcion que origina este problema,
    ''' Se debe utilizar CallerMemberNameAttribute (Función que llama) 
    ''' Vea https://docs.microsoft.com/es-es/dotnet/api/system.runtime.compilerservices.callermembernameattribute?view=netcore-3.1
    ''' </param>
    ''' <param name="sourcefilePath">CallerFilePathAttribute </param>
    ''' <param name="sourceLineNumber">CallerLineNumberAttribute</param>
    Public Sub New(ByVal variableLocalEnumeracion As [Enum],
       <CallerMemberName()> Optional ByVal memberName As String = Nothing,
       <CallerFilePath()> Optional ByVal sourcefilePath As String = Nothing,
       <CallerLineNumber()> Optional ByVal sourceLineNumber As Integer = 0)
        ' Callers pass only the enum value, and the compiler supplies the other three arguments at
        ' the call site, so the report names the caller's member, file and line. Arguments passed
        ' explicitly replace the compiler's values.
        MyBase.New(GenerarTextoParaError(variableLocalEnumeracion,
                                          memberName,
                                          sourcefilePath,
                                          sourceLineNumber))
    End Sub
    ''' <summary>
    ''' Returns a plain InvalidEnumArgumentException carrying the string-form report, without
    ''' throwing it. The four-string constructor uses it to build its inner exception.
    ''' </summary>
    Public Shared Function GenerarInvalidEnumArgumentException(ByVal clase As String,
                                                                ByVal funcion As String,
                                                                ByVal nombreEnumeracion As String,
                                                                ByVal valorElseDelError As String) As InvalidEnumArgumentException

        Dim strError As String = GenerarTextoParaError(clase, funcion, nombreEnumeracion, valorElseDelError)
        Return New InvalidEnumArgumentException(strError)
    End Function
    ''' <summary>
    ''' In the enum-form report, the type name and the value text both come from the value itself.
    ''' For a value with no defined member, such as a 7 cast into an enum where no member equals 7,
    ''' ToString gives "7". If ToString throws, Convert.ToString is tried instead.
    ''' </summary>
    Private Shared Function GenerarTextoParaError(ByVal variableLocalEnumeracion As [Enum],
                                           ByVal memberName As String,
                                           ByVal sourcefilePath As String,
                                           ByVal sourceLineNumber As Integer) As String
        Dim strError As String
        Dim strNombreTipoEnumeracion As String = variableLocalEnumeracion.GetType().Name
        Dim strValorDeEnumeracion As String

        Try
            strValorDeEnumeracion = variableLocalEnumeracion.ToString()
        Catch ex As Exception
            strValorDeEnumeracion = Convert.ToString(variableLocalEnumeracion)
        End Try


        Dim strNombreDeLaClase As String = String.Empty
        ' Only the file name without folder or extension is kept, so a caller path ending in
        ' \Clientes\Factura.vb gives "Factura". An explicitly passed Nothing leaves the class name
        ' empty.
        If sourcefilePath IsNot Nothing Then
            Dim fi As New FileInfo(sourcefilePath)
            strNombreDeLaClase = Path.GetFileNameWithoutExtension(fi.Name)
        End If

        Dim strFuncionQueGeneraElError As String = String.Empty
        ' A blank or whitespace member name is reported as empty.
        If Not String.IsNullOrWhiteSpace(memberName) Then
            strFuncionQueGeneraElError = memberName
        End If

        Dim strTextoEnumeracion As String
        Using objWriter As New StringWriter
            objWriter.WriteLine("Los valores de la enumeración son los siguientes")
            Dim contador As Integer = 0
            ' Every declared name is listed as "[Name], ", five to a row. No break follows a
            ' partial last row, so with seven names the end marker continues the second row right
            ' after the seventh name.
            For Each nombre As String In [Enum].GetNames(variableLocalEnumeracion.GetType())
                contador += 1
                objWriter.Write("[{0}], ", nombre)
                If contador >= 5 Then
                    objWriter.WriteLine()
                    contador = 0
                End If
            Next
            objWriter.WriteLine(" '/ Eof listado valores enumeración")
            objWriter.Flush()
            strTextoEnumeracion = objWriter.ToString()
        End Using
        Using objWriter As New StringWriter(CultureInfo.CurrentCulture)
            objWriter.WriteLine()
            objWriter.WriteLine(New String("-"c, 50))
            objWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
            ' GetCurrentMethod here is GenerarTextoParaError itself. This line therefore shows
            ' this library's module file name, EnumeracionElseException and GenerarTextoParaError,
            ' not the code that raised the error; the caller's location comes from the lines
            ' below.
            objWriter.WriteLine("ERROR {0} > {1} > {2}",
                               System.Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                               System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                               System.Reflection.MethodInfo.GetCurrentMethod().Name)
            objWriter.WriteLine(New String("-"c, 20))
            objWriter.WriteLine("Nombre de la clase          [{0}] ", strNombreDeLaClase)
            objWriter.WriteLine("Nombre de la función        [{0}] ", strFuncionQueGeneraElError)
            objWriter.WriteLine("Linea del error             [{0}] ", sourceLineNumber)
            objWriter.WriteLine("Nombre de la enumeración    [{0}] ", strNombreTipoEnumeracion)
            objWriter.WriteLine(New String("-"c, 20))
            ' The full list of valid names is placed just before the offending value so the two
            ' can be compared.
            objWriter.WriteLine(strTextoEnumeracion)
            objWriter.WriteLine("Valor constante enumerada   [{0}] ", strValorDeEnumeracion)
            objWriter.WriteLine(New String("-"c, 20))
            objWriter.WriteLine("¡¡¡ OJITO !!! Este error (normalmente) se produce  ")
            objWriter.WriteLine("porque se a modificado la enumeración y no se han   ")
            objWriter.WriteLine("modificado los valores en la función que la utiliza")
            objWriter.WriteLine("/ Eof")
            objWriter.Flush()
            strError = objWriter.ToString()
        End Using
        Return strError
    End Function
    ''' <summary>
    ''' In the string-form report, fields are copied exactly as given, with no handling of Nothing
    ''' or blank text. The timestamp is UTC in the "u" sortable pattern, unlike the local time used
    ''' by the enum form. The text is returned from inside the Using block, before the writer is
    ''' disposed.
    ''' </summary>
    Private Shared Function GenerarTextoParaError(ByVal clase As String,
                                                   ByVal funcion As String,
                                                   ByVal nombreEnumeracion As String,
                                                   ByVal valorElseDelError As String) As String
        Using objEscritorTexto As New StringWriter(CultureInfo.CurrentCulture)
            objEscritorTexto.WriteLine()
            objEscritorTexto.WriteLine(New String("-"c, 50))
            objEscritorTexto.WriteLine("### ERROR ### ")
            objEscritorTexto.WriteLine("Hora (UTC) = " + DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture))
            objEscritorTexto.WriteLine("Nombre de la clase          [{0}] ", clase)
            objEscritorTexto.WriteLine("Nombre de la función        [{0}] ", funcion)
            objEscritorTexto.WriteLine("Nombre de la enumeración    [{0}] ", nombreEnumeracion)
            objEscritorTexto.WriteLine("Valor constante enumerada   [{0}] ", valorElseDelError)
            objEscritorTexto.WriteLine("¡¡¡ OJITO !!! Este error (normalmente) se produce  ")
            objEscritorTexto.WriteLine("porque se a modificado la enumeración y no se han   ")
            objEscritorTexto.WriteLine("modificado los valores en la función que la utiliza")
            objEscritorTexto.WriteLine(New String("-"c, 50))
            objEscritorTexto.Flush()
            Return objEscritorTexto.ToString()
        End Using
    End Function


End Class
End Namespace
