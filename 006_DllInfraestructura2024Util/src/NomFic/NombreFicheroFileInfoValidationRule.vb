' Validates a file name given either as a NombreFicheroFileInfo or as a System.IO.FileInfo, and
' works as a WPF ValidationRule or through a direct call. Every public Validate path goes through
' AuxFuncionValidadora, which first turns the input into a FileInfo and then runs a chain of
' checks that stop early on the first error. The checks cover null input, empty, blank or overlong
' full names, device names, and forbidden characters in the folder, the name and the extension.
' All errors go into one list, which becomes the text of a single ValidationResult. That result is
' stored in ResultadoValidacion, so IsValid reports the outcome of the most recent call until
' Dispose clears it.
Imports System.Windows.Controls
Imports System.Globalization
Imports System.IO

Namespace NomFic
<Serializable>
Public Class NombreFicheroFileInfoValidationRule : Inherits System.Windows.Controls.ValidationRule : Implements IDisposable

#Region "Constructor"
    Public Sub New()

        ' The result starts out invalid, so IsValid returns False until Validate has run at least
        ' once.
        ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] no ejecutado")

    End Sub ' New
#End Region

#Region "Factory estaticos"
    Public Shared Function CreateNew() As NombreFicheroFileInfoValidationRule
        Return New NombreFicheroFileInfoValidationRule()
    End Function

#End Region

