Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Namespace NomFic.ValidationRule
    ''' <summary>
    ''' Para ser utilizada con un objeto de cadena (System.String) que contenga un nombre de un fichero.
    ''' Admite:
    ''' Convierte la cadena en un objeto FileInfo
    ''' RETORNA  
    ''' TRUE / FileInfo = Fichero Correcto.
    ''' FALSE / Resumen que contiene una lista con todas las incidencias acontecidas en la comprobación de la ruta.
    ''' </summary>
    Public Class StringConvertToFileInfoValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable
#Region "Dispose Pattern"
        ''' <summary>
        ''' Set by Dispose(True). The class holds no resources.
        ''' </summary>
        Private campoDisposedValue As Boolean ' Detectar llamadas redundantes
        ''' <summary>
        ''' IsDisposed (de sólo lectura) Pension para saber si el objeto ha sido "disposed". 
        ''' </summary>
        ''' <remarks>
        ''' El método sub Dispose() puede ser llamado varias veces por otros objetos. 
        ''' Cuando se utiliza fuera de controladores ( handles ), se debe de evitar lanzar 
        ''' una excepción en ObjectDisposedException . Utilice la propiedad 
        ''' IsDisposed en su lugar para determinar si el objeto ha sido ya Disposed.
        ''' </remarks>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Este código lo agrega Visual Basic correctamente 
        ''' implementar el patrón descartable.
        ''' NO CAMBIAR este código. Coloque el código de limpieza en el método
        ''' Dispose(paramguartado As Booliano).
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' NO CAMBIAR este código. Coloque el código de limpieza en el método
            ' Dispose(paramguartado As Booliano).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Dispose(paramguartado As Booliano) Debe ser llamado por el código de limpieza
        ''' de los métodos Dispose.
        ''' Si el parámetro es TRUE, entonces el método Dispose es llamado explícitamente por el 
        ''' código del usuario. Los recursos controlados (tales como otros objetos) pueden 
        ''' ser asignados al recolector de basura.
        ''' Si el parámetro es FALSE, entonces este método está siendo llamado por el tiempo de ejecución.
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' Método sobrecargable de Dispose( As Booliano)
            If Not Me.campoDisposedValue Then
                ' LiberarRecursosNoAdministrados holds no code, so neither branch releases
                ' anything.
                If paramQuienMeLLama Then
                    ' -->  ¡¡ Importante !! Implementar código de finalización , libere la memoria y
                    ' objetos reservados en esta área <--- 
                    campoDisposedValue = True
                    LiberarRecursosNoAdministrados()
                Else
                    ' Llamada sin Dispose explícito: liberamos directamente
                    ' los recursos no administrados. SIEMPRE será mejor evitarlo,
                    ' llamando al método Dispose explícitamente.
                    LiberarRecursosNoAdministrados()
                End If
            End If
        End Sub 'Dispose( paramQuienMeLLama As Booliano  )

        ''' <summary>
        ''' Para liberar los recursos no administrados de forma clara y explícita escriba
        ''' el código que quiera adicional en este método
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LiberarRecursosNoAdministrados()
            ' Liberar recursos no administrados
        End Sub


        ''' <summary>
        ''' Constructor por defecto.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

        ''' <summary>
        ''' Accepts a value convertible to String that names an existing, non-empty file on disk. On
        ''' success the result is valid and still carries a message with the full path. On failure
        ''' the text lists the problem found. Checks stop at the first failure, so the list holds a
        ''' single line.
        ''' </summary>
        Public Overloads Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult

            '============================================================================================================================================
            ' No admite valores Nulos
            ' 
            ' No admite valores de cadenas vacios,  solo espacios en blanco...
            '
            ' No admite valores de cadenas que no sean un nombre de un fichero que exista
            ' en el disco y que tenga contenido.
            '============================================================================================================================================

            If paramCultureInfo Is Nothing Then paramCultureInfo = CultureInfo.CurrentCulture

            If paramValue Is Nothing Then

                ' La entrada es un texto, tipo objeto... si es NULL.. tenemos motivos más que suficientes para
                ' exponer una nota de error que nos indique que hay que revisar la creación de un valor y su
                ' asociación a la columna.

                Using Sw As New System.IO.StringWriter(paramCultureInfo)

                    Sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [system.string]")
                    Sw.WriteLine("y en realidad contiene un valor [Nothing] ")

                    ' Forzamos para que el contenedor se vacie del todo
                    Sw.Flush()
                    Return New ValidationResult(False, Sw.ToString)

                End Using

            End If

            ' Existe el valor -> hay que convertirlo explícitamente...
            Dim texto As String
            ' CType from Object to String follows Visual Basic conversion rules. Primitive values
            ' such as numbers or dates become their text. Other types throw InvalidCastException,
            ' which is reported below without further checks.
            Try
                ' CAST / Conversión.
                ' Si es posible, realiza una conversión correcta,
                ' si NO ES POSIBLE... se emite una Excepción en 
                ' el catch con el detalle del error ... muy apropiado
                ' para informar del problema en el aviso.
                texto = CType(paramValue, String)

            Catch ex As Exception

                ' Error matador....
                ' Es decir...
                ' La validación no se puede seguir.

                Using Sw As New System.IO.StringWriter(paramCultureInfo)
                    ' Primera Area
                    ' Aviso inicial
                    Sw.WriteLine("Problemas de conversión")
                    Sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [ system.string]")
                    Sw.WriteLine("Problema: {0}", ex.Message)
                    Sw.Flush()
                    Return New ValidationResult(False, Sw.ToString)
                End Using

            End Try


            ' Preparar el retorno del resultado completo de la comprobación
            ' Inicializamos a la espera,,, generamos un objeto de texto
            ' que se proporcione a modo de retorno, tantas veces
            ' como veces se requiera.
            Dim resumen As List(Of String)
            ' Each check runs only while esCorrecto is still True, in this order: blank text,
            ' FileInfo creation, existence, size.
            Dim esCorrecto As Boolean = True
            '
            resumen = New List(Of String)

            ' Primer punto,, el objeto NO puede ser NULO
            If CType(texto, Object) Is Nothing Then
                resumen.Add(String.Format("La cadena que contiene un Nombre fichero completo, tiene un valor NULL."))
                esCorrecto = False
            End If
            ' Chequeos sucesivos

            ' El objeto contenido no puede estar vacio .-
            If esCorrecto = True Then
                ' Catches "", spaces and tabs. No trimming is done, so the text reaches FileInfo
                ' exactly as received.
                If String.IsNullOrWhiteSpace(texto) Then
                    resumen.Add(String.Format("La cadena que contiene un Nombre fichero completo, Tiene un valor EMPTY o  WhiteSpace."))
                    esCorrecto = False
                End If
            End If

            ' Se comprueba que es un objeto convertible
            Dim ficheroInfo As FileInfo = Nothing
            If esCorrecto = True Then
                Try
                    ' A relative name is resolved against the process's current directory. Refresh
                    ' reloads the file state from disk, so Exists and Length describe the file at
                    ' validation time. Any exception here only adds a fixed message, and the
                    ' exception text is not kept.
                    ficheroInfo = New FileInfo(texto)
                    ficheroInfo.Refresh()
                Catch ex As Exception
                    resumen.Add(String.Format("La cadena que contiene un Nombre fichero completo, no ha podido ser convertida en un objeto FileInfo."))
                    esCorrecto = False
                End Try
            End If

            ' El fichero debe de existir... 
            If esCorrecto = True Then
                ' Exists is False for a directory path, so a folder name fails here as "does not
                ' exist".
                If Not ficheroInfo.Exists Then
                    resumen.Add(String.Format("El Fichero No existe en el disco. [{0}]", ficheroInfo.FullName))
                    esCorrecto = False
                End If
            End If

            ' El fichero debe de tener contenido...
            If esCorrecto = True Then
                ' Zero-byte files are rejected. Length is only read once Exists is True.
                If ficheroInfo.Length = 0 Then
                    resumen.Add(String.Format("El Fichero Esta VACIO. [{0}]", ficheroInfo.FullName))
                    esCorrecto = False
                End If
            End If


            ' Si el valor de esCorrecto es FALSE, imprimimos todas las incidencias

            Dim converted As String
            If esCorrecto = False Then
                If resumen.Count > 0 Then
                    Using Swe As New StringWriter(paramCultureInfo)
                        For Each item In resumen
                            Swe.WriteLine(item)
                        Next
                        Swe.Flush()
                        converted = Swe.ToString
                    End Using
                Else
                    converted = "Hay un error, pero no hay un texto asociado - es un problema de programación"
                End If

            Else
                ' Callers that show ErrorContent must check IsValid first, because the valid
                ' result also carries text.
                converted = String.Format("La cadena con el nombre completo de fichero es CORRECTA. [{0}].", ficheroInfo.FullName)
            End If

            ' RETORNO
            Return New ValidationResult(esCorrecto, converted)


        End Function


    End Class
End Namespace
