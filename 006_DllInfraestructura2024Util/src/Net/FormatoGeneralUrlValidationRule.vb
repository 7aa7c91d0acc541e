Imports System
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Namespace Net

    Public NotInheritable Class FormatoGeneralUrlValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' The first decisive check returns. Order matters because the e-mail and prefix tests
        ''' return valid before the domain test is reached.
        ''' </summary>
        Private Shared Function RealizarLaComprobación(paramTexto As String) As ValidationResult

            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Using elSw As New StringWriter
                    elSw.WriteLine("--------------")
                    elSw.WriteLine("Error [ArgumentNullException]")
                    elSw.WriteLine("Parámetro [paramTexto] con valor NULL")
                    elSw.WriteLine("/Eof")
                    elSw.Flush()
                    Return New ValidationResult(False, elSw.ToString)
                End Using
            End If


            Dim oValidationResult As ValidationResult = ValidationResult.ValidResult


            Try
                Dim UnidadDeTipoUri = New Uri(paramTexto)

                Return New ValidationResult(True, Nothing)

            Catch ex As ArgumentNullException
                Using elSw As New StringWriter
                    elSw.WriteLine("--------------")
                    elSw.WriteLine("Error [ArgumentNullException]")
                    elSw.WriteLine(ex.Message)
                    elSw.WriteLine("/Eof")
                    elSw.Flush()
                    Return New ValidationResult(False, elSw.ToString)
                End Using

            Catch ex As UriFormatException
                'continuamos ejecutando el resto de preguntas
                ' y decidimos si permitimos o no datos que falten
                'por ejemplo... en este caso... permitiríamos direcciones sin .com, ni contrabarra final

            Catch ex As Exception
                Using elSw As New StringWriter
                    elSw.WriteLine("--------------")
                    elSw.WriteLine("Error [Exception]")
                    elSw.WriteLine("Este error no se cual puede ser ni por que")
                    elSw.WriteLine("Valor parámetro [{0}]", paramTexto)
                    elSw.WriteLine("Mensaje del sistema:")
                    elSw.WriteLine(ex.Message)
                    elSw.WriteLine("/Eof")
                    elSw.Flush()
                    Return New ValidationResult(False, elSw.ToString)
                End Using
            End Try


            'Si llegamos aquí, ha habido una excepción [UriFormatException] en el 'Try-Catch'
            'y seguimos comprobando la cadena

            '-----------------------
            'Vamos a buscar si tiene espacios en la cadena
            '-----------------------
            For Each carácter As Char In paramTexto
                ' Reached only after a UriFormatException, for example "example.com" with no
                ' scheme. Only the ASCII space is rejected here; tabs and other whitespace pass.
                If (carácter = " "c) Then
                    Using elSw As New StringWriter
                        elSw.WriteLine("--------------")
                        elSw.WriteLine("Error [UriFormatException]")
                        elSw.WriteLine("Los espacios no están permitidos en las System.Uri,s")
                        elSw.WriteLine("Valor parámetro [{0}]", paramTexto)
                        elSw.WriteLine("/Eof")
                        elSw.Flush()
                        Return New ValidationResult(False, elSw.ToString)
                    End Using
                End If
            Next

            '-----------------------
            'Vamos a buscar si tiene al menos un punto (que es el separador obligatorio de las URI,s)
            '-----------------------
            Dim cuantosPuntosTengo As Integer = 0
            For Each carácter As Char In paramTexto
                If (carácter = "."c) Then
                    cuantosPuntosTengo = cuantosPuntosTengo + 1
                End If
            Next
            ' "localhost" fails here. Past this point, any text containing "@" is accepted as an
            ' e-mail address.
            If (cuantosPuntosTengo = 0) Then
                Using elSw As New StringWriter
                    elSw.WriteLine("--------------")
                    elSw.WriteLine("Error [UriFormatException]")
                    elSw.WriteLine("Una System.Uri, (por construcción) debe tener puntos (.) como separadores de sus partes")
                    elSw.WriteLine("Valor parámetro [{0}]", paramTexto)
                    elSw.WriteLine("/Eof")
                    elSw.Flush()
                    Return New ValidationResult(False, elSw.ToString)
                End Using
            End If

            '-----------------------
            'Vamos a buscar si es email
            '-----------------------
            If (paramTexto.Contains("@"c)) Then
                'Si tiene arroba . . . . y . . . tiene al menos un punto
                If cuantosPuntosTengo >= 1 Then
                    'nuestro criterio será que es una dirección de correo
                    Return New ValidationResult(True, "[Info] Dirección de correo electrónico")
                End If
            End If

            '-----------------------
            'Vamos a buscar si se refiere al web
            '-----------------------
            If paramTexto.ToLower.StartsWith("www.") Then
                Return New ValidationResult(True, "[Info] Tiene el prefijo WWW")
            End If

            '-----------------------
            'Vamos a buscar si se refiere al ftp
            '-----------------------
            If paramTexto.ToLower.StartsWith("ftp.") Then
                Return New ValidationResult(True, "[Info] Tiene el prefijo FTP")
            End If

            '-----------------------
            'Vamos a obtener el Nombre de Dominio de NivelSuperior, 
            'y la clase de turno comprobará si es correcto (o no)
            '-----------------------
            If cuantosPuntosTengo >= 1 Then
                Dim separadorPunto As Char() = {"."c}
                Dim posiciónPunto As Integer = paramTexto.LastIndexOfAny(separadorPunto)

                If (posiciónPunto = -1) Then
                    Return New ValidationResult(False, "[Info] se supone que hay un punto y no lo he localizado")
                Else
                    Dim miTamañoStringNombreDominio As Integer = paramTexto.Length - posiciónPunto
                    ' The substring starts at the last dot and keeps it. For "example.com", the
                    ' position is 7 and the length is 11 - 7 = 4, so ".com" is passed on with the
                    ' dot included.
                    Dim miStringNombreDominio As String = paramTexto.Substring(posiciónPunto, miTamañoStringNombreDominio)

                    Dim oNombreDominio As Boolean = NombreDeDominioDeNivelSuperiorValidationRule.IsValid(miStringNombreDominio)

                    If oNombreDominio Then
                        Return New ValidationResult(True, "[Info] Tiene el Nombre de dominio de nivel superior valido")
                    End If

                End If

            End If

            '-----------------------
            'Si llega hasta aquí, devolvemos el error genérico, es decir
            'no es email,
            'no tiene ni tan siquiera el www 
            '-----------------------
            Using miSw As New StringWriter
                miSw.WriteLine("--------------")
                miSw.WriteLine("[Info]")
                miSw.WriteLine("la cadena no cumple con ningún requisito, simplemente no es una System.Uri")
                miSw.WriteLine("Valor parámetro [{0}]", paramTexto)
                miSw.WriteLine("/Eof")
                miSw.Flush()
                Return New ValidationResult(False, miSw.ToString)

            End Using

        End Function

        ''' <summary>
        ''' Any exception from the checks becomes False.
        ''' </summary>
        Public Shared Function IsValid(paramTexto As String) As Boolean

            Try
                Dim miResultado = RealizarLaComprobación(paramTexto)
                Return miResultado.IsValid

                'los bloqueos Try-Catch los realizamos aquí,
                'pero no en el lugar de origen que nos llamó
            Catch
                Return False
            End Try

        End Function


        ''' <summary>
        ''' Exceptions from the checks, including the top-level domain lookup, become an invalid
        ''' result here carrying the exception message.
        ''' </summary>
        Public Overrides Function Validate(value As Object, cultureInfo As CultureInfo) As ValidationResult

            If (value Is Nothing) Then
                Return New ValidationResult(False, "Problema - Parámetro 'Value' con valor Nothing")
            End If

            Dim miString As String = String.Empty

            Try
                miString = Convert.ToString(value)

                Return RealizarLaComprobación(miString)

                'los bloqueos Try-Catch los realizamos aquí,
                'pero no en el lugar de origen que nos llamó
            Catch ex As Exception
                Using miSw As New StringWriter(cultureInfo)
                    miSw.WriteLine("El Nombre de Dominio de NivelSuperior, no tiene un formato correcto")
                    miSw.WriteLine(ex.Message)
                    miSw.WriteLine("Cadena recibida: [{0}] ", miString)
                    miSw.Flush()
                    Return New ValidationResult(False, miSw.ToString)
                End Using
            End Try

        End Function


        ''' <summary>
        ''' true si ya ha sido liberado, o sea si ya se ha destruido
        ''' </summary>
        Private _disposedValue As Boolean

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return Me._disposedValue
            End Get
        End Property

        ''' <summary>
        ''' No resources are held; this only sets the flag.
        ''' </summary>
        Protected Sub Dispose(quienMeLLama As Boolean)
            If (Not Me._disposedValue) Then
                Me._disposedValue = True

                If (quienMeLLama) Then
                    'liberar recursos administrados
                End If

            End If
        End Sub

        Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
