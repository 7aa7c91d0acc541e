' Builds an exception whose message is a sectioned text report about a failed file-name operation.
' Two private overloads of ComponerMensajeERROR compose the report: one takes a
' NombreDeFichero2020 object and the other takes the raw string. Each public constructor sends its
' arguments through one of them and passes the resulting text, with the inner exception, to the
' base Exception constructor. Every report has the same sections in the same order: a header with
' the class name and local time, the working values, the caller's message, and the inner
' exception's type and message, ending with "/ Eof". Only the object overload reads derived
' properties and the disk, and it guards just the two disk queries.
Option Explicit On
Option Infer On
Option Strict On

Imports System.Globalization
Imports System.IO
Imports System.Reflection


Namespace NomFic

    ''' <summary>
    ''' The message is composed once, at construction, so it shows the object's state and the disk
    ''' state as they were when the error was raised.
    ''' </summary>
    <Serializable()>
    Public Class NombreDeFichero2020Exception : Inherits Exception


        ''' <summary>
        ''' The object overload adds a section of calculated values, but only when the object is
        ''' non-null and holds a FileInfo.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginal As NombreDeFichero2020,
                                                     ByVal paramMessageDeError As String,
                                                     ByVal paramExcepcion As Exception) As String

            Dim mensaje As String
            ' This flag starts as False and is set to True only on the branch where the object
            ' holds a FileInfo, so the calculated-values block below never reads properties of a
            ' Nothing or empty object.
            Dim pasadoControlNulos As Boolean
            ' Fabricar mensaje de error
            Using ms As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                ms.WriteLine("----")
                ' GetCurrentMethod().DeclaringType is the exception class itself, so this line
                ' names NombreDeFichero2020Exception, while the next line names the file class.
                ms.WriteLine("Error [{0}]",
                             MethodBase.GetCurrentMethod().DeclaringType.Name)
                ms.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ms.WriteLine("ERROR en la clase [NombreDeFichero2020]")

                ms.WriteLine("----")
                ms.WriteLine("Valores de trabajo de la clase")
                If paramNombreFicheroOriginal Is Nothing Then ' falta el parametro  paramNombreFicheroOriginal
                    ms.WriteLine("Nombre original  [{0}]", "Nombre original tiene un valor NULL")
                Else
                    ms.WriteLine("Nombre original  [{0}]", "Nombre original esta declarado")

                    ' IsEmpty is True when the internal FileInfo is Nothing, and in that case
                    ' FullName would only return an empty string.
                    If paramNombreFicheroOriginal.IsEmpty Then ' Tiene valor NOthing, y está vacio
                        ms.WriteLine("Nombre original  [{0}]", "Nombre original esta declarado, pero la variable interna FileInfo tiene un valor NULL")

                    Else ' el fichero informado tiene valor y no esta vacio.
                        ms.WriteLine("Nombre original  [{0}]", paramNombreFicheroOriginal.FullName)

                        pasadoControlNulos = True

                    End If

                End If

                If pasadoControlNulos = True Then
                    ms.WriteLine("----")
                    ms.WriteLine("Valores calculados (a modo de información) ")

                    ms.WriteLine("{0,-20} [{1}] ", " FullName", paramNombreFicheroOriginal.FullName)
                    ms.WriteLine("{0,-20} [{1}] ", " Name", paramNombreFicheroOriginal.Name)
                    ms.WriteLine("{0,-20} [{1}] ", " Name sin extensión", paramNombreFicheroOriginal.GetFileNameWithoutExtension)
                    ms.WriteLine("{0,-20} [{1}] ", " Extensión ", paramNombreFicheroOriginal.Extension)
                    ms.WriteLine("{0,-20} [{1}] ", " Extensión sin punto", paramNombreFicheroOriginal.ExtensionSinPunto)
                    ms.WriteLine("{0,-20} [{1}] ", " Ruta ", paramNombreFicheroOriginal.Ruta)
                    ms.WriteLine("{0,-20}  ", "----")

                    ' Exists calls Refresh on the FileInfo, which goes to disk, so it is caught
                    ' here and a failure becomes a "Problema" block instead of replacing the
                    ' exception being built.
                    Try
                        ms.WriteLine("{0,-20} [{1}] ", " Existe en disco", paramNombreFicheroOriginal.Exists)

                    Catch ex As Exception
                        ms.WriteLine("Problema - Se dispara un error al usar la función FileInfo.Exists ")
                        ms.WriteLine(ex.Message)
                        ms.WriteLine("/Eof Problema")
                    End Try

                    Try
                        ' FileInfo.Length throws when the file is not on disk, so a missing file
                        ' is reported as a "Problema" block with the system message rather than as
                        ' a size.
                        ms.WriteLine("{0,-20} [{1}] ", " Length ", paramNombreFicheroOriginal.Length)

                    Catch ex As Exception
                        ms.WriteLine("Problema - Se dispara un error al usar la función FileInfo.Length ")
                        ms.WriteLine(ex.Message)
                        ms.WriteLine("/Eof Problema")
                    End Try

                End If

                ms.WriteLine("----")
                ' A null, empty or whitespace-only caller message is treated as absent.
                If String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    ms.WriteLine("Sin mensaje de error del usuario")
                Else
                    ms.WriteLine("Mensaje de error:")
                    ms.WriteLine(paramMessageDeError)
                End If

                ms.WriteLine("----")
                If paramExcepcion IsNot Nothing Then
                    ms.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        ms.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ms.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    ms.WriteLine("Message del sistema:")
                    ms.WriteLine("{0}", paramExcepcion.Message)
                Else
                    ms.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If

                ms.WriteLine("/ Eof")

                ms.Flush()
                mensaje = ms.ToString()

            End Using


            Return mensaje


        End Function

        ''' <summary>
        ''' The string overload never touches the disk. It only classifies the received text as
        ''' Nothing, empty, whitespace-only or a usable value.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginalString As String,
                                                     ByVal paramMessageDeError As String,
                                                     ByVal paramExcepcion As Exception) As String
            Dim mensaje As String

            ' Fabricar mensaje de error
            Using ms As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                ms.WriteLine("----")
                ms.WriteLine("Error [{0}]",
                             MethodBase.GetCurrentMethod().DeclaringType.Name)
                ms.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ms.WriteLine("ERROR en la clase [NombreDeFichero2020]")

                ms.WriteLine("----")
                ms.WriteLine("Valores de trabajo de la clase")
                ms.WriteLine("ATENCION - el valor recibido en este error es una cadena")

                If paramNombreFicheroOriginalString Is Nothing Then
                    ms.WriteLine("String con el nombre original   [{0}]", "Tiene un valor NULL. No permitido")

                Else
                    ' The checks run in this order so that the Nothing test comes before any
                    ' member access, and an empty string is told apart from one made only of
                    ' blanks. For example, "" reports Empty, while "   " reports WhiteSpace.
                    If paramNombreFicheroOriginalString.Length = 0 Then ' está vacio
                        ms.WriteLine("String con el nombre original   [{0}]", "Tiene un valor Empty. No permitido")

                    Else ' el fichero informado tiene valor , ES distinto de nada, y la string tiene algo dentro
                        If paramNombreFicheroOriginalString.Trim.Length = 0 Then ' tiene blancos
                            ms.WriteLine("String con el nombre original   [{0}]", "Tiene un valor WhiteSpace. No permitido")

                        Else ' el fichero informado tiene valor y no esta vacio.
                            ms.WriteLine("String con el nombre original   [{0}]", paramNombreFicheroOriginalString)

                        End If
                    End If
                End If

                ms.WriteLine("----")
                If String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    ms.WriteLine("Sin mensaje de error del usuario")
                Else
                    ms.WriteLine("Mensaje de error:")
                    ms.WriteLine(paramMessageDeError)
                End If

                ms.WriteLine("----")
                If paramExcepcion IsNot Nothing Then
                    ms.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        ms.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ms.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    ms.WriteLine("Message del sistema:")
                    ms.WriteLine("{0}", paramExcepcion.Message)
                Else
                    ms.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If

                ms.WriteLine("/ Eof")

                ms.Flush()
                mensaje = ms.ToString()

            End Using

            Return mensaje


        End Function


        ''' <summary>
        ''' Constructor principal
        ''' </summary>
        Protected Sub New()
            ' The protected parameterless constructor uses a fixed generic message and no inner
            ' exception.
            MyBase.New("Se ha producido un error en la clase [NombreDeFichero2020]")
        End Sub

        Public Sub New(ByVal paramNombreFicheroOriginal As NombreDeFichero2020, ByVal paramMessageDeError As String, paramExcepcion As Exception)
            ' The message must come from a Shared function because no instance members can run
            ' before MyBase.New. A FileInfo converted with the widening CType of
            ' NombreDeFichero2020 also lands on this overload.
            MyBase.
                New(ComponerMensajeERROR(paramNombreFicheroOriginal, paramMessageDeError, paramExcepcion), paramExcepcion)

        End Sub


        ''' <summary>
        ''' The NombreCompletoFicheroString and ChangeExtension paths use this overload with the raw
        ''' text they received, so an invalid name is echoed in the report even though it never
        ''' became a FileInfo.
        ''' </summary>
        Public Sub New(ByVal paramNombreFicheroOriginalString As String, ByVal paramMessageDeError As String, paramExcepcion As Exception)
            MyBase.
                New(ComponerMensajeERROR(paramNombreFicheroOriginalString, paramMessageDeError, paramExcepcion), paramExcepcion)

        End Sub

        ''' <summary>
        ''' Genera la excepción con datos mínimos a partir de una excepción del sistema
        ''' </summary>
        ''' <param name="paramInnerException"></param>
        '''
        Public Sub New(paramInnerException As Exception)

            ' String.Empty selects the string overload. With Nothing as the message, the report
            ' reads "Tiene un valor Empty. No permitido" and "Sin mensaje de error del usuario",
            ' leaving the inner exception as the only detail.
            MyBase.New(ComponerMensajeERROR(String.Empty, Nothing, paramInnerException), paramInnerException)

        End Sub


    End Class

End Namespace
