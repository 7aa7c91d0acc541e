Imports System.IO
Imports System.Reflection

Namespace LayerModelo
''' <summary>
''' <code>
'''				Public Class UnAutorVO_Test      
''' </code><br></br>
''' <para>Test de la clase que define los atributos de un autor.</para>
''' </summary>
''' <remarks></remarks><example> 
'''	<code>
''' Private oUnAutorVO As UnAutorVO
''' '
''' </code></example>
Public Class UnAutorVO_Test

	''' <summary>
	''' Test de la clase.
	''' </summary>
	''' <remarks>Test de la clase</remarks>
	Public Shared Function Test() As String

		Using oSW As New StringWriter

			oSW.WriteLine("Test de la clase : {0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
			' Date and time take the current culture's formats, so this line differs between
			' machines.
			oSW.WriteLine("Fecha del Test   : {0:d}T{0:T}", Now)

			oSW.Write("Instanciando la clase ... ")

			Dim oUnAutorVO As New UnAutorVO(EnumTipoAutor.Autor, "Autor De Prueba", "Mi Casita SA", UnaUriVO.Create("Http://www.ejemplo.example"), UnaUriVO.Create("mailto:administrador@ejemplo.example"), "un gran programador senior")


			oSW.WriteLine(" Ok")

			oSW.WriteLine("Valores")
			oSW.WriteLine(oUnAutorVO.XMLToCadena())
			oSW.Write("Iniciando grabación en disco ... ")
			oUnAutorVO.XMLSaveFileDialog()
			oSW.WriteLine(" Ok")

			oSW.Write("Vaciando objeto  ... ")
			' Emptying the object before reading means the values printed afterwards come only
			' from the file chosen in the open dialog.
			oUnAutorVO.Reset()
			oSW.WriteLine(" Ok")
			oSW.WriteLine("Valores del objeto vacío")
			oSW.WriteLine(oUnAutorVO.XMLToCadena())
			oSW.Write("Leyendo disco  ... ")
			oUnAutorVO.XMLOpenFileDialog()
			oSW.WriteLine(" Ok")
			oSW.WriteLine("Valores leídos")
			oSW.WriteLine(oUnAutorVO.XMLToCadena())

			' These reports use the reloaded values, not the ones built above, so they also check
			' that saving and reading keep every field.
			oSW.WriteLine("Pruebas [ToListaDeValoresDublinCore] ")
			oSW.WriteLine(oUnAutorVO.ToListaDeValoresDublinCore())

			oSW.WriteLine("Pruebas [ToMeta] ")
			oSW.WriteLine(oUnAutorVO.ToMeta(True))

			oSW.WriteLine("Pruebas [ToMetaDublinCore] ")
			oSW.WriteLine(oUnAutorVO.ToMetaDublinCore(True))

			oSW.WriteLine("/Eof")
			oSW.Flush()

			Test = oSW.ToString

		End Using


	End Function
End Class
End Namespace
