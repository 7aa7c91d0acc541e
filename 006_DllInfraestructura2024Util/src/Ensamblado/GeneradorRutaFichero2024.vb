' Builds and caches directory paths rooted at the folder holding the executing assembly: that
' folder itself, a DatosPrograma subfolder, and a per-version subfolder beneath it, plus a
' subfolder of the system temp directory. Each cached property computes its value on first read
' and builds on the level above it, so reading the version path also fills the two caches above
' it. Every path passes through PonerSeparadorFinalRuta, so it ends with one directory separator
' and can be joined straight to a file name. FabricaRutas picks one of these paths from an
' enumeration value, and ToInforme prints them all for visual checking.
Imports Dll_Infraestructura2024.Util.Enumeraciones
Imports System.IO

Namespace Ensamblado

    '''<inheritdoc cref="IGeneradorRutaFichero2024"/>
    Public Class GeneradorRutaFichero2024

        Implements IGeneradorRutaFichero2024

#Region "Campos privados"

        ''' <summary>
        ''' Cache for the assembly folder path; empty means not computed yet.
        ''' </summary>
        Private CampoRutaEnCarpetaAplicacion As String = String.Empty

        ''' <summary>
        ''' Cache for the DatosPrograma path, derived from the assembly folder cache.
        ''' </summary>
        Private CampoRutaEnCarpetaAplicacionDatosPrograma As String = String.Empty

        ''' <summary>
        ''' Cache for the version path, derived from the DatosPrograma cache.
        ''' </summary>
        Private CampoRutaEnCarpetaAplicacionDatosProgramaVersion As String = String.Empty

#End Region 'Campos privados

#Region "Constantes privadas"

        Private Const DATOS_PROGRAMA As String = "DatosPrograma"

#End Region 'Constantes privadas

#Region "Propiedades públicas"

        Public ReadOnly Property GetRutaEnCarpetaAplicacion As String Implements IGeneradorRutaFichero2024.GetRutaEnCarpetaAplicacion
            Get
                ' Empty, whitespace and Nothing all trigger recomputation, so after Dispose has
                ' set the field to Nothing the property rebuilds the path instead of failing.
                If String.IsNullOrWhiteSpace(CampoRutaEnCarpetaAplicacion) Then
                    Using wrapper As New WrapperEnsambladoGetNombre

                        CampoRutaEnCarpetaAplicacion = wrapper.SoloRutaDelEnsamblado

                    End Using 'wrapper

                    ' The wrapper's SoloRutaDelEnsamblado already appends a separator, so this
                    ' call normally leaves the text unchanged and only keeps the
                    ' trailing-separator rule in one place.
                    CampoRutaEnCarpetaAplicacion = PonerSeparadorFinalRuta(CampoRutaEnCarpetaAplicacion)

                End If 'String

                Return CampoRutaEnCarpetaAplicacion

            End Get
        End Property 'GetRutaEnCarpetaAplicacion

        Public ReadOnly Property GetRutaEnCarpetaAplicacionDatosPrograma As String Implements IGeneradorRutaFichero2024.GetRutaEnCarpetaAplicacionDatosPrograma
            Get
                If String.IsNullOrWhiteSpace(CampoRutaEnCarpetaAplicacionDatosPrograma) Then

                    Dim ruta As String = GetRutaEnCarpetaAplicacion
                    ' The input already ends with a separator, so Path.Combine adds none:
                    ' "C:\App\" becomes "C:\App\DatosPrograma", and the next line turns it into
                    ' "C:\App\DatosPrograma\".
                    ruta = Path.Combine(ruta, DATOS_PROGRAMA)
                    ruta = PonerSeparadorFinalRuta(ruta)

                    CampoRutaEnCarpetaAplicacionDatosPrograma = ruta

                End If 'String

                Return CampoRutaEnCarpetaAplicacionDatosPrograma

            End Get
        End Property 'GetRutaEnCarpetaAplicacionDatosPrograma

        Public ReadOnly Property GetRutaEnCarpetaAplicacionDatosProgramaVersion As String Implements IGeneradorRutaFichero2024.GetRutaEnCarpetaAplicacionDatosProgramaVersion
            Get
                If String.IsNullOrWhiteSpace(CampoRutaEnCarpetaAplicacionDatosProgramaVersion) Then

                    Dim ruta As String = GetRutaEnCarpetaAplicacionDatosPrograma

                    Dim version As String
                    ' The version text becomes a folder name under DatosPrograma, giving for
                    ' example "C:\App\DatosPrograma\<version>\"; it is read once and then cached
                    ' as part of the full path.
                    Using versionAssembly As New WrapperEnsambladoGetVersion

                        version = versionAssembly.ToStringVersionParaRutaFicherosCuatroCifras()

                    End Using 'versionAssembly

                    ruta = Path.Combine(ruta, version)
                    ruta = PonerSeparadorFinalRuta(ruta)

                    CampoRutaEnCarpetaAplicacionDatosProgramaVersion = ruta

                End If 'String.IsNullOrWhiteSpace(CampoRutaEnCarpetaAplicacionDatosProgramaVersion)

                Return CampoRutaEnCarpetaAplicacionDatosProgramaVersion

            End Get
        End Property 'GetRutaEnCarpetaAplicacionDatosProgramaVersion

        ''' <summary>
        ''' Dará mal, pues es genérica del uso
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property GetRutaEnCaretaTemporal As String Implements IGeneradorRutaFichero2024.GetRutaEnCaretaTemporal
            Get

                ' Unlike the three paths above, this one is not cached: Path.GetTempPath is called
                ' again on every read.
                Dim rutaTmp As String

                rutaTmp = Path.GetTempPath()
                ' Adds a fixed subfolder name to the temp folder; the folder is not created here,
                ' only the path text is built.
                rutaTmp = Path.Combine(rutaTmp, "evsatix")

                rutaTmp = PonerSeparadorFinalRuta(rutaTmp)

                Return rutaTmp

            End Get
        End Property 'GetRutaEnCaretaTemporal

