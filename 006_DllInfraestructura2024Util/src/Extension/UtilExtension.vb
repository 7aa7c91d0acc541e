Namespace Extension
    ''' <summary>
    ''' Extensions are handled as text only. Nothing here touches the file system.
    ''' </summary>
    Public NotInheritable Class UtilExtension

#Region "UTIL EXTENSION"
        Public Const CADENA_PUNTO As Char = "."c


        ''' <summary>
        ''' Inhibicion de construcción
        ''' </summary>
        Private Sub New()
        End Sub

        'ExtensionQuitarElPunto
        ''' <summary>
        ''' Se le quita el punto de principio a la extension
        '''</summary>
        ''' <param name="paramUnaExtension">String que se va a manipular</param>
        ''' <returns>String de entrada sin el caracter PUNTO inicial</returns>
        Public Shared Function ExtensionQuitarElPuntoInicial(ByVal paramUnaExtension As String) As String
            If String.IsNullOrWhiteSpace(paramUnaExtension) Then
                Return String.Empty
            End If

            ' Trimmed before the dot test, so " .txt" gives "txt". Only one leading dot is
            ' removed: "..txt" gives ".txt".
            paramUnaExtension = paramUnaExtension.Trim()

            If paramUnaExtension.StartsWith(CADENA_PUNTO) Then
                paramUnaExtension = paramUnaExtension.Remove(0, 1)
            End If

            Return paramUnaExtension
        End Function

        'ExtensionAñadirElPunto
        ''' <summary>
        ''' Se le añade el punto de principio a la extension
        '''</summary>
        ''' <param name="paramUnaExtension">String que se va a manipular</param>
        ''' <returns>String de entrada con el caracter PUNTO inicial si no lo tenia</returns>
        Public Shared Function ExtensionAñadirElPuntoInicial(ByVal paramUnaExtension As String) As String
            ' Blank input gives Empty with no dot added, so two blank extensions still compare
            ' equal.
            If String.IsNullOrWhiteSpace(paramUnaExtension) Then
                Return String.Empty
            End If

            paramUnaExtension = paramUnaExtension.Trim()

            If Not paramUnaExtension.StartsWith(CADENA_PUNTO) Then
                paramUnaExtension = CADENA_PUNTO & paramUnaExtension
            End If

            Return paramUnaExtension
        End Function


        'CambiarLaExtenxion NombreDeFichero2020
        Public Shared Function CambiarLaExtension(
            ByVal paramNombreCompletoFichero As NomFic.NombreDeFichero2020,
            ByVal paramNuevaExtension As String) As String

            Return System.IO.Path.ChangeExtension(paramNombreCompletoFichero.FullName, paramNuevaExtension)
        End Function

        ''' <summary>
        ''' Cambiar la extension a un fichero pasado como String
        ''' </summary>
        ''' <param name="paramNombreCompletoFichero">ruta válida del fichero ( C: ó letraUnidaVolumen:FileName)</param>
        ''' <param name="paramNuevaExtension">Nueva extensión a poner</param>
        ''' <returns>La ruta del fichero con la nueva extensión</returns>
        Public Shared Function CambiarLaExtension(
            ByVal paramNombreCompletoFichero As String,
            ByVal paramNuevaExtension As String) As String

            ' Path.ChangeExtension accepts the new extension with or without its dot: "a.txt" with
            ' "bak" gives "a.bak". Nothing as the extension removes it.
            Return System.IO.Path.ChangeExtension(paramNombreCompletoFichero, paramNuevaExtension)
        End Function

        ''' <summary>
        ''' Cambiar la extension a un fichero pasado como System.IO.FileInfo
        ''' </summary>
        ''' <param name="paramNombreCompletoFichero">System.IO.FilInfo (C: ó letraUnidaVolumen:FileName)</param>
        ''' <param name="paramNuevaExtension">Nueva extensión a poner</param>
        ''' <returns>La ruta del fichero con la nueva extensión</returns>
        Public Shared Function CambiarLaExtension(
            ByVal paramNombreCompletoFichero As System.IO.FileInfo,
            ByVal paramNuevaExtension As String) As String

            Return System.IO.Path.ChangeExtension(paramNombreCompletoFichero.FullName, paramNuevaExtension)
        End Function

        ''' <summary>
        ''' Compara dos extensiones
        ''' Primero añade (o no) el primer punto de la extensión pasada como parametro
        ''' </summary>
        ''' <param name="item1">Primera extensión a comparar</param>
        ''' <param name="item2">Segunda extensión a comparar</param>
        ''' <returns>TRUE Si son misma extension - False e.o.c</returns>
        Public Shared Function Equals(ByVal item1 As String, ByVal item2 As String) As Boolean
            Try
                ' A dot is added to both sides so "txt" and ".TXT" match. The comparison uses the
                ' current culture, unlike the invariant culture used for folder paths.
                item1 = UtilExtension.ExtensionAñadirElPuntoInicial(item1)
                item2 = UtilExtension.ExtensionAñadirElPuntoInicial(item2)

                Dim resultado As Boolean = String.Equals(
                    item1,
                    item2,
                    StringComparison.CurrentCultureIgnoreCase)

                Return resultado

            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Compara las extensiones de dos ficheros
        ''' Primero quita (o no) el primer punto de la extensión dle fichero pasado como parametro
        ''' </summary>
        ''' <param name="item1">Primera extensión a comparar</param>
        ''' <param name="item2">Segundo extensión a comparar</param>
        ''' <returns>TRUE Si son misma extension - False e.o.c</returns>
        Public Shared Function Equals(ByVal item1 As System.IO.FileInfo, ByVal item2 As System.IO.FileInfo) As Boolean
            Try
                ' The dot stripped here is added back by Equals(String, String), so the outcome
                ' equals comparing Extension ignoring case. A Nothing argument fails on Extension
                ' and returns False, so two Nothing FileInfo items are unequal.
                Dim item1ExtensionSinPunto_string As String = UtilExtension.ExtensionQuitarElPuntoInicial(item1.Extension)
                Dim item2ExtensionSinPunto_string As String = UtilExtension.ExtensionQuitarElPuntoInicial(item2.Extension)

                Dim resultado As Boolean =
                    UtilExtension.Equals(
                        item1ExtensionSinPunto_string,
                        item2ExtensionSinPunto_string)

                Return resultado

            Catch ex As Exception
                Return False
            End Try
        End Function

