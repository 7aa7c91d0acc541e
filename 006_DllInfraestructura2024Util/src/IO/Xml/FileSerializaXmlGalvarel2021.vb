' Serializes any object to XML in memory with XmlSerializer, optionally rewrites the encoding
' named in the XML declaration, and writes the text through FileSaveTxtGalvarel2024 to the file
' held by the NombreDeFichero2020 base. The caller sets ObjetoQueSeSerializa, can change
' Codificacion (UTF-8 by default), gives the file through a constructor, and then calls
' ExecuteTrabajo, which runs Save. CanExecute reports whether a file, an object and an encoding
' are all present, and raises CanExecuteChanged when that answer changes. Serialization failures
' are rethrown with a diagnostic text built by AuxMontarTextoExcepcion, and the last XML produced
' stays readable through CadenaXml.
Option Strict On
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml.Serialization
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.NomFic

Namespace IO.Xml

    ''' <summary>
    ''' Clase que sirve para serializar un objeto, basado en XML, y grabar los datos serializados en un fichero.
    ''' </summary>
    Public Class FileSerializaXmlGalvarel2021
        Inherits NombreDeFichero2020
        Implements ICommandSencilla

        ''' <summary>
        ''' Raised at the end of Save, only after the file write has returned without throwing; any
        ''' failure propagates before this point, so subscribers never hear about failed saves.
        ''' </summary>
        Public Event TareaFinalizada As EventHandler(Of EventArgs)

        Protected Sub OnTareaFinalizada(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent TareaFinalizada(sender, e)
        End Sub

        ''' <summary>
        ''' Convenience overload that uses this instance as sender and a new empty EventArgs.
        ''' </summary>
        Protected Sub OnTareaFinalizada()
            RaiseEvent TareaFinalizada(Me, New EventArgs())
        End Sub

        ''' <summary>
        ''' Save compares its WebName with UTF-8 to decide whether the XML declaration must be
        ''' rewritten, and passes the same encoding to the file writer so the bytes match the
        ''' declaration; set to Nothing it makes CanExecute return False.
        ''' </summary>
        Public Property Codificacion As System.Text.Encoding = System.Text.Encoding.UTF8

        ''' <summary>
        ''' XmlSerializer is built from this value's runtime type, so the XML follows the actual
        ''' class even when the object is held through a base type.
        ''' </summary>
        Public Property ObjetoQueSeSerializa As Object = Nothing

        ''' <summary>
        ''' Filled by Save before the write, after any declaration rewrite; if serialization throws
        ''' it keeps the value from the previous Save, or Nothing before the first one.
        ''' </summary>
        Private campoCadenaXml As String
        Public ReadOnly Property CadenaXml As String
            Get
                Return campoCadenaXml
            End Get
        End Property

        ''' <summary>
        ''' Protected, so outside code goes through CreateNew or one of the constructors that
        ''' receive the file.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructor que permite crear un objeto y dejarlo inmediatamente listo para trabajar con él
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As FileSerializaXmlGalvarel2021
            Return New FileSerializaXmlGalvarel2021
        End Function

        Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
            MyBase.New(paramNombreFicheroFileInfo)
        End Sub

        Public Sub New(ByVal paramObjNombreFichero As NombreDeFichero2020)
            MyBase.New(paramObjNombreFichero)
        End Sub

        ''' <summary>
        ''' Serialize to xml format using XML persistence.
        ''' </summary>
        ''' <exception cref="System.Runtime.Serialization.SerializationException"></exception>
        Private Sub Save()
            Try
                ' Serialization runs before anything touches the disk, so a serialization error
                ' leaves the target file untouched.
                campoCadenaXml = FileSerializaXmlGalvarel2021.ExecuteCreacionCadenaXml(ObjetoQueSeSerializa)
                ' The serializer declares UTF-8; only another encoding needs the declaration changed.
                If Codificacion IsNot Nothing AndAlso Codificacion.WebName <> Encoding.UTF8.WebName Then
                    Dim documentoXml As New Global.System.Xml.XmlDocument()
                    ' Keeps the serializer's indentation and line breaks so that OuterXml differs
                    ' from the input only in the declaration.
                    documentoXml.PreserveWhitespace = True
                    documentoXml.LoadXml(campoCadenaXml)
                    ' The declaration is only looked for as the first node; when it is not there
                    ' the string is written unchanged. Example: with Encoding.Unicode the WebName
                    ' is "utf-16", so the declaration ends up as encoding="utf-16".
                    Dim declaracion As Global.System.Xml.XmlDeclaration = TryCast(documentoXml.FirstChild, Global.System.Xml.XmlDeclaration)
                    If declaracion IsNot Nothing Then
                        declaracion.Encoding = Codificacion.WebName
                        campoCadenaXml = documentoXml.OuterXml
                    End If
                End If
                ' The writer receives the same Codificacion that was put into the declaration,
                ' keeping the header and the actual bytes in agreement.
                Using objCommand As New FileSaveTxtGalvarel2024
                    objCommand.ValorEntradaNombreFicheroFI = MyBase.NombreFicheroFileInfo
                    objCommand.Codificacion = Codificacion
                    objCommand.ValorEntradaTextoQueSeGraba = campoCadenaXml
                    objCommand.ExecuteTrabajo()
                End Using
                Me.OnTareaFinalizada()
            Catch ex As Exception
                ' A bare Throw rethrows the exception with its original stack trace.
                Throw
            End Try
        End Sub


        ''' <summary>
        '''   Función que serializa y devuelve la cadena xml.
        ''' </summary>
        ''' <param name="paramObjetoQueSeSerializa">
        ''' 
        ''' </param>
        ''' <returns></returns>
        ''' <exception cref="System.Exception">Si hay problemas. Miro el inner
        ''' </exception>
        Private Shared Function ExecuteCreacionCadenaXml(ByVal paramObjetoQueSeSerializa As Object) As String
            ' The null check sits outside the Try, so the ArgumentNullException reaches the caller
            ' directly instead of being wrapped by the generic Catch below.
            FileSerializaXmlGalvarel2021.AuxArgumentNullException(paramObjetoQueSeSerializa)

            Try
                Dim resultado As String

                Using memoryStream As MemoryStream = New MemoryStream
                    Dim xmlSerializer = New XmlSerializer(paramObjetoQueSeSerializa.GetType)
                    xmlSerializer.Serialize(memoryStream, paramObjetoQueSeSerializa)
                    ' Rewinds the stream after writing; without this ReadToEnd would start at the
                    ' end and return an empty string.
                    memoryStream.Seek(0, SeekOrigin.Begin)
                    Using reader As StreamReader = New StreamReader(memoryStream)
                        resultado = reader.ReadToEnd
                    End Using

                End Using
                Return resultado
            Catch ex As SerializationException
                Dim mensajeInner As String
                Using writerInner As StringWriter = New StringWriter
                    writerInner.WriteLine("")
                    writerInner.WriteLine("System.Runtime.Serialization.SerializationException")
                    writerInner.WriteLine("Falla el proceso de Serialización.")
                    writerInner.Flush()
                    mensajeInner = writerInner.ToString
                End Using
                Dim mensaje As String = FileSerializaXmlGalvarel2021.AuxMontarTextoExcepcion(paramObjetoQueSeSerializa, ex, mensajeInner)
                Throw New System.Runtime.Serialization.SerializationException(mensaje, ex)
            Catch ex As Exception
                Dim mensajeInner As String
                Using writerInner As StringWriter = New StringWriter
                    writerInner.WriteLine("")
                    writerInner.WriteLine("system.Exception")
                    writerInner.WriteLine("Error no previsto")
                    writerInner.WriteLine("Falla el proceso de serialización Xml de un objeto en un fichero del disco.")
                    writerInner.Flush()
                    mensajeInner = writerInner.ToString
                End Using
                Dim mensaje As String = FileSerializaXmlGalvarel2021.AuxMontarTextoExcepcion(paramObjetoQueSeSerializa, ex, mensajeInner)
                Throw New System.Exception(mensaje, ex)
            End Try
        End Function


        ''' <summary>
        ''' Performs the same write as the end of Save, but with the file, text and encoding passed
        ''' in instead of taken from the instance.
        ''' </summary>
        Private Shared Sub ExecuteSaveCadenaXml(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo,
                                                ByVal paramCadenaXml As String,
                                                ByVal paramCodificacion As System.Text.Encoding)
            Try
                Using objCommand As New FileSaveTxtGalvarel2024
                    objCommand.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                    objCommand.ValorEntradaTextoQueSeGraba = paramCadenaXml
                    objCommand.Codificacion = paramCodificacion
                    objCommand.ExecuteTrabajo()
                End Using
            Catch ex As Exception
                Throw
            End Try
        End Sub


        Private Shared Sub AuxArgumentNullException(ByVal paramObjetoQueSeSerializa As Object)
            If paramObjetoQueSeSerializa Is Nothing Then
                ' Called with all three values Nothing, the diagnostic text says only that the
                ' object to serialize is null.
                Dim mensaje As String = FileSerializaXmlGalvarel2021.AuxMontarTextoExcepcion(Nothing, Nothing, Nothing)
                Throw New System.ArgumentNullException(mensaje)
            End If
        End Sub


        Private Shared Function AuxMontarTextoExcepcion(
                            ByVal paramObjetoQueSeSerializa As Object,
                            ByVal paramExcepcion As Exception,
                            ByVal paramMensajeAuxiliar As String) As String
            Dim Retorno As String = String.Empty
            Using sw As System.IO.StringWriter = New System.IO.StringWriter()
                sw.Write("ERROR EN:")
                ' GetCurrentMethod refers to this helper itself, so these lines report this module
                ' and this class, while the method label is fixed as "Save" whoever the caller is.
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.Write(">{0}", "Save")
                sw.WriteLine(".")
                sw.WriteLine("Problema detectado: ")
                sw.WriteLine("Falla el proceso de Serialización (Xml).")
                sw.WriteLine("Valores de las variables importantes:")

                If paramObjetoQueSeSerializa Is Nothing Then
                    sw.WriteLine("El [objeto] que se va a serializar tiene un valor Null.")
                Else
                    sw.WriteLine("Objeto [Type]     : [{0}] ", paramObjetoQueSeSerializa.GetType)
                End If

                ' The empty branches skip a blank auxiliary message and a missing exception, so
                ' only the parts that exist are written.
                If String.IsNullOrWhiteSpace(paramMensajeAuxiliar) = True Then
                Else
                    sw.WriteLine(paramMensajeAuxiliar)
                End If


                If paramExcepcion Is Nothing Then
                Else
                    sw.WriteLine("++++")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    sw.WriteLine("Message: [{0}]", paramExcepcion.Message)
                End If
                sw.WriteLine("++++")
                sw.WriteLine("La operación de serialización Xml no puede realizarse ")
                sw.WriteLine(" /Eof")
                sw.Flush()
                Retorno = sw.ToString
            End Using
            Return Retorno
        End Function


        Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

        ''' <summary>
        ''' Starts as True, so the first CanExecute call that returns False raises
        ''' CanExecuteChanged, while a first True raises nothing.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Método necesario para implementar la interface ICommandSencilla
        ''' </summary>
        ''' <returns></returns>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim resultado As Boolean
            If MyBase.NombreFicheroFileInfo Is Nothing Then
                resultado = False
            Else
                If ObjetoQueSeSerializa Is Nothing Then
                    resultado = False
                ElseIf Codificacion Is Nothing Then
                    resultado = False
                Else
                    resultado = True
                End If
            End If
            ' The event fires only when the result differs from the previous call. Readiness is
            ' checked only when CanExecute is called, not when properties change. Example: file
            ' set and object Nothing gives False and raises the event; after the object is
            ' assigned, the next call gives True and raises it again.
            If Object.Equals(campoCanExecuteAnterior, resultado) = False Then
                campoCanExecuteAnterior = resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If
            CanExecute = resultado
        End Function

        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            ' CanExecute is not checked here. A null object ends in ArgumentNullException, and a
            ' missing file or encoding depends on FileSaveTxtGalvarel2024.
            Me.Save()
        End Sub

        ''' <summary>
        ''' Libera los recursos del objeto.
        ''' </summary>
        ''' <remarks>
        ''' https://docs.microsoft.com/es-es/dotnet/standard/garbage-collection/implementing-dispose
        ''' </remarks>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            ' Relies on the base class's IsDisposed; this override sets no flag of its own, so
            ' repeated calls stop here only once MyBase.Dispose has marked the object.
            If Me.IsDisposed = True Then
                Return
            End If
            ' Clearing both references on explicit disposal means CanExecute returns False
            ' afterwards.
            If paramQuienMeLLama = True Then
                'Libero los recursos Managed
                If Codificacion Is Nothing Then
                Else
                    Codificacion = Nothing
                End If
                If ObjetoQueSeSerializa Is Nothing Then
                Else
                    ObjetoQueSeSerializa = Nothing
                End If

            End If

            ' The base is always called with True, whatever value this override received.
            MyBase.Dispose(True)
        End Sub

    End Class


End Namespace
