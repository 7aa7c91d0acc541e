Imports System.IO
Imports System.Windows.Controls

Namespace Directorios

    ''' <summary>
    ''' Clase compartida para la gestión de directorios
    ''' </summary>
    Partial Public NotInheritable Class UtilDirectorios

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' Inhibir el constructor
        ''' </summary>
        Private Sub New()
        End Sub

#End Region

#Region "RUTA"

        ''' <summary>
        ''' Probar que existe el directorio.
        ''' Si no existe (False - OK) devuelvo el nombre de la ruta inicial + directorySeparatorCharacter
        ''' El nombre de la copia será el nombre de la ruta de entrada si no existe - directorySeparatorCharacter
        ''' Si existe buscaré (añadiedo un número y comprobando hasta que no lo encuentre
        ''' </summary>
        ''' <param name="paramRutaInicialString">Nombre del nuevo directorio de backup que se va a copiar</param>
        ''' <returns>DirectoryInfo</returns>
        ''' <remarks>Si el directorio no existe se devolverá el "OK"
        ''' Si el directorio existe se añadira (número de directorio) y se devolverá el "OK"
        ''' Se le añade el directorySeparatorCharacter
        ''' </remarks>
        Public Shared Function GeneraRutaNuevaParaCopiarElDirectorio(
            ByVal paramRutaInicialString As String) As System.Windows.Controls.ValidationResult


            ' Default result. Every path below replaces it before the return.
            Dim resultadoValidationResul =
                New System.Windows.Controls.ValidationResult(False, "Proceso [Validate] no ejecutado")


            ' PASO 1
            ' PROTEGER CONTRA ERRORES DE USUARIO
            If String.IsNullOrWhiteSpace(paramRutaInicialString) Then
                ' Blank input is reported as a failed result rather than thrown, so callers always
                ' get a ValidationResult back.
                resultadoValidationResul =
                    New System.Windows.Controls.ValidationResult(False,
                                                                 "Regla de negocio: En la ruta de entrada, No se permiten valores NULL, Empty o WhiteSpace")
                Return resultadoValidationResul
            End If


            ' Errors thrown inside, including ArgumentException from the separator helpers for
            ' malformed paths, become a failed result with the message text instead of
            ' propagating.
            Try

                ' PASO 2
                ' SI EL DIRECTORIO TIENE EL CARACTER SEPARADOR DE DIRECTORIOS SE LO QUITO
                paramRutaInicialString = UtilDirectorios.RutaQuitarDelFinalElCaracterDirectorySeparatorChar(paramRutaInicialString)


                ' PASO 4
                ' GENERA y VALIDA la RUTA COPIA

                ' COMPROBAR SI EXISTE EL DIRECTORIO
                ' Si existe (TRUE - NO) buscar un nombre con numero: "nombreDirectorio - copia (9)
                ' Si NO existe (FALSE - OK) se devuelve el directorio ESTA BIEN 

                Dim rutaCopiaComentario As String
                ' The trailing separator was removed first so the suffix lands on the folder name.
                ' "C:\Datos\" gives "C:\Datos - copia", not "C:\Datos\ - copia". A drive root such
                ' as "C:\" keeps its separator because nothing is removed at three characters.
                Dim bucleFinalizado As Boolean = False
                Dim contadorNumeroIntentos As Integer = 0

                ' Attempt 1 tries "<ruta> - copia" and attempt n tries "<ruta> - copia (n)", so
                ' numbering starts at 2. For example: "C:\Datos - copia", then "C:\Datos - copia
                ' (2)", then "C:\Datos - copia (3)".
                Do
                    contadorNumeroIntentos += 1

                    ' PASO 4.1
                    ' Genera el comentario
                    If contadorNumeroIntentos = 1 Then
                        rutaCopiaComentario = " - copia"
                    Else
                        rutaCopiaComentario = String.Format(" - copia ({0})", contadorNumeroIntentos)
                    End If


                    ' PASO 4.2
                    ' GENERA EL TEXTO DE LA RUTA COPIA AUNQUE EXISTA
                    ' A BUSCAR EN EL DIRECTORIO
                    Dim rutaCopiaString As String
                    rutaCopiaString = String.Format("{0}{1}", paramRutaInicialString, rutaCopiaComentario)
                    ' Trim only affects the ends of the whole candidate. The space inside " -
                    ' copia" is kept.
                    rutaCopiaString = rutaCopiaString.Trim()

                    ' Only directories are tested. A file with the candidate name does not count
                    ' as taken. The first free name is returned with a trailing separator as the
                    ' success message.
                    If Not Directory.Exists(rutaCopiaString) Then
                        rutaCopiaString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaCopiaString)
                        resultadoValidationResul = New System.Windows.Controls.ValidationResult(True, rutaCopiaString)
                        bucleFinalizado = True
                    End If

                    ' PASO 4.3
                    ' Proteger contra BUCLE INFINITO que no debería estar en el bucle nunca, pero como protección
                    If Not bucleFinalizado AndAlso contadorNumeroIntentos > 100 Then
                        Dim mensajeProteccionString As String

                        Using swMensajeError As System.IO.StringWriter = New System.IO.StringWriter()
                            swMensajeError.WriteLine()
                            swMensajeError.WriteLine("PROBLEMAS")
                            swMensajeError.WriteLine("Directorio inicial [{0}]", paramRutaInicialString)
                            swMensajeError.WriteLine("El bucle que calcula el numero de la copia no funciona bien")
                            swMensajeError.WriteLine("Se ha detenido después de realizar [100] intentos")
                            swMensajeError.WriteLine("Ultimo directorio Copia [{0}]", rutaCopiaString)
                            swMensajeError.WriteLine("/Eof")
                            swMensajeError.Flush()
                            mensajeProteccionString = swMensajeError.ToString()
                        End Using

                        resultadoValidationResul = New System.Windows.Controls.ValidationResult(False, mensajeProteccionString)
                        bucleFinalizado = True
                    End If

                Loop Until bucleFinalizado

            Catch ex As Exception
                Dim mensajeErrorNoPrevistoString As String

                Using swMensajeError As System.IO.StringWriter = New System.IO.StringWriter()
                    swMensajeError.WriteLine()
                    swMensajeError.WriteLine("ERROR no previsto")
                    swMensajeError.WriteLine("Directorio inicial [{0}]", paramRutaInicialString)
                    swMensajeError.WriteLine("Mensaje de error")
                    swMensajeError.WriteLine("[{0}]", ex.Message)
                    swMensajeError.WriteLine("/Eof")
                    swMensajeError.Flush()
                    mensajeErrorNoPrevistoString = swMensajeError.ToString()
                End Using

                ' The failure text carries the starting path and the exception message. The caller
                ' never receives the exception itself.
                resultadoValidationResul = New System.Windows.Controls.ValidationResult(False, mensajeErrorNoPrevistoString)
            End Try

            Return resultadoValidationResul
        End Function


        ''' <summary>
        ''' Dada una ruta completa valida - Ej. "C:\A-Borrar" y un directorio hijo cualquiera "Mis Documentos" devuelvo el directorio 
        ''' trabajo sin el primera parte del directorio. Es decir quitaría la parte inicial 
        ''' Éste proceso tiene dos pasos
        ''' EL primer paso (1) es letra:V (\) ejemplo D: es menor de letra:V (\) ejemplo C:\ -- false
        ''' La segundo paso (2) es letra:V (\) ejemplo C:\A-Borrar es menor que letra:V (\) ejemplo C:\A-Borrar\MisDocumentos-- false
        ''' letra:V (\) ejemplo C:\A-Borrar\MisDocumentos es MAYOR que letra:V (\) ejemplo C:\A-Borrar\ -- CORRECTO. Quito la parte inicial C:\A-Borrar\ a las dos rutas de entrada 
        ''' La tercera paso (3) es letra:V (\) ejemplo C:\A-Borrar es IGUAL que letra:V (\) ejemplo C:\A-Borrar --false
        ''' </summary>
        ''' <param name="paramDirectorioRaiz"></param>
        ''' <param name="paramDirectorioTrabajo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function QuitarDirectorioInicial(
                                                       ByVal paramDirectorioRaiz As System.IO.DirectoryInfo,
                                                       ByVal paramDirectorioTrabajo As System.IO.DirectoryInfo) As String
            ' PASO Protección contra errores del PROGRAMADOR y los Usurarios
            ' ENTRADA Directorio Raiz
            ' QUE NO ESTE VACIO
            ' QUE NO SEA VALOR NULL
            If paramDirectorioRaiz Is Nothing Then
                ' Both arguments must be non-Nothing with non-blank FullName. Each failure throws
                ' with the name of the offending parameter.
                Throw New ArgumentNullException("paramDirectorioRaiz",
                                                "[QuitarDirectorioInicial] - No se permiten valores NULL")
            End If

            Dim directorioRaizString As String
            ' FullName is absolute, so a relative DirectoryInfo is resolved against the current
            ' directory before any comparison.
            directorioRaizString = paramDirectorioRaiz.FullName

            If String.IsNullOrWhiteSpace(directorioRaizString) Then
                Throw New ArgumentException(
                    "[QuitarDirectorioInicial] - No se permiten valores NULL, Empty o WhiteSpace",
                    "paramDirectorioRaiz")
            End If

            ' PASO Protección contra errores del PROGRAMADOR y los Usurarios
            ' ENTRADA Directorio a Trabajar
            ' QUE NO ESTE VACIO
            ' QUE NO SEA VALOR NULL
            If paramDirectorioTrabajo Is Nothing Then
                Throw New ArgumentNullException("paramDirectorioTrabajo",
                                                "[QuitarDirectorioInicial] - No se permiten valores NULL")
            End If

            Dim directorioTrabajoString As String
            directorioTrabajoString = paramDirectorioTrabajo.FullName

            If String.IsNullOrWhiteSpace(directorioTrabajoString) Then
                Throw New ArgumentException(
                    "[QuitarDirectorioInicial]  - No se permiten valores NULL, Empty o WhiteSpace",
                    "paramDirectorioTrabajo")
            End If


            ' PASO
            ' SI UNO O DOS DIRECTORIOS NO TIENEN EL DIRECTORY SEPARATOR CHARACTER
            ' notepad C:\
            '          C:\A-Borrar
            ' Extension: A-Borrar se la quitó la barra, normalizar esto 
            ' SOLO añado directorio separador al final no quito si se cumplen las siguientes premisas:
            ' 1. - Longitud mayor de 3 caracteres (c:\)
            ' 2. - Que no sea el ultimo caracter el directorio separator character.
            directorioRaizString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(directorioRaizString)

            ' Both paths end with a separator from here on, so matching works on whole folder
            ' names. "C:\A\" is not a prefix of "C:\AB\", although "C:\A" would be a prefix of
            ' "C:\AB".
            directorioTrabajoString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(directorioTrabajoString)


            ' PASO
            ' COMPROBACIÓN Directorio Raíz DTO Directorio Trabajo son distintos
            If String.Equals(directorioRaizString, directorioTrabajoString, StringComparison.InvariantCultureIgnoreCase) Then
                ' Equal ignoring case once both end in a separator, so "C:\A" and "c:\a\" are
                ' rejected here as the same folder.
                Throw New ArgumentException(
                    "[QuitarDirectorioInicial] - El valor de los directorios es el mismo. Son el mismo directorio",
                    "paramDirectorioRaiz")
            End If


            ' PR<OCESAR - PASO 1
            Dim directorioRaiz_Longotud As Integer
            Dim directorioTrabajo_Longitud As Integer

            directorioRaiz_Longotud = directorioRaizString.Length
            directorioTrabajo_Longitud = directorioTrabajoString.Length


            ' PR<OCESAR - PASO 2
            If directorioRaiz_Longotud > directorioTrabajo_Longitud Then
                ' A root with more characters than the working path cannot be its prefix.
                Throw New ArgumentException(
                    "[QuitarDirectorioInicial] - El directorio raíz es mayor (tiene mas caracteres) que el directorio trabajo",
                    "paramDirectorioRaiz")
            End If

            ' PR<OCESAR - PASO 3
            Dim itemRutaTrabajoResultado As String

            ' Same length but different text, because the equal case was already rejected, so the
            ' working path is returned whole.
            If directorioRaiz_Longotud = directorioTrabajo_Longitud Then
                itemRutaTrabajoResultado = directorioTrabajoString
            Else
                ' Worked example: root "C:\A-Borrar\" has 12 characters, and Remove takes 11 from
                ' "C:\A-Borrar\MisDocumentos\", giving "\MisDocumentos\". The result keeps a
                ' leading and a trailing separator.
                Dim indexOf As Integer

                ' PASO 3.1
                ' IndexOf busca la cadena maspeque*a en el mayor
                indexOf = directorioTrabajoString.IndexOf(directorioRaizString, StringComparison.OrdinalIgnoreCase)

                ' Only a match at position 0 strips the root. The search ignores case, like the
                ' check above, so a root that differs only in case is still stripped.
                If indexOf = 0 Then
                    ' indexOf = 0 significa que la cadena a buscar esta al inicio de la cadena inicial
                    ' Ej. 'D:' se encuentra al inicio de 'D:\A-Borrar\MisDocumentos

                    ' PASO 3.2
                    ' Ej. 'D:' se encuentra al inicio de 'D:\A-Borrar\MisDocumentos
                    ' Ej. D: que es menor de longitud (2) que D:\A-Borrar\MisDocumentos (3)
                    '     quito D: de la cadena completa y lo traspasó al item de cadena resultado
                    If directorioTrabajoString.Length = (directorioRaizString.Length - 1) Then
                        ' Ej. 'D'
                        itemRutaTrabajoResultado = String.Empty
                    Else
                        ' PASO 3.3
                        ' Retorno el resto de la cadena y voy del directorio inicial quitando los caracteres que coinciden
                        ' Ej. 'D:\A-Borrar\' se encuentra al final de 'D:\A-Borrar\MisDocumentos
                        itemRutaTrabajoResultado = directorioTrabajoString.Remove(0, (directorioRaizString.Length - 1))
                    End If
                Else
                    ' When the root is not a prefix, the full working path comes back unchanged.
                    ' The result alone does not show whether anything was stripped.
                    itemRutaTrabajoResultado = directorioTrabajoString
                End If
            End If

            Return itemRutaTrabajoResultado
        End Function

#End Region

    End Class
End Namespace