#End Region

        'ExtensionConPunto
        ''' <summary>
        ''' Dada una cadena válida la devuelve con la extension
        ''' Si no hay extensión ( false ) devuelve una cadena vacía
        '''</summary>
        ''' <param name="paramNombreCompletoFichero">String que se va a manipular, Debe ser unn string válido de nombre de fichero</param>
        ''' <returns>String de entrada quitando todos menos la extensión</returns>
        Public Shared Function ExtensionConPunto(ByVal paramNombreCompletoFichero As String) As String
            If String.IsNullOrWhiteSpace(paramNombreCompletoFichero) Then
                Return String.Empty
            End If

            ' Path.GetExtension includes the dot and takes only the last one: "a.tar.gz" gives
            ' ".gz". A name without a dot gives Empty.
            Return System.IO.Path.GetExtension(paramNombreCompletoFichero)
        End Function

        'ExtensionSinPunto
        ''' <summary>
        ''' Dada una cadena válida la devuelve con la extension
        ''' Si no hay extensión ( false ) devuele una cadena vacía
        '''</summary>
        ''' <param name="paramNombreCompletoFichero">String que se va a manipular, Debe ser unn string válido de nombre de fichero</param>
        ''' <returns>String de entrada quitando todos menos la extensión</returns>
        Public Shared Function ExtensionSinPunto(ByVal paramNombreCompletoFichero As String) As String
            Dim extensionConPuntoString As String

            extensionConPuntoString = UtilExtension.ExtensionConPunto(paramNombreCompletoFichero)

            ' ".gz" becomes "gz". An Empty extension stays Empty.
            Return UtilExtension.ExtensionQuitarElPuntoInicial(extensionConPuntoString)
        End Function

    End Class
End Namespace
