' Base for the two dialog wrappers that follow (open and save), holding the window title, the
' default extension and the filter text that those dialogs are given. GenerarTextoFiltro builds
' the filter from two sources: the extension of the file the instance already holds (when not
' empty) and DefaultExtension. It always ends with an entry for all files. The nested
' DatosDelFiltro structure turns one extension into its bare, dotted and labelled forms and the
' matching filter entry. The derived ShowDialog methods read DefaultExtension before calling
' GenerarTextoFiltro, and that call then rewrites both DefaultExtension and FiltroFileDialog.
Option Explicit On
Option Infer Off
Option Strict On

Imports System
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace NomFic


    ''' <summary>
    ''' Clase Generica y abstracta para operar con los dos Dialogos que se usan
    ''' para leer/pedir el nombre y la ruta de un fichero.
    ''' </summary>
    Public MustInherit Class NombreDeFicheroFileDialogBASE2021
        Inherits NombreDeFichero2020

        ''' <summary>
        ''' The setter below and the nested DatosDelFiltro both use this character to add or strip
        ''' the leading dot of an extension.
        ''' </summary>
        Protected Friend Const PUNTO As Char = "."c

        Public Property DefaultTituloVentanaFileDialog As String

        ''' <summary>
        ''' Este valor debe ser la eXtensión de fichero,
        ''' y debe ser UN SOLO VALOR. 
        ''' OJO:
        ''' Si se usa el TextBox oculto, se deben unir las Exts.
        ''' </summary>
        Private campoDefaultExtension As String

        ''' <summary>
        ''' Every non-blank value is stored with a leading dot, but its case is kept; for example
        ''' "txt" is stored as ".txt" and "TXT" as ".TXT".
        ''' </summary>
        Public Property DefaultExtension As String
            Get
                Return campoDefaultExtension
            End Get
            Set(value As String)
                ' Null, empty or whitespace values skip the dot prefix and are stored unchanged,
                ' so the getter can return Nothing or blanks.
                If Not String.IsNullOrWhiteSpace(value) Then
                    If Not value.StartsWith(PUNTO, StringComparison.InvariantCulture) Then
                        value = PUNTO & value
                    End If
                Else
                    ' ¿ Habría qué informar ? de que se intenta inicializar con la extensión a vacio ?
                End If
                campoDefaultExtension = value
            End Set
        End Property

        Public Property FiltroFileDialog As String

        ''' <summary>
        ''' FiltroFileDialog set here only lasts until the first GenerarTextoFiltro call, which
        ''' overwrites it and never reads it.
        ''' </summary>
        Public Sub New()
            Me.DefaultTituloVentanaFileDialog = "Obtener un nombre de fichero usando un dialogo [FileDialog]"
            Me.FiltroFileDialog = "Todos los archivos *.*|*.*"
        End Sub

        Protected Friend Function GenerarTextoFiltro() As String
            Dim resultado As String = String.Empty
            Try
                Dim datosFiltroDefaultExt As New DatosDelFiltro(Me.DefaultExtension)
                ' Writes the normalised form back, lowercase with a dot, so "TXT" becomes ".txt";
                ' a blank extension becomes an empty string.
                Me.DefaultExtension = datosFiltroDefaultExt.ExtensionConPunto

                Dim datosFiltroFicheroInicial As DatosDelFiltro = DatosDelFiltro.CreateNew
                ' When the instance holds no file name this stays the empty CreateNew value, whose
                ' ExisteUnFiltroGenerado is False.
                If Not Me.IsEmpty Then
                    datosFiltroFicheroInicial = New DatosDelFiltro(Me.NombreFicheroFileInfo.Extension)
                End If

                Using textoDelFiltro As New StringWriter
                    Dim SeHaEscritoAlguna As Boolean = False
                    If datosFiltroFicheroInicial.ExisteUnFiltroGenerado Then
                        textoDelFiltro.Write(datosFiltroFicheroInicial.FiltroGenerado)
                        SeHaEscritoAlguna = True
                    End If

                    If datosFiltroDefaultExt.ExisteUnFiltroGenerado Then
                        ' The comparison ignores case, so a default extension equal to the held
                        ' file's extension is written only once.
                        If Not String.Equals(datosFiltroDefaultExt.ExtensionSinPunto, datosFiltroFicheroInicial.ExtensionSinPunto, StringComparison.OrdinalIgnoreCase) Then
                            If SeHaEscritoAlguna Then textoDelFiltro.Write("|")
                            textoDelFiltro.Write(datosFiltroDefaultExt.FiltroGenerado)
                            SeHaEscritoAlguna = True
                        End If
                    End If

                    ' The separator is added only when an earlier entry exists, so the string
                    ' never starts with "|".
                    If SeHaEscritoAlguna Then
                        textoDelFiltro.Write("|")
                    End If

                    textoDelFiltro.Write("Todos los documentos *.*|*.*")

                    textoDelFiltro.Flush()
                    resultado = textoDelFiltro.ToString
                End Using

            Catch ex As Exception
                Dim msjTrabajadoPorControlDeExcepciones As String
                Using textoDelMensaje As New StringWriter
                    textoDelMensaje.Write("ERROR EN:")
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    textoDelMensaje.WriteLine(".")
                    textoDelMensaje.WriteLine("MENSAJE DEL CONTROL: ")
                    textoDelMensaje.WriteLine($"Falla el proceso de generar el filtro para un dialogo [OpenFileDialog] ")
                    textoDelMensaje.WriteLine($"Nombre de fichero : [{Me.NombreCompletoFicheroString}] ")
                    textoDelMensaje.WriteLine($"DefaultExtension  : [{Me.DefaultExtension}] ")
                    textoDelMensaje.WriteLine($"Filtro            : [{Me.FiltroFileDialog}] ")
                    textoDelMensaje.WriteLine("Mensaje de error del sistema:")
                    textoDelMensaje.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    textoDelMensaje.WriteLine("Message: [{0}]", ex.Message)
                    textoDelMensaje.WriteLine("/Eof")
                    textoDelMensaje.Flush()
                    msjTrabajadoPorControlDeExcepciones = textoDelMensaje.ToString
                End Using
                ' The original exception is kept as the inner exception. The message shows the
                ' state when the failure happened, which may already include the DefaultExtension
                ' rewritten at the start of the method.
                Throw New Exception(msjTrabajadoPorControlDeExcepciones, ex)
            End Try

            ' Reached only on success, so FiltroFileDialog is left untouched when building the
            ' filter fails.
            Me.FiltroFileDialog = resultado
            Return resultado
        End Function

        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.IsDisposed Then
                If paramQuienMeLLama Then
                    ' Liberar recursos gestionados
                End If

                ' Liberar recursos no gestionados:
                Me.DefaultTituloVentanaFileDialog = Nothing
                Me.DefaultExtension = Nothing

                MyBase.Dispose(True)
            End If
        End Sub


        ''' <summary>
        ''' Built from a single extension string and only used for its read-only results. All text
        ''' properties are empty strings when the input is blank.
        ''' </summary>
        Protected Friend Structure DatosDelFiltro

            Public Property ExtensionSinPunto As String

            ReadOnly Property ExtensionConPunto As String
                Get
                    If String.IsNullOrWhiteSpace(Me.ExtensionSinPunto) Then
                        Return String.Empty
                    Else
                        ' Gives an empty string rather than a lone dot when there is no extension.
                        Return String.Format(CultureInfo.CurrentCulture, "{0}{1}", PUNTO, Me.ExtensionSinPunto)
                    End If
                End Get
            End Property

            Public Property ExtensionPrimeraLetraMayuscula As String

            Public Property FiltroGenerado As String

            ReadOnly Property ExisteUnFiltroGenerado As Boolean
                Get
                    Return Not String.IsNullOrWhiteSpace(Me.FiltroGenerado)
                End Get
            End Property

            Public Sub New(paramExtension As String)
                Me.ExecuteOperacion(paramExtension)
            End Sub

            Public Shared Function Create(paramExtension As String) As DatosDelFiltro
                Return New DatosDelFiltro(paramExtension)
            End Function

            Public Shared Function CreateNew() As DatosDelFiltro
                Return New DatosDelFiltro(String.Empty)
            End Function

            ''' <summary>
            ''' The three properties are reset first so that a null or blank argument leaves them
            ''' empty instead of keeping earlier values. Example: ".TXT" is lowercased to ".txt",
            ''' one leading dot is removed to give "txt", the first letter is raised to "Txt", and
            ''' the filter becomes "Archivos Txt|*.txt".
            ''' </summary>
            Public Sub ExecuteOperacion(paramExtension As String)
                Me.ExtensionSinPunto = String.Empty
                Me.ExtensionPrimeraLetraMayuscula = String.Empty
                Me.FiltroGenerado = String.Empty

                Try
                    If Not String.IsNullOrWhiteSpace(paramExtension) Then
                        Me.ExtensionSinPunto = paramExtension.ToLower(CultureInfo.CurrentCulture)
                        If Me.ExtensionSinPunto.StartsWith(PUNTO, StringComparison.InvariantCulture) Then
                            Me.ExtensionSinPunto = Me.ExtensionSinPunto.Remove(0, 1)
                        End If
                        Me.ExtensionPrimeraLetraMayuscula = Me.ExtensionSinPunto.Substring(0, 1).ToUpper(CultureInfo.CurrentCulture) & Me.ExtensionSinPunto.Substring(1)

                        Me.FiltroGenerado = String.Format(CultureInfo.CurrentCulture,
                                                      "Archivos {0}|*.{1}",
                                                      Me.ExtensionPrimeraLetraMayuscula, Me.ExtensionSinPunto)
                    End If
                Catch ex As Exception
                    ' ???? aqui no se hace nada ????
                    Throw
                End Try
            End Sub

        End Structure

    End Class

End Namespace
