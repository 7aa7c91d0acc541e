Option Strict On
Option Explicit On
Imports System.IO
Imports Dll_Infraestructura2024.Util.NomFic


Namespace IO.Generadores

    ''' <summary>
    ''' Clase para generar nombres de ruta completo de ficheros de copia de seguridad.
    ''' Internamente al añadir más sufijos y opciones, se han cambiado las llamadas a los métodos estáticos
    ''' </summary>
    Public Class GeneradorNombreFicheroBak
        Inherits GeneradorPropiedadesComunesBase

        ''' <summary>
        ''' The options are applied in a fixed order: date, leading underscore, "BAK", old
        ''' extension, final extension. With all of them on, "Datos.xml" becomes
        ''' "BAK_&lt;fecha&gt;_Datos_xml.bak".
        ''' </summary>
        Public Property IncluirSubrayadosDelanteDelNombreFinalGenerado As Boolean

        Public Property IncluirPalabraBakInicioNombre As Boolean

        Public Property IncluirFechaAlInicioDelNombre As Boolean

        Public Property IncluirExtensionViejaConElNombre As Boolean

        Public Property CambiarExtensionaALaPalabraBak As Boolean

        Public Sub New(ByVal paramIncluirSubrayadosDelanteDelNombreFinalBak As Boolean,
                       ByVal paramIncluirPalabraBakInicioNombre As Boolean,
                       ByVal paramIncluirFechaAlInicioDelNombre As Boolean,
                       ByVal paramIncluirExtensionViejaConElNombre As Boolean,
                      ByVal paramCambiarExtensionaALaPalabraBak As Boolean)

            ' Me.New() sets the defaults first, and the parameters then overwrite all five of
            ' them.
            Me.New()
            Me.IncluirSubrayadosDelanteDelNombreFinalGenerado = paramIncluirSubrayadosDelanteDelNombreFinalBak
            Me.IncluirPalabraBakInicioNombre = paramIncluirPalabraBakInicioNombre
            Me.IncluirFechaAlInicioDelNombre = paramIncluirFechaAlInicioDelNombre
            Me.IncluirExtensionViejaConElNombre = paramIncluirExtensionViejaConElNombre
            Me.CambiarExtensionaALaPalabraBak = paramCambiarExtensionaALaPalabraBak

        End Sub

        ''' <summary>
        ''' With the defaults, "C:\Temp\Datos.xml" becomes "C:\Temp\Datos_xml.bak".
        ''' </summary>
        Public Sub New()
            Me.IncluirSubrayadosDelanteDelNombreFinalGenerado = False
            Me.IncluirPalabraBakInicioNombre = False
            Me.IncluirFechaAlInicioDelNombre = False
            Me.IncluirExtensionViejaConElNombre = True
            Me.CambiarExtensionaALaPalabraBak = True

            Me.IncluirSubrayadosDelanteDelNombreFinalGenerado = False
            Me.IncluirPalabraBakInicioNombre = False
            Me.IncluirFechaAlInicioDelNombre = False
            Me.IncluirExtensionViejaConElNombre = True
            Me.CambiarExtensionaALaPalabraBak = True
        End Sub

        ''' <summary>
        ''' Genera el nombre del fichero de copia de seguridad a partir del fichero original,
        ''' según las opciones de la clase.
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo"></param>
        ''' <remarks></remarks>
        Public Sub GenerarNombreFicheroBack(ByVal paramNombreFicheroFileInfo As FileInfo)
            ' On a null argument the shared function throws before this assignment, so neither
            ' base field changes.
            campoFicheroGeneradoString = GeneradorNombreFicheroBak.GenerarNombreFicheroBack(
                paramNombreFicheroFileInfo,
                IncluirSubrayadosDelanteDelNombreFinalGenerado,
                IncluirPalabraBakInicioNombre,
                IncluirFechaAlInicioDelNombre,
                IncluirExtensionViejaConElNombre,
                CambiarExtensionaALaPalabraBak)
            If campoFicheroGeneradoString Is Nothing Then
                Me.campoNombreDeFicheroOriginalFI = Nothing
            Else
                Me.campoNombreDeFicheroOriginalFI = paramNombreFicheroFileInfo
            End If
        End Sub

        ''' <summary>
        ''' Método que me genera y me devuelve un nombre de fichero similar al que llego
        ''' Ejemplo:
        ''' Entro:         C:\Temp\Datos\BuscaElementos.xml
        ''' Salgo:         C:\Temp\Datos\BuscaElementos_xml.bak
        ''' -'.bak' es un valor que puedo cambiar siempre que siga intentando seguir 
        '''  las normas de los ficheros tipo back up.
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo"></param>
        ''' <param name="paramIncluirSubrayadosDelanteDelNombreFinalBak">
        ''' Si quiero añadirle un subrayado delante del nombre, es decir, que el resultado sea así:
        ''' C:\Temp\Datos\_BuscaElementos_xml.bak
        ''' </param>
        ''' <param name="paramIncluirPalabraBakInicioNombre"></param>
        ''' <returns></returns>
        Private Shared Function GenerarNombreFicheroBack(ByVal paramNombreFicheroFileInfo As FileInfo,
                                                         ByVal paramIncluirSubrayadosDelanteDelNombreFinalBak As Boolean,
                                                         ByVal paramIncluirPalabraBakInicioNombre As Boolean,
                                                         ByVal paramIncluirFechaAlInicioDelNombre As Boolean,
                                                         ByVal paramIncluirExtensionViejaConElNombre As Boolean,
                                                         ByVal paramCambiarExtensionaALaPalabraBak As Boolean) As String
            ' Only the name is built. No file is created or checked for existence, so two calls
            ' with the same options give the same path.
            If paramNombreFicheroFileInfo Is Nothing Then
                Throw New System.ArgumentNullException("paramNombreFicheroFileInfo", "El nombre de fichero original tiene un valor [Nothing]")
            End If
            Dim ficheroGenerado As String = String.Empty
            If paramNombreFicheroFileInfo Is Nothing = False Then
                Dim utilFich As NomFic.UtilFichero = New NomFic.UtilFichero(paramNombreFicheroFileInfo)

                Dim nombreFinal As String
                nombreFinal = utilFich.NombreSinExtension


                If paramIncluirFechaAlInicioDelNombre = True Then
                    Dim fechaString As String
                    ' UTC time, not local. "FFF" drops trailing zeros, so the stamp is 14 to 17
                    ' digits long. Two calls in the same millisecond give the same name.
                    fechaString = System.DateTime.UtcNow.ToString("yyyyMMddHHmmssFFF")
                    nombreFinal = String.Format("{0}_{1}",
                                                 fechaString,
                                                 nombreFinal)
                End If

                If paramIncluirSubrayadosDelanteDelNombreFinalBak = True Then
                    ' Applied after the date, so the underscore goes in front of the date:
                    ' "_<fecha>_Datos".
                    nombreFinal = String.Format("_{0}", nombreFinal)
                End If

                If paramIncluirPalabraBakInicioNombre = True Then
                    ' Applied last among the prefixes, so "BAK" always comes first, with no
                    ' separator of its own.
                    nombreFinal = String.Format("BAK{0}", nombreFinal)
                End If

                If paramIncluirExtensionViejaConElNombre = True Then
                    'Se incluye la extensión vieja pero no el punto
                    nombreFinal = String.Format("{0}_{1}",
                                                 nombreFinal,
                                                 utilFich.ExtensionSinPunto)
                End If

                ' When False, the original dot-extension is kept. Combined with the old extension
                ' in the name, "Datos.xml" gives "Datos_xml.xml".
                If paramCambiarExtensionaALaPalabraBak = True Then
                    'Se cambia la extensión de xml a bak
                    nombreFinal = String.Format("{0}{1}",
                                                 nombreFinal,
                                                 ".bak")
                Else
                    'Se incluye la extensión con el punto delante.
                    nombreFinal = String.Format("{0}{1}",
                                                 nombreFinal,
                                                 utilFich.ExtensionConPunto)
                End If

                ficheroGenerado = Path.Combine(utilFich.Ruta,
                                               nombreFinal)
            End If
            Return ficheroGenerado
        End Function 'GenerarNombreFicheroBack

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

        ''' <summary>
        ''' The flag is set before calling the base, so a repeated Dispose returns at once.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValueClasesDerivadas = True Then
                Return
            End If
            Me.campoDisposedValueClasesDerivadas = True
            If paramQuienMeLLama = True Then
                'Libero los recursos Managed
            End If
            'Libero los recursos Unmanaged

            Me.IncluirExtensionViejaConElNombre = False

            Me.IncluirFechaAlInicioDelNombre = False

            MyBase.Dispose(True)
        End Sub
#End Region '"Dispose Pattern basado en http://msdn.microsoft.com/en-us/library/System.IDisposable.aspx"

    End Class 'GeneradorNombreFicheroBak

End Namespace 'GeneradorNombreFicheroBak
