' Builds an InvalidEnumArgumentException whose message is a diagnostic report for an enumeration
' value that reached a Case Else. Callers construct it with only the enum value, and the compiler
' fills in the calling member, source file and line through the Caller attributes. The constructor
' passes that data to GenerarTextoParaError and chains the finished report into the plain message
' constructor. The report names the caller's location, the enumeration type, the offending value
' and every valid name of the enumeration.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Globalization
Imports System.ComponentModel

Namespace Enumeraciones
''' <summary>
''' Excepción especializada para manejar este tipo de problemas en el Case Else de las Enum
''' </summary>
<Serializable> _
Public Class EnumeracionElseException2020
    Inherits InvalidEnumArgumentException
    ''' <summary>
    ''' The plain constructors forward to the base and add no report text.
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
    ''' Generar excepción especializada para una Enumeration que produce una situación errónea en un Case/Select
    ''' </summary>
    ''' <param name="variableLocalEnumeracion">Varible local con la enumeración a gestionar Ej Enum1.uno</param>
    ''' <param name="memberName">Propiedad ó función que origina este problema (omitir parámetro)</param>
    ''' <param name="sourcefilePath">Module Name (omitir parámetro)</param>
    ''' <param name="sourceLineNumber">Linea del objeto que origina este error (Omitir parámetro)</param>
    ''' <remarks>
    ''' Tomar en cuenta que también podría estrar siendo capturado por AppDominio.Current.UnhandledException
    ''' </remarks>
    Public Sub New(ByVal variableLocalEnumeracion As [Enum],
                    <CallerMemberName()> Optional ByVal memberName As String = Nothing,
                    <CallerFilePath()> Optional ByVal sourcefilePath As String = Nothing,
                    <CallerLineNumber()> Optional ByVal sourceLineNumber As Integer = 0)
        ' Chains to this class's own message constructor, so the report is the only message and
        ' there is no inner exception. Arguments passed explicitly replace the compiler-supplied
        ' member, path and line.
        Me.New(GenerarTextoParaError(variableLocalEnumeracion,
                                          memberName,
                                          sourcefilePath,
                                          sourceLineNumber))
    End Sub

    Private Shared Function GenerarTextoParaError(ByVal variableLocalEnumeracion As [Enum],
                                           ByVal memberName As String,
                                           ByVal sourcefilePath As String,
                                           ByVal sourceLineNumber As Integer) As String
        Dim strError As String
        Dim strNombreTipoEnumeracion As String = variableLocalEnumeracion.GetType().Name
        Dim strValorDeEnumeracion As String

        ' For a value with no defined member, such as a 7 cast into an enum where no member equals
        ' 7, ToString returns "7". Convert.ToString is the fallback if ToString throws.
        Try
            strValorDeEnumeracion = variableLocalEnumeracion.ToString()
        Catch ex As Exception
            strValorDeEnumeracion = Convert.ToString(variableLocalEnumeracion)
        End Try


        Dim strNombreDeLaClase As String = String.Empty
        ' Only the file name without folder or extension is kept, so a path ending in
        ' \Ventas\Pedido.vb gives "Pedido". An explicitly passed Nothing leaves it empty.
        If sourcefilePath IsNot Nothing Then
            Dim fi As New FileInfo(sourcefilePath)
            strNombreDeLaClase = Path.GetFileNameWithoutExtension(fi.Name)
        End If

        Dim strFuncionQueGeneraElError As String = String.Empty
        ' A blank or whitespace member name is shown as empty.
        If Not String.IsNullOrWhiteSpace(memberName) Then
            strFuncionQueGeneraElError = memberName
        End If

        Dim strTextoEnumeracion As String
        Using objWriter As New StringWriter
            objWriter.WriteLine()
            objWriter.WriteLine("Los valores de la enumeración son los siguientes")
            Dim contador As Integer = 0
            ' Names are written as "[Name], ", five per row.
            For Each nombre As String In [Enum].GetNames(variableLocalEnumeracion.GetType())
                contador += 1
                objWriter.Write("[{0}], ", nombre)
                If contador >= 5 Then
                    objWriter.WriteLine()
                    contador = 0
                End If
            Next
            ' After the loop contador is always below 5, because it resets to 0 on reaching 5, so
            ' a break is always written. With seven names this closes the second row; with exactly
            ' five names it adds an empty line before the end marker.
            If contador < 5 Then
                objWriter.WriteLine()
            End If
            objWriter.WriteLine(" '/ Eof listado valores enumeración")
            objWriter.Flush()
            strTextoEnumeracion = objWriter.ToString()
        End Using
        Using objWriter As New StringWriter(CultureInfo.CurrentCulture)
            objWriter.WriteLine()
            objWriter.WriteLine(New String("-"c, 50))
            objWriter.WriteLine("           ¡¡¡ ERROR !!!")
            ' Local time, shown in the current culture's full date/time pattern, with the label
            ' left-aligned in 16 characters.
            objWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
            objWriter.WriteLine(New String("-"c, 20))
            ' GetCurrentMethod refers to GenerarTextoParaError. This line therefore shows this
            ' library's module file name, and the "Clase que maneja" section below names
            ' EnumeracionElseException2020 and GenerarTextoParaError, not the caller.
            objWriter.WriteLine("Nombre de la aplicación    [{0}] ",
                               System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            objWriter.WriteLine("Nombre de la clase         [{0}] ", strNombreDeLaClase)
            objWriter.WriteLine("Nombre de la función       [{0}] ", strFuncionQueGeneraElError)
            objWriter.WriteLine("Linea del error            [{0}] ", sourceLineNumber)
            objWriter.WriteLine(New String("-"c, 20))
            objWriter.WriteLine("Clase que maneja esta excepción")
            objWriter.WriteLine("Clase:                     [{0}] ",
                               System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
            objWriter.WriteLine("Función:                   [{0}] ",
                               System.Reflection.MethodInfo.GetCurrentMethod().Name)
            objWriter.WriteLine(New String("-"c, 20))
            objWriter.WriteLine("Nombre de la enumeración   [{0}] ", strNombreTipoEnumeracion)
            objWriter.WriteLine("El siguiente valor de la enumeración es el que genera el problema")
            objWriter.WriteLine("Valor constante enumerada  [{0}] ", strValorDeEnumeracion)
            objWriter.WriteLine(New String("-"c, 20))
            ' The list of valid names follows the offending value so the two can be compared.
            objWriter.WriteLine(strTextoEnumeracion)
            objWriter.WriteLine(New String("-"c, 20))
            objWriter.WriteLine("¡¡¡ OJITO !!! Este error (normalmente) se produce  ")
            objWriter.WriteLine("porque se ha modificado la enumeración y no se han ")
            objWriter.WriteLine("modificado los valores en la función que la utiliza")
            objWriter.WriteLine("/ Eof")
            objWriter.Flush()
            strError = objWriter.ToString()
        End Using
        Return strError
    End Function
End Class
End Namespace
