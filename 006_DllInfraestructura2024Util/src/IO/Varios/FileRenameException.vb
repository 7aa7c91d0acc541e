' Exception for a failed file rename that keeps the original and new names and builds a multi-line
' message from them. Each constructor passes the text from ComponerMensajeERROR to the base
' Exception, then stores the names through the properties.
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports Dll_Infraestructura2024.Util.NomFic


Namespace IO.Varios
    <Serializable()>
    Public Class FileRenameException
        Inherits Exception

        ''' <summary>
        ''' Both name properties follow the same pattern. Nothing becomes an empty name, an equal
        ''' value leaves the stored object in place, and any other value is stored as a clone. Each
        ''' getter returns the result of Clone.
        ''' </summary>
        Private campoNombreFicheroOriginal As NombreDeFichero2020
        ''' <summary>
        ''' Get Nombre original del fichero
        ''' </summary>
        Public Property NombreFicheroOriginal() As NombreDeFichero2020
            Get
                Return CampoNombreFicheroOriginal.Clone()
            End Get
            Set(ByVal value As NombreDeFichero2020)
                If value Is Nothing Then
                    CampoNombreFicheroOriginal = NombreDeFichero2020.CreateNew()
                Else
                    If Not NombreDeFichero2020.Equals(CampoNombreFicheroOriginal, value) Then
                        CampoNombreFicheroOriginal = value.Clone()
                    End If
                End If
            End Set
        End Property

        Private campoNuevoNombreDeFichero As NombreDeFichero2020
        ''' <summary>
        ''' Get/Set Nuevo nombre para el fichero
        ''' </summary>
        Public Property NuevoNombreDeFichero() As NombreDeFichero2020
            Get
                Return campoNuevoNombreDeFichero.Clone()
            End Get
            Set(ByVal value As NombreDeFichero2020)
                If value Is Nothing Then
                    Me.campoNuevoNombreDeFichero = NombreDeFichero2020.CreateNew
                Else
                    If Not NombreDeFichero2020.Equals(Me.campoNuevoNombreDeFichero, value) Then
                        Me.campoNuevoNombreDeFichero = value.Clone()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shared because it runs inside the MyBase.New argument, where Visual Basic allows no
        ''' reference to the instance being built. Output, one item per line: "----", the declaring
        ''' type name, local time in "F" format, two fixed title lines, each name's FullName or a
        ''' NULL notice, the caller's message or a default, the inner exception's type and Message
        ''' or a notice, then "/ Eof".
        ''' </summary>
        Private Overloads Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroOriginal As NombreDeFichero2020,
                                                               ByVal paramNuevoNombreDeFichero As NombreDeFichero2020,
                                                               ByVal paramMessageDeError As String,
                                                               ByVal paramExcepcion As Exception) As String

            Dim aux As String
            ' The current culture governs both the writer and the date text.
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("Error [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR al realizarse el cambio de nombres (rename) de ficheros.")
                sw.WriteLine("FileRenameGalvarel2021.Rename(Original, Nuevo)")
                sw.WriteLine("----")
                sw.WriteLine("Valores de trabajo de la clase")

                ' OrElse short-circuits, so IsEmpty is read only for a name that is not Nothing.
                If paramNombreFicheroOriginal Is Nothing OrElse paramNombreFicheroOriginal.IsEmpty Then
                    sw.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                Else
                    sw.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
                End If
                If paramNuevoNombreDeFichero Is Nothing OrElse paramNuevoNombreDeFichero.IsEmpty Then
                    sw.WriteLine("Nombre nuevo [{0}]", "Nombre de destino tiene un valor NULL")
                Else
                    sw.WriteLine("Nombre nuevo [{0}]", paramNuevoNombreDeFichero.FullName)
                End If
                sw.WriteLine("----")
                ' Whitespace-only text counts as no message.
                If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    sw.WriteLine("Mensaje de error:")
                    sw.WriteLine(paramMessageDeError)
                Else
                    sw.WriteLine("Sin mensaje de error del usuario")
                End If
                sw.WriteLine("----")
                If paramExcepcion IsNot Nothing Then
                    sw.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType().ToString())
                    End If
                    sw.WriteLine("Message del sistema:")
                    sw.WriteLine("{0}", paramExcepcion.Message)
                Else
                    sw.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()

                aux = sw.ToString()
            End Using

            ComponerMensajeERROR = aux
        End Function

        ''' <summary>
        ''' Protected. The base message is a fixed text and both names start empty.
        ''' </summary>
        Protected Sub New()
            MyBase.New("Se ha producido un error al cambiar de nombre un fichero")
            Me.NombreFicheroOriginal = NombreDeFichero2020.CreateNew()
            Me.NuevoNombreDeFichero = NombreDeFichero2020.CreateNew()
        End Sub
        Public Sub New(ByVal paramNombreFicheroOriginal As NombreDeFichero2020,
                       ByVal paramNuevoNombreDeFichero As NombreDeFichero2020,
                       ByVal paramMessageDeError As String,
                       ByVal paramExcepcion As Exception)
            ' The composed text becomes Message and paramExcepcion becomes InnerException. The
            ' names then go through the setters, so a Nothing argument ends up as an empty name.
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal, paramNuevoNombreDeFichero, paramMessageDeError, paramExcepcion), paramExcepcion)
            Me.NombreFicheroOriginal = paramNombreFicheroOriginal
            Me.NuevoNombreDeFichero = paramNuevoNombreDeFichero
        End Sub

        Public Sub New(paramInnerException As Exception)
            ' A Nothing argument throws when its Message is read. This constructor sets both
            ' names to empty names.
            MyBase.New(ComponerMensajeERROR(Nothing, Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
            ' Both names start empty because the inner exception alone carries no file names.
            Me.NombreFicheroOriginal = NombreDeFichero2020.CreateNew()
            Me.NuevoNombreDeFichero = NombreDeFichero2020.CreateNew()

        End Sub

    End Class
End Namespace
