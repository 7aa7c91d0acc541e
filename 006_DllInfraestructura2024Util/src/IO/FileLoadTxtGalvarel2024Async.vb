' Reads a whole text file asynchronously into a string, using either the instance's current
' Codificacion or an encoding passed in. Both overloads follow the same path: check the arguments,
' open the file read-only, read it to the end, and only then store the file and the text in the
' instance's properties. Any failure while opening or reading is rethrown as a FileLoadException
' that carries the file, the encoding, the original message and the original exception. These
' methods are what ExecuteTrabajo runs on a pool thread and waits on.
Imports System.IO
Imports System.Text
Imports System.Threading.Tasks


Namespace IO
    Partial Public Class FileLoadTxtGalvarel2024


#Region "Propiedades "

#Region "ANOTACIONES GALVAREL "

#End Region


#Region "Anotaciones GALVAREL"

#End Region

#Region "Propiedades ONE WAY "
#End Region

#Region "Propiedades BE TWO WAY"
#End Region

#Region "Public Methods "
#End Region

#End Region

#Region "EventHandlers "

#End Region

#Region "Manejo de Objetos  "

#End Region

#Region "Metodos Ejecutar un comando  "

#Region "Methods"

        ''' <summary>
        ''' Realiza la lectura asíncrona de un fichero de texto con un Stream y TexReader,
        ''' usando la codificación actual de la instancia
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Fichero tipo FileInfo que se lee</param>
        ''' <returns>La cadena de Texto Leida</returns>
        Public Async Function LoadFileAsync(paramNombreFicheroFileInfo As FileInfo) As Threading.Tasks.Task(Of String)

            ' Because the function is Async, this exception is not thrown at the call itself. It
            ' is stored in the returned Task and comes out only when the caller awaits the task or
            ' reads its Result.
            If paramNombreFicheroFileInfo Is Nothing OrElse Me.Codificacion Is Nothing Then
                Throw New FileLoadException(paramNombreFicheroFileInfo,
                                            Nothing,
                                            Me.Codificacion,
                                            "Los parámetros de entrada no pasan el control",
                                            New ArgumentNullException(
                                                paramName:="paramNombreFicheroFileInfo",
                                                message:="Problemas con los parámetros"
                                                ))
            End If
            Dim VariableIntermediaTextoLeido As String = String.Empty

            Try

                ' With FileMode.Open, a missing file fails here and ends up wrapped by the Catch.
                ' FileShare.Read still lets other readers open the file, but writers are refused
                ' while it is open.
                Using fs As FileStream = New FileStream(paramNombreFicheroFileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    ' Passing True lets a byte order mark override the encoding. For example, a
                    ' file that starts with a UTF-8 BOM is decoded as UTF-8 even if Codificacion
                    ' is Encoding.Default.
                    Using tr As New StreamReader(fs, Me.Codificacion, True)
                        ' The continuation after this Await may run on a different thread. The
                        ' stream and the reader are closed before the properties below are
                        ' touched.
                        VariableIntermediaTextoLeido = Await tr.ReadToEndAsync()
                    End Using
                End Using

                ' These properties are set only after a successful read, so a failed read leaves
                ' the previous file and text in place. The setter copies the FileInfo and raises
                ' NombreFicheroChanged only when FullName differs.
                Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                Me.ValorSalidaTextoLeidoDelFichero = VariableIntermediaTextoLeido

                Return VariableIntermediaTextoLeido

            Catch ex As Exception

                ' ex.Message is passed as the message and ex as the inner exception, so the
                ' original cause stays reachable.
                Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, Me.Codificacion, ex.Message, ex)

            End Try

        End Function

        ''' <summary>
        ''' Realiza la lectura asíncrona de un fichero de texto con un Stream y TexReader,
        ''' usando la codificación indicada
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Fichero tipo FileInfo que se lee</param>
        ''' <param name="paramCodificacion">Codificación con la que se lee el fichero</param>
        ''' <returns>La cadena de Texto Leida</returns>
        Public Async Function LoadFileAsync(paramNombreFicheroFileInfo As FileInfo, paramCodificacion As System.Text.Encoding) As Threading.Tasks.Task(Of String)

            ' This overload uses paramCodificacion only for this read. It never changes the
            ' instance's Codificacion property.
            If paramNombreFicheroFileInfo Is Nothing OrElse paramCodificacion Is Nothing Then
                Throw New FileLoadException(paramNombreFicheroFileInfo,
                                            Nothing,
                                            paramCodificacion,
                                            "Los parámetros de entrada no pasan el control",
                                            New ArgumentNullException(
                                                paramName:="paramNombreFicheroFileInfo",
                                                message:="Error en la lectura asíncrona de un texto de un fichero"
                                                ))
            End If
            Dim VariableIntermediaTextoLeido As String = String.Empty

            Try

                Using fs As FileStream = New FileStream(paramNombreFicheroFileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using tr As New StreamReader(fs, paramCodificacion, True)
                        ' The BOM rule above applies here too: a byte order mark wins over
                        ' paramCodificacion.
                        VariableIntermediaTextoLeido = Await tr.ReadToEndAsync()
                    End Using
                End Using

                Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                Me.ValorSalidaTextoLeidoDelFichero = VariableIntermediaTextoLeido

                Return VariableIntermediaTextoLeido

            Catch ex As Exception

                Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, paramCodificacion, ex.Message, ex)

            End Try

        End Function

#End Region

#End Region


#Region "IDisposable Support"

#End Region

    End Class

End Namespace
