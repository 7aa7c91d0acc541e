Option Strict On
Option Explicit On
Imports System.IO
Imports Dll_Infraestructura2024.Util.NomFic


Namespace IO.Generadores
    ''' <summary>
    ''' Clase para generar nombres de ruta completo para copias de un fichero.
    ''' </summary>
    Public Class GeneradorNombreFicheroParaCopias
        Inherits GeneradorPropiedadesComunesBase

        Private Const TEXTO_COPIA As String = " - copia"
        Private Const TEXTO_COPIA_ABRE_PARENTESIS As String = " - copia ("
        Private Const CIERRA_PARENTESIS As String = ")"


        ''' <summary>
        '''Asigna los valores por defecto
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Para generar el texto.
        ''' Un paramNombreFicheroFileInfo:FileInfo
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo"></param>
        Public Sub GenerarNombreFicheroParaCopia(ByVal paramNombreFicheroFileInfo As FileInfo)
            ' The original is stored before the search. If the search throws, this field is
            ' already updated but campoFicheroGeneradoString keeps its old value.
            Me.campoNombreDeFicheroOriginalFI = paramNombreFicheroFileInfo
            campoFicheroGeneradoString = ObtenerNombreUnicoEnDirectorio(paramNombreFicheroFileInfo)
        End Sub

        ''' <summary>
        ''' Me devuelve un nombre único en caso de que el nombre original ya exista
        '''  - Capture.Jpg
        '''  ->  Salgo:   "Capture - copia.Jpg"
        '''  ->  Si ya existe:   "Capture - copia (2).Jpg"
        '''  ->  Si ya existe:   "Capture - copia (3).Jpg"
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo"></param>
        ''' <returns></returns>
        Private Shared Function ObtenerNombreUnicoEnDirectorio(
                                    ByVal paramNombreFicheroFileInfo As FileInfo) As String

            ' FileInfo caches Exists, so Refresh is needed to see the disk as it is now. A null
            ' argument fails here with NullReferenceException.
            paramNombreFicheroFileInfo.Refresh()
            If paramNombreFicheroFileInfo.Exists = False Then
                ' A name that is still free is returned unchanged, with no " - copia" added.
                Return paramNombreFicheroFileInfo.FullName
            End If

            Dim finfo As FileInfo = Nothing
            Dim cadenaNombreFinal As String = String.Empty

            'Primero me saco el directorio, sin el nombre del fichero:
            Dim directorio As String = System.IO.Path.GetDirectoryName(paramNombreFicheroFileInfo.FullName)

            'Para que podamos poner los ==> '/' y '\'
            directorio = directorio.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)

            'Para que no se descuadre, de registro
            'Si no viene con el directorySeparatorChar se lo ponemos
            directorio = directorio.Trim
            If directorio.EndsWith(System.IO.Path.DirectorySeparatorChar) = False Then
                directorio = directorio & System.IO.Path.DirectorySeparatorChar
            End If

            'Segundo: Saco el nombre del fichero sin el directorio delante:

            Dim nombreFicheroSinDirectorio As String = Path.GetFileName(paramNombreFicheroFileInfo.FullName)

            'Tercero: Saco el nombre del fichero sin la extensión
            'Me da el nombre sin extensión
            Dim soloNombreSinExtension As String = Path.GetFileNameWithoutExtension(nombreFicheroSinDirectorio)


            'Cuarto: Saco la extensión sin el punto
            Dim ext As String = System.IO.Path.GetExtension(paramNombreFicheroFileInfo.FullName)
            ext = ext.Trim
            ' The dot is removed and put back only when there is an extension.
            If ext.StartsWith("."c) Then ext = ext.Remove(0, 1)
            If ext.Length > 0 Then ext = "." & ext

            'Primer intento:
            soloNombreSinExtension = String.Format("{0}{1}",
                                                   soloNombreSinExtension,
                                                   TEXTO_COPIA)
            'Crea el nombre
            cadenaNombreFinal = String.Format("{0}{1}{2}",
                                             directorio,
                                             soloNombreSinExtension,
                                             ext)
            'Crea el objeto para poder chequear si existe o no en el pc y si ya existe modifico el nombre
            finfo = New System.IO.FileInfo(cadenaNombreFinal)
            finfo.Refresh()
            If finfo.Exists = False Then
                Return finfo.FullName
            End If
            'Si llego a este punto continúo buscando posibles sufijos

            'Aquí está el copia

            Dim posCopia As Integer = -9

            ' Found only when the original name already contained " - copia (". For "Capture.jpg"
            ' it is absent, so "Capture - copia (2)" is tried next.
            posCopia = soloNombreSinExtension.IndexOf(TEXTO_COPIA_ABRE_PARENTESIS, StringComparison.CurrentCulture)
            If posCopia = -1 Then
                'Si no me ha encontrado ese texto, lo generamos
                soloNombreSinExtension = String.Format("{0} (2)",
                                                            soloNombreSinExtension)
                cadenaNombreFinal = String.Format("{0}{1}{2}",
                                                 directorio,
                                                 soloNombreSinExtension,
                                                 ext)
                finfo = New System.IO.FileInfo(cadenaNombreFinal)
                finfo.Refresh()
                If finfo.Exists = False Then
                    Return finfo.FullName
                End If
            End If

            'Si llego a este punto, ya no me queda ninguna duda, tengo que romper la cadena de caracteres.

            Dim posIniNumeros As Integer = 0
            Dim posFinNumeros As Integer = 0
            Dim CadenaNumeros As Integer = 0
            Dim cadSinNumFinal As String = String.Empty
            Dim cadSinNumInicio As String = String.Empty
            ' The text is split around the number: "Capture - copia (2)" gives "Capture - copia
            ' (", "2" and ")".
            posIniNumeros = soloNombreSinExtension.IndexOf(TEXTO_COPIA_ABRE_PARENTESIS, StringComparison.CurrentCulture)
            posIniNumeros = posIniNumeros + TEXTO_COPIA_ABRE_PARENTESIS.Length
            If posIniNumeros = -1 Then
                Throw New System.FormatException(String.Format("[A] Nombre de fichero [{0}] extraño, no puedo tratarlo", paramNombreFicheroFileInfo.Name))
            End If

            posFinNumeros = soloNombreSinExtension.IndexOf(CIERRA_PARENTESIS, posIniNumeros)
            If posFinNumeros = -1 Then
                Throw New System.FormatException(String.Format("[B] Nombre de fichero [{0}] extraño, no puedo tratarlo", paramNombreFicheroFileInfo.Name))
            End If
            ' Empty parentheses, as in "Capture - copia ()", fail here as [C].
            If posIniNumeros >= posFinNumeros Then
                Throw New System.FormatException(String.Format("[C] Nombre de fichero [{0}] extraño, no puedo tratarlo", paramNombreFicheroFileInfo.Name))
            End If

            CadenaNumeros = 1
            cadSinNumInicio = soloNombreSinExtension.Substring(0, posIniNumeros)
            Dim Cadena As String = soloNombreSinExtension.Substring(posIniNumeros, posFinNumeros - posIniNumeros)
            cadSinNumFinal = soloNombreSinExtension.Substring(posFinNumeros, soloNombreSinExtension.Length - posFinNumeros)
            ' Non-digit content such as "(a)" fails as [D].
            If Integer.TryParse(Cadena, CadenaNumeros) = False Then
                Throw New System.FormatException(String.Format("[D] Nombre de fichero [{0}] extraño, no puedo tratarlo", paramNombreFicheroFileInfo.Name))
            End If

            ' The loop starts at the parsed number, so the first pass checks (2) again, then (3),
            ' (4) and so on. The counter is incremented after each check, so the returned name
            ' uses the number before that increment.
            Do
                soloNombreSinExtension = String.Format("{0}{1}{2}",
                                                       cadSinNumInicio,
                                                       CadenaNumeros,
                                                       cadSinNumFinal)
                cadenaNombreFinal = String.Format("{0}{1}{2}",
                                       directorio,
                                       soloNombreSinExtension,
                                       ext)
                finfo = New System.IO.FileInfo(cadenaNombreFinal)
                finfo.Refresh()
                CadenaNumeros = CadenaNumeros + 1
            Loop While finfo.Exists = True

            Return finfo.FullName


        End Function 'ObtenerNombreUnicoEnDirectorio

#Region "Dispose Pattern basado en http://msdn.microsoft.com/en-us/library/System.IDisposable.aspx"
        'Sources
        'https://docs.microsoft.com/es-es/dotnet/standard/garbage-collection/implementing-dispose

        'PARA DETECTAR LLAMADAS REDUNDANTES
        'No parecen necesario si estoy usando el Using. Te garantiza una sola llamada.
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValueClasesDerivadas
            End Get
        End Property


        'VARIABLE PARA DETECTAR LLAMADAS REDUNDANTES
        Private campoDisposedValueClasesDerivadas As Boolean

        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValueClasesDerivadas = True Then
                Return
            End If
            Me.campoDisposedValueClasesDerivadas = True
            If paramQuienMeLLama = True Then
                'Libero los recursos Managed
            End If

            MyBase.Dispose(True)
        End Sub
#End Region '"Dispose Pattern basado en http://msdn.microsoft.com/en-us/library/System.IDisposable.aspx"

    End Class 'GeneradorNombreFicheroParaCopias

End Namespace 'GeneradorNombreFicheroParaCopias
