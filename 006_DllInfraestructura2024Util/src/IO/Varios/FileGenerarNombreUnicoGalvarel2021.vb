' Picks a free destination file name for a copy. A requested name that is not on disk is kept as
' it is; otherwise the code tries "name - copia", then "name - copia (2)", and then counts upward
' until a name is free. The caller sets NombreFicheroDestino through a constructor or Create,
' calls ExecuteTrabajo, and then reads NombreFicheroDestino for the chosen name and
' ResultadoValidacion for a one-line report. ObtenerNombreUnicoFicheroCopia records the starting
' name in campoNombreFicheroDestinoInicial before changing anything, and CargarResultadoValidacion
' reads both fields, so the report pairs the requested name with the chosen one. Only existence
' checks are made here; no file is created or copied.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.Interfaces
Imports Dll_Infraestructura2024.Util.NomFic

Namespace IO.Varios
    Public Class FileGenerarNombreUnicoGalvarel2021
        Implements IDisposable, ICommandSencilla

        ''' <summary>
        ''' Requested name as it stood when ExecuteTrabajo began. It is Nothing until then, so
        ''' NombreFicheroDestinoInicial can be read only after ExecuteTrabajo has run.
        ''' </summary>
        Private campoNombreFicheroDestinoInicial As NombreDeFichero2020
        Private campoNombreFicheroDestino As NombreDeFichero2020
        Private campoResultadoValidacion As ValidationResult
        Private Const TEXTO_COPIA As String = " - copia"
        ''' <summary>
        ''' A copy number is read from just after this marker up to the next CIERRA_PARENTESIS.
        ''' TEXTO_COPIA is the plain suffix added on the first retry, e.g. "report" becomes "report
        ''' - copia".
        ''' </summary>
        Private Const TEXTO_COPIA_MAS_ABRE_PARENTESIS = " - copia ("
        Private Const CIERRA_PARENTESIS = ")"

        Public ReadOnly Property NombreFicheroDestinoInicial As NombreDeFichero2020
            Get
                Return Me.campoNombreFicheroDestinoInicial.Clone()
            End Get
        End Property

        ''' <summary>
        ''' The setter turns Nothing into an empty name and keeps the stored object when an equal
        ''' value is passed. The getter returns the result of Clone, while the name search writes
        ''' into the field itself.
        ''' </summary>
        Public Property NombreFicheroDestino() As NombreDeFichero2020
            Get
                Return campoNombreFicheroDestino.Clone()
            End Get
            Set(ByVal value As NombreDeFichero2020)
                If value Is Nothing Then
                    Me.campoNombreFicheroDestino = Nombredefichero2020.CreateNew()
                Else
                    If Not Nombredefichero2020.Equals(Me.campoNombreFicheroDestino, value) Then
                        Me.campoNombreFicheroDestino = value.Clone()
                    End If
                End If
            End Set
        End Property


        ''' <summary>
        ''' Before Dispose, only valid results are stored here, by the constructor and by
        ''' CargarResultadoValidacion. A name that cannot be handled surfaces as an exception
        ''' instead.
        ''' </summary>
        Public Property ResultadoValidacion() As ValidationResult
            Get
                Return campoResultadoValidacion
            End Get
            Private Set(ByVal value As ValidationResult)
                campoResultadoValidacion = value
            End Set
        End Property


        Public ReadOnly Property IsValid() As Boolean
            Get
                Return ResultadoValidacion.IsValid
            End Get

        End Property

        Protected Sub New()
            NombreFicheroDestino = Nombredefichero2020.CreateNew()
            ResultadoValidacion = ValidationResult.ValidResult
        End Sub

        Public Shared Function CreateNew() As FileGenerarNombreUnicoGalvarel2021
            Return New FileGenerarNombreUnicoGalvarel2021()
        End Function

        ''' <summary>
        ''' Like the public constructor, this calls Clone on the argument directly, so Nothing is
        ''' not accepted here.
        ''' </summary>
        Public Shared Function Create(ByVal paramNombreFicheroDestino As Nombredefichero2020) As FileGenerarNombreUnicoGalvarel2021
            Return New FileGenerarNombreUnicoGalvarel2021() With {
                    .NombreFicheroDestino = paramNombreFicheroDestino.CLone()
                }
        End Function

        Public Sub New(ByVal paramNombreFicheroDestino As NombreDeFichero2020)
            Me.New()
            Me.NombreFicheroDestino = paramNombreFicheroDestino.Clone()
        End Sub

        ''' <summary>
        ''' Produces text such as "Nombre-Copy True  | ===&gt; Original [report.txt] | ===&gt;
        ''' Generado [C:\datos\report - copia.txt] | ". "Nombre-Copy" is longer than its
        ''' 10-character column, so it gets no padding, and "True" is padded to 5 characters.
        ''' </summary>
        Private Sub CargarResultadoValidacion()
            Dim aux As String
            Using sw As New StringWriter
                sw.Write("{0,-10} {1,-5} |", "Nombre-Copy", "True")
                sw.Write(" ===> Original [{0}] |", Me.campoNombreFicheroDestinoInicial.Name)
                sw.Write(" ===> Generado [{0}] |", Me.campoNombreFicheroDestino.FullName)
                sw.Write(" ")
                sw.Flush()
                aux = sw.ToString
            End Using
            Me.ResultadoValidacion = New ValidationResult(True, aux)
        End Sub

        ''' <summary>
        ''' Worked case: report.txt, "report - copia.txt" and "report - copia (2).txt" all exist.
        ''' The "(2)" try fails, 2 is parsed back out, and the loop tests 2 again, then 3, ending on
        ''' "report - copia (3).txt". Every candidate joins Ruta, the bare name and the extension
        ''' (with its dot) by plain concatenation, so no separator is inserted between folder and
        ''' name.
        ''' </summary>
        Private Sub ObtenerNombreUnicoFicheroCopia()

            Dim aux As String
            Dim FichTemp As FileInfo
            Dim aRuta As String 'Con solo la ruta del fichero
            Dim NombreFichero As String 'Con solo el nombre del fichero y extension
            Dim NombreFicheroSinExtension As String 'Coulumna (1 - copia)
            Dim NombreExtension As String 'Solo la extension con el punto, vacía si no tiene

            '1.- Control de errores.
            If campoNombreFicheroDestino.IsEmpty Then
                Throw New ArgumentNullException("NombreFicheroCopia", "El nombre para el fichero copia no es valido. Tiene un valor NULL, Empty o WhiteSpace")
            End If

            'Paso el valor original a la variable
            Me.campoNombreFicheroDestinoInicial = Me.campoNombreFicheroDestino.Clone

            If Not campoNombreFicheroDestino.Exists Then
                'El nombre destino no existe se puede usar
                CargarResultadoValidacion()
                Exit Sub 'Salir
            End If

            '---------------------------------------------------
            'El Fichero que me mandaron existe hay que inventar el NombreCopy se intenta 1 vez
            '---------------------------------------------------
            aRuta = campoNombreFicheroDestino.Ruta

            NombreFichero = campoNombreFicheroDestino.Name
            ' The name is split so the copy text goes before the extension, e.g. "report.txt"
            ' gives "report" and ".txt".
            NombreFicheroSinExtension = campoNombreFicheroDestino.GetFileNameWithoutExtension
            NombreExtension = campoNombreFicheroDestino.Extension

            'Intento


            NombreFicheroSinExtension = String.Format("{0}{1}", NombreFicheroSinExtension, TEXTO_COPIA)
            aux = String.Format("{0}{1}{2}", aRuta, NombreFicheroSinExtension, NombreExtension)
            FichTemp = New FileInfo(aux)
            FichTemp.Refresh()

            If Not FichTemp.Exists Then
                'El nombre destino no existe se puede usar
                campoNombreFicheroDestino.NombreFicheroFileInfo = FichTemp
                CargarResultadoValidacion()
                Exit Sub 'Salir
            End If
            '---------------------------------------------------
            'El Fichero también existe hay que añadir (2)
            '---------------------------------------------------
            Dim IndexCopyFirts, IndexCopySecond As Integer
            ' The "(2)" try is skipped only when the original bare name already held " - copia (",
            ' e.g. "a - copia (5)". In that case the existing number becomes the start of the
            ' count.
            IndexCopyFirts = NombreFicheroSinExtension.IndexOf(TEXTO_COPIA_MAS_ABRE_PARENTESIS, StringComparison.CurrentCulture)

            If IndexCopyFirts = -1 Then 'NO la Contiene
                'Añado "(2)" Que me he cansado de prebas
                NombreFicheroSinExtension = String.Format("{0} (2)", NombreFicheroSinExtension)
                aux = String.Format("{0}{1}{2}", aRuta, NombreFicheroSinExtension, NombreExtension)
                FichTemp = New FileInfo(aux)
                FichTemp.Refresh()

                If Not FichTemp.Exists Then
                    'El nombre destino no existe se puede usar
                    campoNombreFicheroDestino.NombreFicheroFileInfo = FichTemp
                    CargarResultadoValidacion()
                    Exit Sub 'Salir
                End If

            End If

            ' Searched again because adding " (2)" has just created the marker. IndexOf returns
            ' the leftmost occurrence, so a name with several markers takes its number from the
            ' first one.
            IndexCopyFirts = NombreFicheroSinExtension.IndexOf(TEXTO_COPIA_MAS_ABRE_PARENTESIS, StringComparison.CurrentCulture)
            ' Moves from the start of the marker to the first digit, e.g. in "report - copia (2)"
            ' from 6 to 16, since the marker is 10 characters long.
            IndexCopyFirts += TEXTO_COPIA_MAS_ABRE_PARENTESIS.Length

            If IndexCopyFirts = -1 Then
                Throw New FormatException($"[A] Nombre de fichero Copia [{campoNombreFicheroDestino.Name}] extraño, no puedo tratarlo")
            End If

            ' Takes the first ")" found after the start of the number.
            IndexCopySecond = NombreFicheroSinExtension.IndexOf(CIERRA_PARENTESIS, IndexCopyFirts, StringComparison.Ordinal)

            If IndexCopySecond = -1 Then
                Throw New FormatException($"[B] Nombre de fichero Copia [{campoNombreFicheroDestino.Name}] extraño, no puedo tratarlo")
            End If

            ' Rejects names where the ")" directly follows "(", with no number between them, which
            ' gives [C].
            If Not IndexCopyFirts < IndexCopySecond Then
                Throw New FormatException($"[C] Nombre de fichero  Copia[{campoNombreFicheroDestino.Name}] extraño, no puedo tratarlo")
            End If


            Dim NumeroCopia As Integer = 1
            Dim parteOriginalTexto As String
            Dim elNumeroCopiaActual As String
            Dim parteFinal As String
            ' For "report - copia (2)" the prefix, digits and suffix are "report - copia (", "2"
            ' and ")". The suffix keeps everything from the ")" on, e.g. ") - copia" when the
            ' marker came from the original name.
            parteOriginalTexto = NombreFicheroSinExtension.Substring(0, IndexCopyFirts)

            elNumeroCopiaActual = NombreFicheroSinExtension.Substring(IndexCopyFirts, IndexCopySecond - IndexCopyFirts)


            parteFinal = NombreFicheroSinExtension.Substring(IndexCopySecond, NombreFicheroSinExtension.Length - IndexCopySecond)

            ' Digits that Integer.TryParse rejects, such as "abc" or a value above
            ' Integer.MaxValue, end here with code [D].
            If Not Integer.TryParse(elNumeroCopiaActual, NumeroCopia) Then
                Throw New FormatException($"[D] Nombre de fichero Copia [{campoNombreFicheroDestino.Name}] extraño, no puedo tratarlo")
            End If
            ' Starts from the parsed number, which in the "(2)" case is already known to exist, so
            ' the first pass re-tests it. NumeroCopia grows after each candidate is built, so when
            ' the loop ends FichTemp, not the counter, holds the first free name.
            Do
                NombreFicheroSinExtension = String.Format("{0}{1}{2}", parteOriginalTexto, NumeroCopia, parteFinal)
                aux = String.Format("{0}{1}{2}", aRuta, NombreFicheroSinExtension, NombreExtension)
                FichTemp = New FileInfo(aux)
                FichTemp.Refresh()
                NumeroCopia += 1
            Loop While FichTemp.Exists
            campoNombreFicheroDestino.NombreFicheroFileInfo = FichTemp
            CargarResultadoValidacion()
            Exit Sub 'Salir

        End Sub


#Region "Implementar ICommand"

        Public Event CanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs) Implements ICommandSencilla.CanExecuteChanged

        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' An empty name gives False. CanExecuteChanged fires only when the answer differs from the
        ''' previous call, and the stored answer starts as True, so the first False raises it.
        ''' ExecuteTrabajo does not consult this method.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim result As Boolean

            'Devolver si dentro del clase lo he pedidos todo para ejecutar un trabajo
            'Los datos minimos para poder realizar un trabajo.

            If NombreFicheroDestino.IsEmpty Then
                result = False
            Else
                result = True
            End If

            'Control de cambio del estado para disparar LA FUNCION
            If Not campoCanExecuteAnterior = result Then
                campoCanExecuteAnterior = result
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return result

        End Function

        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            ObtenerNombreUnicoFicheroCopia()
        End Sub

#End Region

#Region "Implementar IDisposable"
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        ''' <summary>
        ''' Valor lógico que indica la clase ha sido eliminado (liberados sus recursos)
        ''' </summary>
        ''' <remarks>MSDN: 23 de octubre 2020, Último acceso
        ''' https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-implement-a-disposable-class
        ''' </remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The flag is set first, so a repeated Dispose does nothing. Assigning Nothing to
        ''' NombreFicheroDestino goes through its setter, which stores an empty name.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                    ' libere otros objetos gestionados aquí
                    ' libere sus propios recursos no gestionados aquí
                    ' haga que los campos grandes se conviertan en Null

                    If Not Me.NombreFicheroDestino Is Nothing Then
                        Me.NombreFicheroDestino = Nothing
                    End If
                    If Not Me.campoResultadoValidacion Is Nothing Then
                        Me.campoResultadoValidacion = Nothing
                    End If
                Else

                End If
            End If
        End Sub


        ' Visual Basic agrega código correctamente cuando se implementa Dispose(ByVal paramQuienMeLLama As Boolean) en Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
