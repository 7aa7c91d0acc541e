Imports System.IO
Imports System.IO.Path
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Log


Namespace Directorios
    ''' <summary>
    ''' 
    ''' </summary>
    Partial Public NotInheritable Class UtilDirectorios


        ''' <summary>
        ''' Result of RutaExtraerLaUltimaCarpeta. Both parts are Empty when nothing could be split.
        ''' RutaAntesDeLaUltimaCarpeta keeps its trailing separator.
        ''' </summary>
        Public Structure ResultadoRutaSeparadaUltimaCarpetaStruct
            Public Property RutaAntesDeLaUltimaCarpeta As String
            Public Property UltimaCarpeta As String
        End Structure

#Region "RUTA"

        ''' <summary>
        ''' Devuelve el caracter separador de directorios (\) al final de una ruta válida
        ''' </summary>
        ''' <returns>Devuelve una ruta válida con el directorySeparatorChar al final de la ruta</returns>
        ''' <remarks><para>Convierte un arco altDirectorySeparatorChar ( / )
        ''' a un directorySeparatorChar ( \ )
        ''' que funciona en Windows y Unix</para></remarks>
        Public Shared Function RutaAñadirAlFinalElCaracterDirectorySeparatorChar(ByVal paramUnaRuta As String) As String
            ' INICIO
            ' PASO 1
            ' PROTEGER CONTRA ERRORES DEL PROGRAMADOR Y USER USUARIO
            If String.IsNullOrWhiteSpace(paramUnaRuta) Then
                ' Blank input gives Empty instead of an error. This check comes before
                ' RutaNormalizaSeparadores, whose throw on blank input is therefore never reached
                ' from here.
                Return String.Empty
            End If


            ' PASO 2
            ' NORMALIZAR LA RUTA CONVIRTIENDO UTLIMAS / A \
            paramUnaRuta = UtilDirectorios.RutaNormalizaSeparadores(paramUnaRuta)

            ' PASO 3
            ' TRIM
            paramUnaRuta = paramUnaRuta.Trim()


            ' PASO 4
            ' PRIMEROS CARACTERES CORRECTOS
            ' ADELANTE 
            ' SI LA RUTA TIENE MENOS DE TRES CARACTERES NO PUEDE SER COMPLETO
            ' SUPONER (O DEDUCIR INTELIGENTEMENTE)
            Dim resultadoErrorPrimerosCaracteres_string As String
            ' Separators were normalised before trimming, so every later check sees '\' only.
            ' Short inputs of 1 to 3 characters either return a drive root or throw.
            Dim resultadoErrorPrimerosCaracteres_bool As Boolean


            ' SI LENGTH == 1
            '    DEBERIA SER UNA LETRA
            ' SI LENGTH == 2
            '    DEBERIA SER UNA LETRA + [:]
            ' SI LENGTH == 3
            '    DEBERIA SER UNA LETRA + [:] + [\]

            If paramUnaRuta.Length = 1 Then

                ' A single letter is read as a drive and returned as its root in upper case: "d"
                ' gives "D:\". Any other single character throws an ArgumentException whose
                ' message is the text built here.
                Using swMensajeError As System.IO.StringWriter = New System.IO.StringWriter()
                    swMensajeError.WriteLine()
                    swMensajeError.WriteLine("Problemas [Length = 1]")
                    swMensajeError.WriteLine("La ruta tiene un carácter y el formato no es correcto")
                    swMensajeError.WriteLine("Ruta recibida [{0}]",
                                              paramUnaRuta)

                    Try
                        '            LETRA  _ _ _
                        If Char.IsLetter(paramUnaRuta(0)) Then
                            paramUnaRuta = paramUnaRuta.ToUpper()
                            paramUnaRuta = paramUnaRuta & ":" & Path.DirectorySeparatorChar

                            resultadoErrorPrimerosCaracteres_bool = False
                            Return paramUnaRuta
                        Else
                            resultadoErrorPrimerosCaracteres_bool = True
                            swMensajeError.WriteLine("El primer carácter tiene que ser (necesariamente) una letra")
                            ' "/" and "." only add an explanatory line. They still end in the
                            ' exception.
                            If paramUnaRuta(0) = "/"c Then swMensajeError.WriteLine("[/] sistema Unix: especificó una ruta de acceso absoluta en la unidad actual")
                            If paramUnaRuta(0) = "."c Then swMensajeError.WriteLine("[.] es una ruta relativa - que no se permiten porque no se tratan")
                        End If

                    Catch ex As Exception
                        resultadoErrorPrimerosCaracteres_bool = True
                        swMensajeError.WriteLine("Error no previsto")
                        swMensajeError.WriteLine(ex.Message)
                    End Try

                    swMensajeError.WriteLine("/ Eof")
                    swMensajeError.Flush()

                    resultadoErrorPrimerosCaracteres_string = swMensajeError.ToString()

                End Using

                If resultadoErrorPrimerosCaracteres_bool Then
                    ' PONER EL TEXTO DE LA EXCEPCION
                    Throw New ArgumentException(resultadoErrorPrimerosCaracteres_string, "paramUnaRuta")
                End If
            End If

            If paramUnaRuta.Length = 2 Then
                ' SE PUEDEN DAR EN UNA RUTA VÁLIDA
                '            SI LA RUTA DE ACCESO TIENE MENOS DE TRES CARACTERES NO PUEDE SER UNA UNIDD COMPLETA

                Using swMensajeError As System.IO.StringWriter = New System.IO.StringWriter()
                    ' Two characters are accepted only as letter plus colon. ".." and "\\" get
                    ' their own message lines, and anything else throws.
                    swMensajeError.WriteLine()
                    swMensajeError.WriteLine("Problemas [Length = 2]")
                    swMensajeError.WriteLine("La ruta tiene dos caracteres y el formato no es correcto")
                    swMensajeError.WriteLine("Ruta recibida [{0}]",
                                              paramUnaRuta)

                    ' Starts False. Each check runs only if no earlier one failed, so the message
                    ' names a single reason.
                    Dim errorDuran_bool As Boolean

                    Try
                        '  _ _ _ [.]  RUTA RELATIVA
                        If Not errorDuran_bool Then
                            '            _ _ _  ..
                            If paramUnaRuta = ".." Then
                                errorDuran_bool = True
                                swMensajeError.WriteLine("[..] es una ruta relativa - que no se permiten porque no se tratan")
                            End If
                        End If

                        '            _ _ _  \\
                        If Not errorDuran_bool Then
                            '           \\ Es una ruta de acceso windows UNC
                            If paramUnaRuta = "\\" Then
                                errorDuran_bool = True
                                swMensajeError.WriteLine("[\\] Es una ruta de acceso windows UNC - que no se permiten porque no se tratan")
                            End If
                        End If

                        If Not errorDuran_bool Then
                            '           [LETRA] [:] letra:
                            If Char.IsLetter(paramUnaRuta(0)) Then
                                '        _ _ [:]
                                If paramUnaRuta(1) = ":"c Then
                                    ' Case is kept here: "d:" gives "d:\", unlike the
                                    ' single-letter branch, which upper-cases.
                                    paramUnaRuta = paramUnaRuta & Path.DirectorySeparatorChar
                                    errorDuran_bool = False
                                    Return paramUnaRuta
                                Else
                                    '         X [:]
                                    errorDuran_bool = True
                                    swMensajeError.WriteLine("El Segundo carácter tiene que ser los dos puntos (:)")
                                End If
                            Else
                                '           X  [:]
                                errorDuran_bool = True
                                swMensajeError.WriteLine("El primer carácter tiene que ser una letra")
                            End If
                        End If

                    Catch ex As Exception
                        errorDuran_bool = True
                        swMensajeError.WriteLine("Error no previsto")
                        swMensajeError.WriteLine(ex.Message)
                    End Try

                    swMensajeError.WriteLine("/ Eof")
                    swMensajeError.Flush()

                    Dim mensajeError_string As String = swMensajeError.ToString()
                    If errorDuran_bool Then
                        ' PONER EL TEXTO DE LA EXCEPCION
                        Throw New ArgumentException(mensajeError_string, "paramUnaRuta")
                    End If
                End Using ' swMensajeError
            End If

            If paramUnaRuta.Length = 3 Then
                '            _ _ _ [:]
                '            LETRA   [:] _ _
                '            D   [:] \

                Using swMensajeError As System.IO.StringWriter = New System.IO.StringWriter()
                    ' Three characters must be letter, colon and separator. The root is returned
                    ' unchanged, so "c:\" keeps its case. Because of the earlier normalisation, an
                    ' input "C:/" arrives here as "C:\". A value like "C:x" throws.
                    Dim errorDuran_bool As Boolean

                    Try
                        swMensajeError.WriteLine()
                        swMensajeError.WriteLine("Problemas [Length = 3]")
                        swMensajeError.WriteLine("La ruta tiene tres caracteres y el formato no es correcto")
                        swMensajeError.WriteLine("Ruta recibida [{0}]", paramUnaRuta)

                        '  _ _ _ [..] [../] [..\]  RUTA RELATIVA
                        If Not errorDuran_bool Then
                            '            _ _ _  ../
                            If paramUnaRuta = "../" OrElse paramUnaRuta = "..\" Then
                                errorDuran_bool = True
                                swMensajeError.WriteLine("[../] es una ruta relativa - que no se permiten porque no se tratan")
                            End If
                        End If

                        If Not errorDuran_bool Then
                            '           [LETRA]   [:]  [\ o /]
                            If Char.IsLetter(paramUnaRuta(0)) Then
                                '        [:] _ 
                                If paramUnaRuta(1) = ":"c Then
                                    '   [\ o /] _ _ 
                                    If paramUnaRuta.EndsWith(Path.DirectorySeparatorChar) OrElse paramUnaRuta.EndsWith(Path.AltDirectorySeparatorChar) Then
                                        errorDuran_bool = False
                                        Return paramUnaRuta
                                    Else
                                        errorDuran_bool = True
                                        swMensajeError.WriteLine("El tercer carácter tiene que ser un separador de directorios (/)")
                                    End If
                                Else
                                    '        X  [:]
                                    errorDuran_bool = True
                                    swMensajeError.WriteLine("El Segundo carácter tiene que ser los dos puntos (:)")
                                End If
                            Else
                                '           X  [:]
                                errorDuran_bool = True
                                swMensajeError.WriteLine("El primer carácter tiene que ser una letra")
                            End If
                        End If

                    Catch ex As Exception
                        errorDuran_bool = True
                        swMensajeError.WriteLine("Error no previsto")
                        swMensajeError.WriteLine(ex.Message)
                    End Try

                    swMensajeError.WriteLine("/ Eof")
                    swMensajeError.Flush()

                    Dim mensajeError_string As String = swMensajeError.ToString()
                    If errorDuran_bool Then
                        ' PONER EL TEXTO DE LA EXCEPCION
                        Throw New ArgumentException(mensajeError_string, "paramUnaRuta")
                    End If
                End Using ' swMensajeError
            End If


            ' COMPROBAR QUE NO SEA UNA RUTA DE ACCESO OK DOS
            ' \\?\  _ _ _  _ _ _  _ _ _  [?]
            ' \\.\  _ _ _  _ _ _  _ _ _  [.]
            Dim rutaDeAccesoDOS_substring As String
            ' Only reached with Length of 4 or more, because every shorter input returned or threw
            ' above. Substring(0, 4) relies on that. Paths starting "\\?\" or "\\.\" are rejected.
            rutaDeAccesoDOS_substring = paramUnaRuta.Substring(0, 4)

            '           \\?\ es la ruta de acceso del dispositivo DOS.Todo lo que sigue a "?\" se pasa a la API de Windows con 
            '           el mínimo de cambios posible.
            ' \\?\
            ' \\.\
            If rutaDeAccesoDOS_substring = "\\?\" OrElse rutaDeAccesoDOS_substring = "\\.\" Then
                ' Rutas del dispositivo DOS
                Dim mensajeError_string As String

                Using swMensajeError As System.IO.StringWriter = New System.IO.StringWriter()
                    swMensajeError.WriteLine()
                    swMensajeError.WriteLine("Problemas")
                    swMensajeError.WriteLine("Es una Rutas de acceso de dispositivo DOS (que no se trata)")
                    swMensajeError.WriteLine("Ruta recibida [{0}]", paramUnaRuta)
                    swMensajeError.WriteLine("/ Eof")
                    swMensajeError.Flush()

                    mensajeError_string = swMensajeError.ToString()
                End Using

                ' PONER EL TEXTO DE LA EXCEPCION
                Throw New ArgumentException(mensajeError_string, "paramUnaRuta")
            End If


            ' COMPROBAR QUE NO SEA UN NOMBRE DE DISPOSITIVO
            ' AUX
            ' CON
            ' COM1
            ' COM2
            ' LPT1
            ' LPT2
            ' LPT3
            ' LPT4
            If _
                (
                paramUnaRuta.StartsWith("AUX:", StringComparison.CurrentCultureIgnoreCase) OrElse
                paramUnaRuta.StartsWith("CON:", StringComparison.CurrentCultureIgnoreCase) OrElse
                paramUnaRuta.StartsWith("COM1:", StringComparison.CurrentCultureIgnoreCase) OrElse
                paramUnaRuta.StartsWith("COM2:", StringComparison.CurrentCultureIgnoreCase) OrElse
                paramUnaRuta.StartsWith("LPT1:", StringComparison.CurrentCultureIgnoreCase) OrElse
                paramUnaRuta.StartsWith("LPT2:", StringComparison.CurrentCultureIgnoreCase) OrElse
                paramUnaRuta.StartsWith("LPT3:", StringComparison.CurrentCultureIgnoreCase)
                ) OrElse
               paramUnaRuta.StartsWith("LPT4:", StringComparison.CurrentCultureIgnoreCase) Then
                ' deviceName
                Dim mensajeError_string As String

                ' Only device names at the very start followed by a colon are caught, ignoring
                ' case. "con:\x" throws, while "C:\CON\" passes through.
                Using swMensajeError As System.IO.StringWriter = New System.IO.StringWriter()
                    swMensajeError.WriteLine()
                    swMensajeError.WriteLine("Problemas")
                    swMensajeError.WriteLine("Se ha usado como nombre de directorio un nombre de dispositivo")
                    swMensajeError.WriteLine("como AUX, CON, COM1, COM2, LPT1, LPT2, LPT3, LPT4")
                    swMensajeError.WriteLine("Ruta recibida [{0}]", paramUnaRuta)
                    swMensajeError.WriteLine("/ Eof")
                    swMensajeError.Flush()

                    mensajeError_string = swMensajeError.ToString()
                End Using

                ' PONER EL TEXTO DE LA EXCEPCION
                Throw New ArgumentException(mensajeError_string, "paramUnaRuta")
            End If


            ' EL NOMBRE DE LA RUTA NO TIENE EXTENSION, TIENE QUE TERMINAR CON EL DIRECTORION SEPARATOR CHARACTER
            Try
                ' PASO 5.2
                '           EL NOMBRE DE LA RUTA NO TIENE EXTENSION, TIENE QUE TERMINAR CON EL DIRECTORY SEPARATOR CHARACETE
                Dim extensionString As String
                ' GetExtension reads the last name. A folder whose name contains a dot, such as
                ' "C:\Datos.old", has an extension and is returned without a trailing separator. A
                ' path already ending in '\' has no extension.
                extensionString = System.IO.Path.GetExtension(paramUnaRuta)

                ' PASO 5.3
                '           2A. Es un directorio
                '           Controla el error en el que me quedo en el proceso SqlLocalizaTodosLosDirectorios
                If String.IsNullOrWhiteSpace(extensionString) Then
                    ' PASO 5.3.1
                    ' ES UNA RUTA UN DISPOSITIVO DOS VÁLIDA, AUNQUE NO EXISTA
                    ' SI NO TIENE EL DIRECTORY SEPARATOR CHARACTER
                    ' El nombre de directorio no está considerado como una extensión, lo consideraría como un 
                    ' input change
                    If Not paramUnaRuta.EndsWith(System.IO.Path.DirectorySeparatorChar) _
                        Then paramUnaRuta = paramUnaRuta & System.IO.Path.DirectorySeparatorChar
                End If

            Catch argEx As System.ArgumentException
                Throw

            Catch ex As Exception
                Throw
            End Try

            ' Result ends with exactly the separators it had plus at most one more. "C:\A" gives
            ' "C:\A\", and "C:\A\" is unchanged.
            Return paramUnaRuta
        End Function

        ''' <summary>
        ''' Quita del final el caracter separador de directorios - systemDirectorySeparatoChar que sea
        ''' </summary>
        ''' <param name="paramUnaRuta">Ruta de un directorio</param>
        ''' <returns>La ruta de un directorio sin el directorySeparator</returns>
        Public Shared Function RutaQuitarDelFinalElCaracterDirectorySeparatorChar(ByVal paramUnaRuta As String) As String
            ' INICIO
            ' PROTEGER CONTRA ERRORES DEL PROGRAMADOR Y USER USUARIO
            If String.IsNullOrWhiteSpace(paramUnaRuta) Then
                ' Blank input gives Empty instead of an error.
                Return String.Empty
            End If

            ' TRATAMIENTO DE AREA 
            ' Convierte un arco altDirectorySeparatorChar ( / )  a un directorySeparatorChar (\)

            paramUnaRuta = paramUnaRuta.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)

            ' Paths of three characters or fewer are left alone so a drive root like "C:\" keeps
            ' its separator. Only one trailing separator is removed: "C:\A\\" gives "C:\A\". There
            ' is no trimming, so a trailing space blocks the removal.
            If paramUnaRuta.Length > 3 Then
                If paramUnaRuta.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                    paramUnaRuta = paramUnaRuta.Substring(0, paramUnaRuta.Length - 1)
                End If
            End If

            Return paramUnaRuta
        End Function

        ''' <summary>
        ''' Dada una ruta int. obtiene un resultado de la ultima carpeta
        ''' </summary>
        ''' <param name="paramUnaRuta">ruta completa de un directorio</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function RutaExtraerLaUltimaCarpeta(ByVal paramUnaRuta As String) _
            As ResultadoRutaSeparadaUltimaCarpetaStruct

            Dim paramUnaRutaSinCaracterSeparador As String
            ' Trailing separator removed first so the last separator found is the one before the
            ' last folder. Blank input leaves both parts Empty.
            paramUnaRutaSinCaracterSeparador = RutaQuitarDelFinalElCaracterDirectorySeparatorChar(paramUnaRuta)

            Dim resultado As ResultadoRutaSeparadaUltimaCarpetaStruct
            resultado = New ResultadoRutaSeparadaUltimaCarpetaStruct
            resultado.RutaAntesDeLaUltimaCarpeta = String.Empty
            resultado.UltimaCarpeta = String.Empty

            If Not String.IsNullOrWhiteSpace(paramUnaRutaSinCaracterSeparador) Then
                Dim positionDirectorySeparator As Integer
                positionDirectorySeparator = paramUnaRutaSinCaracterSeparador.LastIndexOf(Path.DirectorySeparatorChar)

                ' No separator at all, as in "Datos", means both parts stay Empty.
                If positionDirectorySeparator <> -1 Then
                    ' PASO 5
                    ' 5A. Tengo que cortar la ruta antes de la última carpeta
                    If positionDirectorySeparator = 2 Then
                        '           D: dos puntos 
                        ' limite
                        '  0 es la inicial
                        '  1 es el siguiente
                        ' CORTAR AREA
                        '  Le quito los dos primeros carácteres - que son la letra de la unidad VOLUMEN y los dos puntos ( : )
                        resultado.RutaAntesDeLaUltimaCarpeta = paramUnaRutaSinCaracterSeparador
                        ' A drive root such as "C:\" (kept whole by the helper) returns itself as
                        ' the part before and Empty as the last folder.
                        resultado.UltimaCarpeta = String.Empty

                        ' "C:\A" splits into "C:\" and "A".
                        If (paramUnaRutaSinCaracterSeparador.Length > 3) Then
                            resultado.RutaAntesDeLaUltimaCarpeta = paramUnaRutaSinCaracterSeparador.Substring(0, positionDirectorySeparator + 1)
                            resultado.UltimaCarpeta = paramUnaRutaSinCaracterSeparador.Substring(positionDirectorySeparator + 1)
                        End If
                    Else
                        ' 5B. Tengo que cortar la ruta antes de la última carpeta
                        resultado.RutaAntesDeLaUltimaCarpeta = paramUnaRutaSinCaracterSeparador.Substring(0, positionDirectorySeparator + 1)
                        ' "C:\A\B\" becomes "C:\A\B", with the separator at index 4, and splits
                        ' into "C:\A\" and "B". A leading separator at index 0, as in "\A", gives
                        ' "\" and "A".
                        resultado.UltimaCarpeta = paramUnaRutaSinCaracterSeparador.Substring(positionDirectorySeparator + 1)
                    End If

                Else
                    ' PASO 4 
                    '        4A. El indice es -1 es porque la ruta sin el directorySeperatorCharacter NO tiene separador de directorios
                    ' Simplemente, no es un directorio. No tiene barra inclinada ni separadores de directorios.
                    ' Por tanto no es una ruta, y no procesan rutas - solo efectuo EL PASO 1
                    resultado.RutaAntesDeLaUltimaCarpeta = String.Empty
                    resultado.UltimaCarpeta = String.Empty
                End If
            End If

            Return resultado
        End Function

        ''' <summary>
        '''  Toma cualquier arco y lo convierta al system directory separator character
        ''' </summary>
        ''' <param name="paramUnaRuta">Una ruta</param>
        ''' <returns>Una ruta en la que se ha cambiado el caracter arco invertido ( / ) al del sistema  ( \ )</returns>
        ''' <remarks>Si en la ruta de entrada no hay ningún arco devuelve la misma ruta</remarks>
        Public Shared Function RutaNormalizaSeparadores(ByVal paramUnaRuta As String) As String
            If String.IsNullOrWhiteSpace(paramUnaRuta) Then
                ' Throws ArgumentNullException for empty and whitespace input as well as Nothing.
                Throw New ArgumentNullException("paramUnaRuta", "(1)No se permiten  nombres de directorios vacíos o nulos")
            End If

            ' Only '/' is changed to '\'. Spacing, case and doubled separators are kept as given.
            Return paramUnaRuta.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)
        End Function


#End Region

    End Class
End Namespace
