Option Strict On
Option Explicit On
Imports System.IO
Imports Dll_Infraestructura2024.Util.NomFic
Imports Dll_Infraestructura2024.Util.Directorios

Namespace IO.Generadores

    ''' <summary>
    ''' Clase para generar nombres de fichero CON EXTENSIÓN DE FICHERO .log.
    ''' Mi objetivo es generar ficheros de log habitualmente de nombres similares
    ''' En distintas carpetas.
    ''' </summary>
    Public Class GeneradorNombreFicheroLog
        Inherits GeneradorPropiedadesComunesBase

        ''' <summary>
        ''' Every generated name ends in "_abc.log" when the suffix is on, and otherwise in ".log".
        ''' </summary>
        Private Const CAMPO_EXTENSION_CON_PUNTO As String = ".log"
        Private Const CAMPO_SUFIJO_NOMBRE As String = "_abc"

        Public Property IncluirElSufijoDelNombre As Boolean = True


#Region "Constructores"
        ''' <summary>
        '''Asigna los valores por defecto
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        '''Asigna el valor en IncluirElSufijoDelNombre con el parámetro.
        ''' </summary>
        ''' <param name="paramIncluirElSufijoDelNombre"></param>
        Public Sub New(ByVal paramIncluirElSufijoDelNombre As Boolean)
            MyBase.New()
            Me.IncluirElSufijoDelNombre = paramIncluirElSufijoDelNombre
        End Sub
#End Region '"Constructores"


        ''' <summary>
        ''' Genera un nombre sólo trabanjando con cadenas de caracteres.
        ''' Le paso una ruta y ella me añade, si es necesario, el DirectorySeparatorChar
        ''' En el parámetro de SoloNombreSinExtensión estoy añadiendo si es necesario 
        ''' el sufijo.
        ''' </summary>
        ''' <param name="paramRuta"></param>
        ''' <param name="paramSoloNombreSinExtension"></param>
        Public Sub GenerarNombreFicheroConRutaMasNombre(ByVal paramRuta As String,
                                                        ByVal paramSoloNombreSinExtension As String)
            If String.IsNullOrWhiteSpace(paramRuta) = True Then
                Throw New System.ArgumentException("Ruta no válida. Es [Null], [Empty ], o [WhiteSpace]", "paramRuta")
            End If
            If String.IsNullOrWhiteSpace(paramSoloNombreSinExtension) = True Then
                Throw New System.ArgumentException("El nombre, sin extensión no válido. Es [Null], [Empty ], o [WhiteSpace]", "paramSoloNombreSinExtension")
            End If
            paramRuta = GeneradorNombreFicheroLog.AñadirAlFinalDeLaRutaElCaracterDirectorySeparatorChar(paramRuta)
            ' This strips any folder and the last extension: "logs\app.txt" becomes "app".
            paramSoloNombreSinExtension = System.IO.Path.GetFileNameWithoutExtension(paramSoloNombreSinExtension)
            ' The suffix is normalised so it appears exactly once. "Datos_ABC" becomes "Datos",
            ' then "Datos_abc". "Datosabc" becomes "Datos", then "Datos_abc". The first two checks
            ' ignore case.
            If Me.IncluirElSufijoDelNombre = True Then
                If paramSoloNombreSinExtension.ToUpper.EndsWith(GeneradorNombreFicheroLog.CAMPO_SUFIJO_NOMBRE.ToUpper) = True Then
                    ' The length guards keep the name from becoming empty. "_abc" itself survives
                    ' this step, loses "abc" at the next step and ends as "__abc". "abc" ends as
                    ' "abc_abc".
                    If paramSoloNombreSinExtension.Length > 4 Then
                        'Borro cuatro posiciones en el total del nombre. Tengo que borrar el sufijo con el subrayado
                        paramSoloNombreSinExtension = paramSoloNombreSinExtension.Remove(paramSoloNombreSinExtension.Length - 4, 4)
                    End If
                End If
                ' Substring(1, 3) is "abc", the suffix without its underscore.
                If paramSoloNombreSinExtension.ToUpper.EndsWith(GeneradorNombreFicheroLog.CAMPO_SUFIJO_NOMBRE.Substring(1, 3).ToUpper) = True Then
                    If paramSoloNombreSinExtension.Length > 3 Then
                        'Borro tres posiciones en el total del nombre. Tengo que borrar el sufijo sin el subrayado
                        paramSoloNombreSinExtension = paramSoloNombreSinExtension.Remove(paramSoloNombreSinExtension.Length - 3, 3)
                    End If
                End If
                ' This comparison is case-sensitive, unlike the two above.
                If paramSoloNombreSinExtension.EndsWith(GeneradorNombreFicheroLog.CAMPO_SUFIJO_NOMBRE) = False Then
                    paramSoloNombreSinExtension = paramSoloNombreSinExtension & GeneradorNombreFicheroLog.CAMPO_SUFIJO_NOMBRE
                End If
            End If
            GenerarNombreFicheroConRutaMasNombreMasExtension(
            paramRuta,
            paramSoloNombreSinExtension,
             GeneradorNombreFicheroLog.CAMPO_EXTENSION_CON_PUNTO)
        End Sub

        ''' <summary>
        ''' Para grabar en la carpeta raiz del ejecutable.
        ''' </summary>
        ''' <param name="paramSoloNombreSinExtension"></param>
        ''' <remarks></remarks>
        Public Sub GenerarNombreFicheroEnCarpetaEjecutable(ByVal paramSoloNombreSinExtension As String)

            If String.IsNullOrWhiteSpace(paramSoloNombreSinExtension) = True Then
                Throw New System.ArgumentException("El nombre, sin extensión no válido. Es [Null], [Empty ], o [WhiteSpace]", "paramSoloNombreSinExtension")
            End If
            Dim ruta As String
            'Saco la ruta actual, en forma de cadena de caracteres
            Using obj As Ensamblado.GeneradorRutaFichero2024 = Ensamblado.GeneradorRutaFichero2024.CreateNew
                ' The name is used twice: as a subfolder of the application folder and as the file
                ' name inside it. "Errores" gives ...\Errores\Errores_abc.log.
                ruta = obj.GetRutaEnCarpetaAplicacion
                'Esta ruta me da acceso directo a la carpeta donde está el
                'Ejecutable

                ruta = Path.Combine(ruta, paramSoloNombreSinExtension)
                ruta = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(ruta)

                'Me genera el nombre del fichero con la ruta necesaria
                GenerarNombreFicheroConRutaMasNombre(ruta, paramSoloNombreSinExtension)
            End Using
        End Sub

        ''' <summary>
        ''' Para grabar en la carpeta raiz de los datos creando o buscando en esta carpeta.
        ''' </summary>
        ''' <param name="paramSoloNombreSinExtension"></param>
        ''' <remarks></remarks>
        Public Sub GenerarNombreFicheroEnCarpetaEjecutableDatosDelPrograma(ByVal paramSoloNombreSinExtension As String)
            If String.IsNullOrWhiteSpace(paramSoloNombreSinExtension) = True Then
                Throw New System.ArgumentException("El nombre, sin extensión no válido. Es [Null], [Empty ], o [WhiteSpace]", "paramSoloNombreSinExtension")
            End If
            Dim ruta As String
            'Saco la ruta actual, en forma de cadena de caracteres
            Using obj As Ensamblado.GeneradorRutaFichero2024 = Ensamblado.GeneradorRutaFichero2024.CreateNew
                ' Unlike the executable-folder variant, no subfolder named after the file is added
                ' here.
                ruta = obj.GetRutaEnCarpetaAplicacionDatosProgramaVersion
                ruta = Util.Directorios.UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(ruta)
                'Esta ruta me da acceso directo a la carpeta de datos del programa

                'Me genera el nombre del fichero con la ruta necesaria
                GenerarNombreFicheroConRutaMasNombre(ruta, paramSoloNombreSinExtension)
            End Using

        End Sub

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

    End Class 'GeneradorNombreFicheroLog

End Namespace 'GeneradorNombreFicheroLog
