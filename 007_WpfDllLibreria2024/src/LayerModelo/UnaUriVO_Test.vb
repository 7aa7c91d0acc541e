Imports System.IO
Imports System.Reflection

Namespace LayerModelo
''' <summary>
''' Test de la clase : UnaUriVO_Test
''' Método : Test()
''' </summary>
''' <remarks>Creado 07/10/2020 Modificado 07/10/2020</remarks>
Public Class UnaUriVO_Test

    ''' <summary>
    ''' Test()
    ''' </summary>
    ''' <returns>
    ''' Devuelve en formato String el resultado de hacer la prueba.
    ''' GrabarDisco(paramStrNombre), con la consecuente serialización en formato XML
    ''' </returns>
    ''' <remarks>Creado 07/10/2020 Modificado 07/10/2020</remarks>
    Public Shared Function Test() As String
        ' Builds a text report of a save, reset and reload round trip. An exception from any step
        ' propagates, so no partial report is returned.
        Dim strCadena As String
        Using swMensaje = New StringWriter
            swMensaje.WriteLine("Test de la clase : {0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
            ' The date and time use current culture formats, so the report text differs between
            ' machines.
            swMensaje.WriteLine("Fecha del Test   : {0:d}T{0:T}", Now)
            swMensaje.Write("Instanciando la clase ... ")
            Dim MiObjeto As UnaUriVO
            MiObjeto = New UnaUriVO("Uri generada", "dirección salida", "DireccionLLegada", ETipoDireccion.Relativa)
            swMensaje.WriteLine(" Ok")
            swMensaje.WriteLine("Valores")
            swMensaje.WriteLine(MiObjeto.XMLToCadena)
            swMensaje.Write("Iniciando grabación en disco ... ")
            MiObjeto.XMLSaveFileDialog()
            swMensaje.WriteLine(" Ok")
            swMensaje.Write("Vaciando objeto  ... ")
            ' Reset runs between the save and the load, so the last dump can only show values read
            ' back from the file.
            MiObjeto.Reset()
            swMensaje.WriteLine(" Ok")
            swMensaje.WriteLine("Valores del objeto vacío")
            swMensaje.WriteLine(MiObjeto.XMLToCadena)
            swMensaje.Write("Leyendo disco  ... ")
            MiObjeto.XMLOpenFileDialog()
            swMensaje.WriteLine(" Ok")
            swMensaje.WriteLine("Valores leídos")
            swMensaje.WriteLine(MiObjeto.XMLToCadena)
            swMensaje.WriteLine("/Eof")
            swMensaje.Flush()
            strCadena = swMensaje.ToString
        End Using
        Return strCadena

    End Function

End Class
End Namespace
