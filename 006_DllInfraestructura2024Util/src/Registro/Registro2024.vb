' Stores one text value per call under HKEY_CURRENT_USER\Landavel32\<module name>, using a local
' timestamp as the value name. WriteEnRegistro opens or creates both keys and writes the value.
' When a key cannot be created or any call fails, one of three private helpers builds a multi-line
' report, passes it to LogErrorEnInfraestructura2024 and to a LogAplicacion2020 named after the
' module, and then throws. The helpers run inside the Try, so a key failure first throws from
' ErrorCreacionClave or ErrorCreacionSubClave. That exception is caught, reported a second time,
' and reaches the caller as the ArgumentException from ErrorAlEscribirEnElRegistro.
Imports System
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.Log

Namespace Registro

    Public Class Registro2024

        ''' <summary>
        ''' Protected, so only derived types can create an instance; every member shown is Shared
        ''' and is called on the class itself.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Escribe en el Registro de windows, en HKEY_CURRENT_USER
        ''' </summary>
        ''' <param name="paramTexto">Texto o valor a escribir en el
        ''' Registro de Windows</param>
        ''' <returns>Todo correcto = verdadero, 
        ''' en cualquier otro caso = falso
        ''' </returns>
        Public Shared Function WriteEnRegistro(ByVal paramTexto As String) As Boolean

            ' Null, empty or whitespace-only text is rejected before any registry access. This
            ' throw sits outside the Try, so it is written to neither log.
            If String.IsNullOrWhiteSpace(paramTexto) Then
                Throw New System.ArgumentNullException("paramTexto",
                                                        "El parámetro que contiene la descripción del error es NULL")
            Else
                Try

                    ' CreateSubKey opens the key when it already exists and creates it otherwise;
                    ' a Nothing result is handled just below.
                    Using myKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Landavel32")

                        If (myKey Is Nothing) Then
                            ' No se ha podido crear la Clave acorde al 
                            ' el funcionamiento propio de  [Registry.CurrentUser.CreateSubKey]
                            ' es mejor cerrar
                            ErrorCreacionClave()
                            Return False
                        Else

                            ' The subkey is named after the module that contains this code, with
                            ' its extension removed, not after the application that calls it.
                            Dim landavelClave As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                            Dim ahora As DateTime = DateTime.Now
                            ' The value name comes from local time even though it ends in Z; for
                            ' example 14:07:09 with 42 ms gives the tail "T14:07:09:042Z". Two
                            ' calls within the same millisecond produce the same name, so SetValue
                            ' replaces the earlier text.
                            Dim cadFecha As String = String.Format("{0:0000}/{1:00}/{2:00}T{3:00}:{4:00}:{5:00}:{6:000}Z",
                                                            ahora.Year,
                                                            ahora.Month,
                                                            ahora.Day,
                                                            ahora.Hour,
                                                            ahora.Minute,
                                                            ahora.Second,
                                                            ahora.Millisecond)
                            ' The subkey is created or opened with default permission checks and
                            ' default options, so it persists like any other key under the current
                            ' user.
                            Using key = myKey.CreateSubKey(landavelClave, Microsoft.Win32.RegistryKeyPermissionCheck.Default, Microsoft.Win32.RegistryOptions.None)
                                If key Is Nothing Then
                                    ErrorCreacionSubClave(landavelClave)
                                    Return False
                                Else

                                    ' Almacena un string
                                    key.SetValue(cadFecha, paramTexto, Microsoft.Win32.RegistryValueKind.String)
                                    key.Close()
                                    myKey.Close()
                                End If
                            End Using
                        End If
                    End Using
                Catch ex As System.Exception
                    ' Every exception lands here, including the ArgumentNullException thrown by
                    ' the two key helpers. This helper ends by throwing an ArgumentException,
                    ' which then leaves WriteEnRegistro.
                    ErrorAlEscribirEnElRegistro(ex)
                    Return False
                End Try
                ' Reached only when SetValue and both Close calls finished without throwing.
                Return True
            End If
        End Function

        ' Avisando de error 

        ''' <summary>
        ''' Avisa de un error al escribir en el Registro de Windows
        ''' </summary>
        ''' <param name="ex">Excepción producida</param>
        Private Shared Sub ErrorAlEscribirEnElRegistro(ex As System.Exception)

            Dim CadLog As String

            ' The report is assembled in memory first, so the same text goes to both logs and into
            ' the thrown exception.
            Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine()
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' Module name and declaring type name, which here is Registro2024, identify where
                ' the failure was raised.
                sw.WriteLine("ERROR {0} > {1}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.WriteLine("Esta clase se usa para escribir un valor en el registro HKEY_CURRENT_USER:")
                sw.WriteLine("PROBLEMAS")
                sw.WriteLine("----")
                sw.WriteLine("Datos del error")
                sw.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    sw.WriteLine("Problema, el valor de la [system.Exception] recibida es Null")
                Else

                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la [system.Exception] [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString)

                        ' Select Case compares exact runtime types. A derived exception such as
                        ' ArgumentOutOfRangeException falls to Case Else, and the Exception case
                        ' matches only a plain System.Exception. An ArgumentNullException coming
                        ' from ErrorCreacionClave or ErrorCreacionSubClave takes the first branch.
                        Select Case ex.GetType
                            Case GetType(ArgumentNullException)
                                sw.WriteLine("La Clave o la SubClave tiene le valor NULL")
                            Case GetType(System.Security.SecurityException)
                                sw.WriteLine(" El usuario no tiene los permisos necesarios para crear o abrir la clave del Registro")
                            Case GetType(UnauthorizedAccessException)
                                sw.WriteLine("No se puede escribir en el objeto RegistryKey,")
                                sw.WriteLine("porque, por ejemplo, no se abrió como una clave de escritura")
                                sw.WriteLine("o el usuario no tiene los derechos de acceso necesarios")
                            Case GetType(IOException)
                                sw.WriteLine(" El nivel de anidamiento es superior a 510.")
                            Case GetType(Exception)
                                sw.WriteLine("Error del sistema, como la eliminación de la clave")
                                sw.WriteLine("o el intento de crear una clave en la raíz de LocalMachine.")
                            Case Else
                                sw.WriteLine("Error del sistema, no controlado")
                        End Select
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine()
                sw.WriteLine("/ Eof")
                sw.Flush()
                CadLog = sw.ToString
            End Using

            ' Grabas en el LOG de Errores
            LogErrorEnInfraestructura2024.WriteError(CadLog)

            ' Grabas en el LOG de la Aplicación 
            Using miLog2020 As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                ' The single-string constructor gives this log the default extension constant of
                ' LogAplicacion2020. That class holds lines in memory until more than nine are
                ' queued or Close or Flush runs.
                miLog2020.WriteEntryError(CadLog)
            End Using


            ' Always thrown, with the whole report as its message, so the caller sees the same
            ' text that was logged.
            Throw New System.ArgumentException(CadLog)
        End Sub

        ' Imposible crear la Clave principal, "Landavel32"
        Private Shared Sub ErrorCreacionClave()
            ' Called when the Landavel32 key under HKEY_CURRENT_USER cannot be created or opened.
            ' It follows the same build, log and throw sequence as ErrorAlEscribirEnElRegistro.
            Dim CadLog As String
            Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine()
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.WriteLine("Esta clase se usa para escribir un valor en el registro HKEY_CURRENT_USER:")
                sw.WriteLine("PROBLEMAS")
                sw.WriteLine("No se ha podido crear la [Clave], se devuelve un valor NULL")
                sw.WriteLine()
                sw.WriteLine("/ Eof")
                sw.Flush()
                CadLog = sw.ToString
            End Using

            ' Grabas en el LOG de Errores
            LogErrorEnInfraestructura2024.WriteError(CadLog)

            ' Grabas en el LOG de la Aplicación 
            Using miLog2020 As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miLog2020.WriteEntryError(CadLog)
            End Using

            ' The single-string ArgumentNullException constructor takes a parameter name, so the
            ' report ends up in ParamName rather than Message. The Catch in WriteEnRegistro then
            ' receives this exception.
            Throw New ArgumentNullException(CadLog)
        End Sub
        ' Imposible crear la Sub Clave, acorde al nombre de la aplicación MOMENTÁNEAMENTE 
        ' DE 'Landavel32'
        Private Shared Sub ErrorCreacionSubClave(ByVal paramSoloNombreAplicacionString As String)
            ' Called when the per-module subkey cannot be created. The name that was tried is
            ' included in the report.
            Dim CadLog As String
            Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine()
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.WriteLine("Esta clase se usa para escribir un valor en el registro HKEY_CURRENT_USER:")
                sw.WriteLine("PROBLEMAS")
                sw.WriteLine("No se ha podido crear la [Sub Clave], se devuelve un valor NULL")
                sw.WriteLine("El único dato usado es el nombre de la aplicación")

                ' Whitespace-only names are reported as NULL as well, the same as Nothing or
                ' empty.
                If String.IsNullOrWhiteSpace(paramSoloNombreAplicacionString) Then
                    sw.WriteLine(" PROBLEMA - Valor SoloNombreAplicacionString [{0}]", "NULL")
                Else
                    sw.WriteLine("Valor SoloNombreAplicacionString [{0}]", paramSoloNombreAplicacionString)

                End If

                sw.WriteLine()
                sw.WriteLine("/ Eof")
                sw.Flush()
                CadLog = sw.ToString
            End Using

            ' Grabas en el LOG de Errores
            LogErrorEnInfraestructura2024.WriteError(CadLog)

            ' Grabas en el LOG de la Aplicación 
            Using miLog2020 As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miLog2020.WriteEntryError(CadLog)
            End Using

            ' Same constructor as in ErrorCreacionClave, so the report is stored in ParamName. The
            ' exception is then caught and reported again by WriteEnRegistro.
            Throw New ArgumentNullException(CadLog)
        End Sub

    End Class
End Namespace