#End Region 'Propiedades públicas

#Region "Funciones públicas"

        ''' <summary>
        ''' Aplica al final un separador de directorios. Vale para primera vez o ampliación 
        ''' </summary>
        ''' <param name="paramRuta">Ruta base</param>
        ''' <returns>Ruta base seguida de un separador al final (sea '\' u otro)</returns>
        Public Function PonerSeparadorFinalRuta(ByVal paramRuta As String) As String Implements IGeneradorRutaFichero2024.PonerSeparadorFinalRuta

            ' Either separator counts as already terminated, so "C:/App/" is returned unchanged
            ' while "C:\App" becomes "C:\App\" on Windows; at most one character is ever added.
            If (Not paramRuta.EndsWith(Path.DirectorySeparatorChar)) AndAlso
               (Not paramRuta.EndsWith(Path.AltDirectorySeparatorChar)) Then
                paramRuta &= Path.DirectorySeparatorChar
            End If 'Not paramRuta.EndsWith(Path.DirectorySeparatorChar)

            Return paramRuta

        End Function 'PonerSeparadorFinalRuta


        ''' <summary>
        ''' Factory that returns the same result as calling New directly.
        ''' </summary>
        Public Shared Function CreateNew() As GeneradorRutaFichero2024

            Return New GeneradorRutaFichero2024

        End Function 'CreateNew

        Public Function FabricaRutas(ByVal paramTipoDeRutaE As GeneradorRutaTipoDeRutaE) As String Implements IGeneradorRutaFichero2024.FabricaRutas

            Dim retorno As String

            Try

                Select Case paramTipoDeRutaE

                    ' None falls back to the executable folder, the same path that
                    ' EnCarpetaEjecutable returns.
                    Case GeneradorRutaTipoDeRutaE.None
                        retorno = GetRutaEnCarpetaAplicacion

                    Case GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable
                        retorno = GetRutaEnCarpetaAplicacion

                    Case GeneradorRutaTipoDeRutaE.EnCarpetaDatosPrograma
                        retorno = GetRutaEnCarpetaAplicacionDatosPrograma

                    Case GeneradorRutaTipoDeRutaE.EnCarpetaVersion
                        retorno = GetRutaEnCarpetaAplicacionDatosProgramaVersion

                    Case GeneradorRutaTipoDeRutaE.EnCarpetaTemporal
                        retorno = GetRutaEnCaretaTemporal

                    Case Else
                        ' Any value outside the five listed cases, such as an integer cast to the
                        ' enumeration, raises this exception with the method name.
                        Throw New EnumeracionElseException2020(paramTipoDeRutaE, NameOf(FabricaRutas))

                End Select

            Catch ex As Exception
                ' Rethrows the exception with its original stack trace, so callers see the failure
                ' from the property or the Select exactly as raised.
                Throw
            End Try

            Return retorno

        End Function 'FabricaRutas

        ''' <summary>
        ''' Builds a plain-text report in which each path appears twice, once read from its property
        ''' and once through FabricaRutas, so the two blocks should match line for line; "{0,-25}"
        ''' pads each label on the right to 25 characters.
        ''' </summary>
        Friend Shared Function ToInforme() As String

            Dim sOut As String

            Using generador As IGeneradorRutaFichero2024 = New GeneradorRutaFichero2024

                Using swOut As New StringWriter

                    swOut.WriteLine()
                    swOut.WriteLine("----")
                    ' Reflection supplies the name of the declaring class, so the report header
                    ' follows the class name.
                    swOut.WriteLine("Clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    swOut.WriteLine("Prueba generar rutas  ")
                    swOut.WriteLine("IMPORTANTE -  La comprobaciÓn de resultados es VISUAL  ")
                    swOut.WriteLine()
                    swOut.WriteLine("----")
                    swOut.WriteLine("Datos de esta clase")
                    swOut.WriteLine("{0,-25}: [{1}]", "Aplicación     ", generador.GetRutaEnCarpetaAplicacion)
                    swOut.WriteLine("{0,-25}: [{1}]", "DatosPrograma  ", generador.GetRutaEnCarpetaAplicacionDatosPrograma)
                    swOut.WriteLine("{0,-25}: [{1}]", "Version        ", generador.GetRutaEnCarpetaAplicacionDatosProgramaVersion)
                    swOut.WriteLine("{0,-25}: [{1}]", "Temporal       ", generador.GetRutaEnCaretaTemporal)
                    swOut.WriteLine()
                    swOut.WriteLine("Datos de esta clase con la fábrica")
                    swOut.WriteLine("{0,-25}: [{1}]", "Fabrica - None           ", generador.FabricaRutas(GeneradorRutaTipoDeRutaE.None))
                    swOut.WriteLine("{0,-25}: [{1}]", "Fabrica - Aplicación     ", generador.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable))
                    swOut.WriteLine("{0,-25}: [{1}]", "Fabrica - DatosPrograma  ", generador.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaDatosPrograma))
                    swOut.WriteLine("{0,-25}: [{1}]", "Fabrica - Version        ", generador.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaVersion))
                    swOut.WriteLine("{0,-25}: [{1}]", "Fabrica - Temporal       ", generador.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaTemporal))

                    swOut.WriteLine()
                    swOut.WriteLine("/Eof")
                    swOut.WriteLine()
                    swOut.Flush()
                    sOut = swOut.ToString

                End Using 'swOut

            End Using 'generador

            Return sOut

        End Function 'ToInforme

#End Region 'Funciones públicas

#Region "Constructores"

        ''' <summary>
        ''' Needs no setup, because every path is computed lazily on first read.
        ''' </summary>
        Public Sub New()

        End Sub 'New