#Region "MEGA proceso de validación"

    ''' <summary>
    ''' Overload for code outside a binding; the current culture only affects how the conversion
    ''' error messages are written.
    ''' </summary>
    Public Overloads Function Validate(ByVal paramNombreFileInfo As FileInfo) As ValidationResult

        Return Me.Validate(paramNombreFileInfo, CultureInfo.CurrentCulture)

    End Function

    ''' <summary>
    ''' Also returns False after Dispose, because Dispose sets ResultadoValidacion to Nothing.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get

            If Me.ResultadoValidacion Is Nothing Then
                Return False
            End If

            Return Me.ResultadoValidacion.IsValid
        End Get
    End Property

    Public Property ResultadoValidacion As ValidationResult
    ''' <summary>
    ''' Entry point used by the WPF binding engine; keeping the result in ResultadoValidacion lets
    ''' callers read IsValid later without validating again.
    ''' </summary>
    Public Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult

        ' Lanzo la función validadora
        Me.ResultadoValidacion = AuxFuncionValidadora(paramValue, paramCultureInfo)

        ' Devuelvo el resultado de la función validadora  
        Return Me.ResultadoValidacion

    End Function

    ''' <summary>
    ''' Each stage runs only while the error list is empty, so a failure in one stage skips all
    ''' later stages; the one exception is the 260-character check, after which the breakdown and
    ''' character checks still run.
    ''' </summary>
    Private Function AuxFuncionValidadora(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult

        '------------------------------------------------------------------------------------

        ' Inicializo la variable que devuelvo de la función validadora 
        Dim _res As ValidationResult = ValidationResult.ValidResult

        ' Creo una lista de errores vacía y 4 variables más
        Dim _listaErrores As New List(Of String)
        ' The four parts stay empty unless the breakdown runs, so a report for an early failure
        ' shows empty brackets for them.
        Dim _unidad As String = String.Empty
        Dim _ruta As String = String.Empty
        Dim _nombre As String = String.Empty
        Dim _extension As String = String.Empty

        ' Taco de comprobaciones PREVIAS
        If paramCultureInfo Is Nothing Then
            ' A null culture falls back to the current culture instead of failing the StringWriter
            ' calls below.
            paramCultureInfo = CultureInfo.CurrentCulture
        End If

        ' Aquí no perdonamos... y no se puede dar un valor [NULL] en esta función
        If paramValue Is Nothing Then
            ' With a null input, the type checks and file-name checks all need an empty error list
            ' and are skipped, so the report contains this message only.
            _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: El nombre del fichero NO PUEDE tener un valor [NULL]"}")
        End If


        Dim _nombreFicheroFileInfo As FileInfo = Nothing

#Region " == Convierto [paramValue] --> en              _nombreFicheroFileInfo  == "

        Dim _nfFI As NombreFicheroFileInfo

        ' Compruebo que puedo aplicar la rula de validación
        If _listaErrores.Count = 0 Then

            ' Reestablezco
            _nfFI = NombreFicheroFileInfo.CreateNew()

            ' 1ª - compruebo que puedo aplicar la rula de validación
            If paramValue.GetType() = GetType(NombreFicheroFileInfo) Then

                ' Ok ... lo convierto
                Try
                    _nfFI = CType(paramValue, NombreFicheroFileInfo)
                    ' The FileInfo to validate comes from the wrapper's
                    ' ValorEntradaNombreFicheroFI, not from the wrapper itself.
                    _nombreFicheroFileInfo = _nfFI.ValorEntradaNombreFicheroFI
                Catch ex As Exception
                    Using writer As New StringWriter(paramCultureInfo)
                        writer.WriteLine("Validador Nombre de Fichero")
                        writer.WriteLine("Problemas de conversión")
                        writer.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser del tipo [NombreFicheroFileInfo]")
                        writer.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [NombreFicheroFileInfo]")
                        writer.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                        writer.WriteLine("Problema: {0}", ex.Message)
                        writer.Flush()
                        _listaErrores.Add(writer.ToString())
                    End Using
                End Try
            End If

            ' The second attempt runs only when the first one produced no FileInfo, either because
            ' the type differed or because the wrapper held Nothing.
            If _nombreFicheroFileInfo Is Nothing Then
                ' 2ª - Compruebo si [paramValue] es un [FileInfo]
                If paramValue.GetType() = GetType(FileInfo) Then
                    ' Ok ... lo convierto
                    Try
                        _nombreFicheroFileInfo = CType(paramValue, FileInfo)
                    Catch ex As Exception
                        Using writer As New StringWriter(paramCultureInfo)
                            writer.WriteLine("Validador Nombre de Fichero")
                            writer.WriteLine("Problemas de conversión")
                            writer.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser del tipo [System.IO.FileInfo]")
                            writer.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [System.IO.FileInfo]")
                            writer.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                            writer.WriteLine("Problema: {0}", ex.Message)
                            writer.Flush()
                            _listaErrores.Add(writer.ToString())
                        End Using
                    End Try
                End If
            End If
        End If
        ' This is the general message for any non-null input that did not become a FileInfo; when
        ' a conversion exception was already recorded above, this message is added as a second
        ' entry.
        If _nombreFicheroFileInfo Is Nothing AndAlso paramValue IsNot Nothing Then
            Using writer As New StringWriter(paramCultureInfo)
                writer.WriteLine("Problemas de conversión")
                writer.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser sel tipo [NombreFicheroFileInfo] o del tipo [System.IO.FileInfo] ")
                writer.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                writer.Flush()
                _listaErrores.Add(writer.ToString())
            End Using

        End If
#End Region

#Region " == Lanzo la validación == "

        ' Nombre del directorio                   Ejemplo
        ' unidad/::/fichero                      [ c:\ - temporal.exe ]
        ' directorio/directorio/fichero          [ C:\Windows\temp\prueba ]

        If _listaErrores.Count = 0 Then

            ' NombreFicheroFileInfo
            If _nombreFicheroFileInfo Is Nothing Then
                _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: Parámetro Nombre fichero (FileInfo) con valor [NULL]"}")
            End If


            '  Valor de entrada vacío {ArgumentException} si Val = cadena vacía
            If _listaErrores.Count = 0 Then
                If _nombreFicheroFileInfo.FullName.Length < 1 Then
                    _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: Nombre de fichero es una cadena vacía [EMPTY] [ArgumentException]"}")
                End If
            End If

            ' Valor de entrada con sólo uno o más carácteres de espacio en blanco  [ArgumentException]
            If _listaErrores.Count = 0 Then
                If String.IsNullOrWhiteSpace(_nombreFicheroFileInfo.FullName) Then
                    _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: Nombre de fichero es una cadena de espacios [PathTooLongException]"}")
                End If
            End If

            ' (260 caracteres -1)
            If _listaErrores.Count = 0 Then
                ' Names of 259 characters pass; a length of exactly 260 or more is rejected.
                If _nombreFicheroFileInfo.FullName.Length >= 260 Then
                    _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: Nombre de fichero es una cadena que tiene mas de 260 caracteres [NotSupportedException]"}")
                End If

#Region " ==== Desglose de [NombreFicheroFileInfo] "
                ' Desglose de!
                _unidad = Path.GetPathRoot(_nombreFicheroFileInfo.FullName)
                ' DirectoryName is Nothing for a root such as C:\, so the folder falls back to an
                ' empty string and the loops below have nothing to scan.
                _ruta = If(_nombreFicheroFileInfo.DirectoryName, String.Empty)
                ' Removing the root gives the folder without the drive. For example, for
                ' C:\Windows\temp\prueba.txt the root is C:\ (3 characters), so C:\Windows\temp
                ' becomes Windows\temp, the name is prueba and the extension is .txt.
                If Not String.IsNullOrWhiteSpace(_unidad) AndAlso _ruta.Length >= _unidad.Length Then
                    _ruta = _ruta.Remove(0, _unidad.Length)
                End If
                _nombre = Path.GetFileNameWithoutExtension(_nombreFicheroFileInfo.FullName)
                _extension = Path.GetExtension(_nombreFicheroFileInfo.FullName) ' (Con punto) yo se lo quito para que no me de coña el validador! que si el usuario me lo pone bieeen, y si no me lo apaño por detrás  

                ' Contenido de la RUTA

                ' Nombres no permitidos en la RUTA, por nombres de dispositivo
                If _ruta.Equals("AUX", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _ruta.Equals("CON", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _ruta.Equals("COM1", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _ruta.Equals("COM2", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _ruta.Equals("LPT1", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _ruta.Equals("LPT2", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _ruta.Equals("LPT3", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _ruta.Equals("LPT4", StringComparison.CurrentCultureIgnoreCase) Then
                    _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: No se pueden usar nombres de dispositivo en la RUTA del fichero [ArgumentException]"}")
                End If

                ' Nombre no permitidos, por nombres de dispositivo
                If _nombre.Equals("AUX", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _nombre.Equals("CON", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _nombre.Equals("COM1", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _nombre.Equals("COM2", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _nombre.Equals("LPT1", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _nombre.Equals("LPT2", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _nombre.Equals("LPT3", StringComparison.CurrentCultureIgnoreCase) _
                        OrElse _nombre.Equals("LPT4", StringComparison.CurrentCultureIgnoreCase) Then
                    _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: No se pueden usar nombres de dispositivo en el NOMBRE del fichero [ArgumentException]"}")
                End If

                Dim _arrayCarMaloDeNombres As Char() ' NOMBRE del fichero
                Dim _arrayCarMalosRuta As Char() ' Recorrer la Ruta (pueden ser los mismos y también pueden no ser los mismos!)
                Dim _arrayCarInvalidosNativos As Char() ' Velados a través de otro método (Windows)
                Dim _arrayCarInvalidosNativosNombre As Char() ' Velados a través de otro método (Windows) para el NOMBRE


#Region "== Cargo los Arrays de pueden ser los mismos y también pueden no ser los mismos =="
                ' The backslash is not in this list, so the separators left in the folder do not
                ' count as errors; a dot is in the list, so a folder such as mis.datos is
                ' rejected.
                _arrayCarMalosRuta = {">"c, "<"c, ":"c, "'"c, """"c, "?"c, "*"c, "."c, "~"c, "#"c, "%"c, "&"c, "¿"c, "¡"c, "!"c}
                ' Because the dot is forbidden in the name, a file such as informe.v2.txt fails:
                ' its name without the extension is informe.v2.
                _arrayCarMaloDeNombres = {"'"c, """"c, "/"c, "\"c, "."c, "~"c, "#"c, "%"c, "&"c, "¿"c, "¡"c, "!"c}
                _arrayCarInvalidosNativos = Path.GetInvalidPathChars()
#End Region

                ' Each occurrence is checked against both lists and logged separately, so a
                ' repeated character gives repeated messages, and a character present in both
                ' lists gives one (a) and one (b) entry.
                For Each _carS As Char In _ruta
                    For Each _carN As Char In _arrayCarInvalidosNativos
                        If Char.Equals(_carS, _carN) Then
                            ' Each entry shows the character and its code as four hex digits; for
                            ' example, # is shown as 0023.
                            _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: RUTA..... (a), carácter no valido encontrado"} {$" [ ({_carN:c}) -- ({ Convert.ToInt32(_carN):X4}) ]"}")
                        End If
                    Next
                    For Each _carN As Char In _arrayCarMalosRuta
                        If Char.Equals(_carS, _carN) Then
                            _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: RUTA..... (b), carácter no valido encontrado"} {$" [ ({_carN:c}) -- ({ Convert.ToInt32(_carN):X4}) ]"}")
                        End If
                    Next
                Next

                ' The name and the extension are checked against the native file-name list, which
                ' is stricter than the path list used for the folder.
                _arrayCarInvalidosNativosNombre = Path.GetInvalidFileNameChars()

                For Each _carS As Char In _nombre
                    For Each _carN As Char In _arrayCarInvalidosNativosNombre
                        If Char.Equals(_carS, _carN) Then
                            _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: NOMBRE de fichero (a), carácter no valido encontrado"} {$" [ ({_carN:c}) -- ({ Convert.ToInt32(_carN):X4}) ]"}")
                        End If
                    Next
                    For Each _carN As Char In _arrayCarMaloDeNombres
                        If Char.Equals(_carS, _carN) Then
                            _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: NOMBRE de fichero (b), carácter no valido encontrado"} {$" [ ({_carN:c}) -- ({ Convert.ToInt32(_carN):X4}) ]"}")
                        End If
                    Next
                Next

                ' The leading dot is removed before scanning; otherwise the dot in the forbidden
                ' list would make every extension fail.
                If _extension.StartsWith("."c) Then
                    _extension = _extension.Remove(0, 1)
                End If
                For Each _carS As Char In _extension
                    For Each _carN As Char In _arrayCarInvalidosNativosNombre
                        If Char.Equals(_carS, _carN) Then
                            _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: EXTENSION (a), carácter no valido encontrado"} {$" [ ({_carN:c}) -- ({ Convert.ToInt32(_carN):X4}) ]"}")
                        End If
                    Next
                    For Each _carN As Char In _arrayCarMaloDeNombres
                        If Char.Equals(_carS, _carN) Then
                            _listaErrores.Add($"{"Validador Nombre de Fichero"} -- {"ERROR - Regla de negocio: EXTENSION (b), carácter no valido encontrado"} {$" [ ({_carN:c}) -- ({ Convert.ToInt32(_carN):X4}) ]"}")
                        End If
                    Next
                Next

#End Region
            End If

        End If
#End Region

#Region " == Mensajería del resultado de la validación"
        ' Reset del resultado de la validación    
        _res = New ValidationResult(True, String.Empty) ' No hace falta un mensaje de error pues Ok!
        ' Mira a la lista ... si hay errores... he saltado en el proceso
        If _listaErrores.Count > 0 Then
            ' The summary is always written with the current culture, whatever culture was passed
            ' to Validate.
            Using writer As New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                writer.WriteLine("Validación de un NOMBRE DE FICHERO ")
                ' The full name line is written even when the conversion failed, so the report
                ' always has the same layout.
                If _nombreFicheroFileInfo Is Nothing Then
                    writer.WriteLine("{0,-15} [{1}]", "Nombre Completo", "Tiene un valor NULL")
                Else
                    writer.WriteLine("{0,-15} [{1}]", "Nombre Completo", _nombreFicheroFileInfo.FullName)
                End If
                writer.WriteLine("Desglose")
                writer.WriteLine("{0,-15} [{1}]", "Unidad ......... ", _unidad)
                writer.WriteLine("{0,-15} [{1}]", "Ruta ........... ", _ruta)
                writer.WriteLine("{0,-15} [{1}]", "Nombre (Sin Ext) ", _nombre)
                writer.WriteLine("{0,-15} [{1}]", "Extensión....... ", _extension)

                ' The heading is singular only when there is exactly one error.
                If _listaErrores.Count = 1 Then
                    writer.WriteLine("Problema encontrado")
                Else
                    writer.WriteLine("Problemas encontrados")
                End If

                For Each _i As String In _listaErrores
                    writer.WriteLine(_i)
                Next
                writer.Flush()
                ' The whole report, with the breakdown and every error line, becomes the
                ' ErrorContent of an invalid result; with no errors the result is valid with an
                ' empty message.
                _res = New ValidationResult(False, writer.ToString())
            End Using
        End If
#End Region

        Return _res


    End Function
#End Region

#Region " == IDisposable Support =="
    ''' <summary>
    ''' Set once during disposal and never reset; a second call to Dispose does nothing.
    ''' </summary>
    Private campoDisposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        ' Tells the garbage collector not to run a finalizer, because cleanup has already happened
        ' here.
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            ' Cleanup only happens on the explicit Dispose path; a call with False leaves the
            ' object unchanged.
            If paramQuienMeLLama Then
                ' Libero recursos gestionados (objetos gestionados a los que llama explícitamente)
                campoDisposedValue = True

                If Not ResultadoValidacion Is Nothing Then
                    ' Clearing the stored result makes IsValid return False from now on.
                    ResultadoValidacion = Nothing
                End If


                ' Los objetos no gestionados
                MyBase.Finalize()

            End If
        End If
    End Sub
#End Region


End Class ' NombreFicheroFileInfoValidationRule
End Namespace