#End Region 'Constructores

#Region "Miembros de IDisposable"

        ''' <summary>
        ''' Set by Dispose(True); it only stops cleanup from running twice, and the path properties
        ''' still work afterwards.
        ''' </summary>
        Private campoDisposedValue As Boolean   '= false;
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Dispose(disposing As Boolean) se ejecuta en dos distintos contextos. Si paramQuienMeLLama valor true entonces el método se ha 
        '''  invocado desde el código del propio usuario. En este caso, los objetos administrados y no administrados pueden liberarse. 
        ''' Si paramQuienMeLLama vale false, al objeto quienMeLLama finalizado por el administrador de memoria en segundo plano.
        ''' En este caso, sólo deberían liberarse los recursos no administrados.
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks>
        ''' Non-virtual, Dispose()-method, disposing-method and finalizer-method.
        ''' </remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Repeated Dispose calls find the flag set and do nothing; with paramQuienMeLLama
            ' False nothing is released, because the class holds only strings.
            If Not campoDisposedValue Then
                If paramQuienMeLLama Then

                    campoDisposedValue = True

                    'Release unmanaged and managed resources up to (but excluding) System.Object.
                    CampoRutaEnCarpetaAplicacion = Nothing

                    ' Clearing the caches means any later read recomputes the paths from scratch.
                    CampoRutaEnCarpetaAplicacionDatosPrograma = Nothing

                    CampoRutaEnCarpetaAplicacionDatosProgramaVersion = Nothing

                Else
                    'No counterpart in unmanaged code.
                End If
            End If
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            'Do not change this code. 
            Dispose(True)
            ' Dispose(True) has already done all the cleanup, so the garbage collector is told not
            ' to run a finalizer for this instance.
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'Miembros de IDisposable

    End Class 'GeneradorRutaFichero2024

End Namespace 'Dll_Infraestructura2024.Util.Ensamblado
