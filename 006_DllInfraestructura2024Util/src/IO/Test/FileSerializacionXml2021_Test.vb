' Builds a sample purchase order, writes it to an XML file through FileSerializaXmlGalvarel2021,
' reads the same file back through FileDeserializaGalvarelXml2021, and compares the CadenaXml
' strings the two helpers expose. The three nested classes form the serialized object graph, and
' each has a ToInforme text dump. Serializa and Deserializa share the file name held in Nomfic.
' Serializa has to run first so that Deserializa has a file to read, and Test calls them in that
' order.
Imports System.Xml.Serialization
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.NomFic

Namespace IO.Test
''' <summary>
''' Realiza el test de serialización y deserialización de una clase
''' </summary>
Public Class FileSerializacionXml2021_Test
    Public Class OrdenDeCompra
        Public LaDireccion As Direccion
        Public FechaOrden As String

        ''' <summary>
        ''' XmlArray makes the serializer wrap the array in one element named Items, with one child
        ''' element per article.
        ''' </summary>
        <XmlArray("Items")> Public ElArticuloPedido() As ArtículoPedido
        Public SubTotal As Decimal
        Public CostoDelEnvio As Decimal
        Public TotalCoste As Decimal

        Public Function ToInforme() As String
            Using writer = New System.IO.StringWriter
                writer.WriteLine("Clase orden de compra")
                writer.WriteLine("----")
                ' LaDireccion and ElArticuloPedido must both be set before calling this, because
                ' neither is checked for Nothing.
                writer.Write(LaDireccion.ToInforme)
                writer.WriteLine("FechaOrden    {0}", FechaOrden)
                writer.WriteLine("----")
                writer.WriteLine("Artículos pedidos:")
                For Each itemPedido As ArtículoPedido In Me.ElArticuloPedido
                    writer.Write(itemPedido.ToInforme)
                Next
                writer.WriteLine("SubTotal      {0}", SubTotal)
                writer.WriteLine("CostoDelEnvio {0}", CostoDelEnvio)
                writer.WriteLine("TotalCoste    {0}", TotalCoste)
                writer.WriteLine(" /Eof Clase orden de compra")
                writer.Flush()
                Return writer.ToString
            End Using
        End Function
    End Class

    Public Class Direccion
        ''' <summary>
        ''' Nombre is written as an attribute of the Direccion element instead of as a child
        ''' element.
        ''' </summary>
        <XmlAttribute> Public Nombre As String        '  as an attribute
        Public Line1 As String
        ''' <summary>
        ''' When Ciudad is Nothing, IsNullable False makes the serializer leave the element out
        ''' rather than write a nil marker.
        ''' </summary>
        <XmlElement(IsNullable:=False)> Public Ciudad As String
        Public Estado As String
        Public CodigoPostal As String

        Public Function ToInforme() As String
            Using writer = New System.IO.StringWriter
                writer.WriteLine("Clase Dirección")
                writer.WriteLine("Nombre       {0}", Nombre)
                writer.WriteLine("Line1        {0}", Line1)
                writer.WriteLine("Ciudad       {0}", Ciudad)
                writer.WriteLine("Estado       {0}", Estado)
                writer.WriteLine("CodigoPostal {0}", CodigoPostal)
                writer.WriteLine(" /Eof Clase Dirección")
                writer.Flush()
                Return writer.ToString
            End Using
        End Function
    End Class

    Public Class ArtículoPedido
        Public ItemName As String
        Public Descripcion As String
        Public PrecioUnidad As Decimal
        Public Cantidad As Integer
        Public ImporteTotal As Decimal

        ''' <summary>
        ''' The line total is the unit price times the quantity, for example 5.23 × 3 = 15.69.
        ''' </summary>
        Public Sub Calculate()
            Me.ImporteTotal = PrecioUnidad * Cantidad
        End Sub

        Public Function ToInforme() As String
            Using writer = New System.IO.StringWriter
                writer.WriteLine("Clase ArtículoPedido")
                writer.WriteLine("ItemName     {0}", ItemName)
                writer.WriteLine("Descripción  {0}", Descripcion)
                writer.WriteLine("PrecioUnidad {0}", PrecioUnidad)
                writer.WriteLine("Cantidad     {0}", Cantidad)
                writer.WriteLine("ImporteTotal {0}", ImporteTotal)
                writer.WriteLine(" /Eof Clase ArtículoPedido")
                writer.Flush()
                Return writer.ToString
            End Using
        End Function
    End Class

    Public Sub New()
        ' Serializa and Deserializa both use this single fixed path, so they always point at the
        ' same file.
        Me.Nomfic = New NombreDeFichero2020("E:\Borrar\PruebaSerializaXmlFile.Xml")
    End Sub

    Private Property Nomfic As NombreDeFichero2020

    ''' <summary>
    ''' Succeeds only when the two strings are exactly equal, using a case-sensitive ordinal
    ''' comparison.
    ''' </summary>
    Public Function Test() As String
        Dim strCadenoMemoriaOriginal As String = Me.Serializa
        Dim strCadenaDeserializadaOriginal As String = Me.Deserializa

        If String.Equals(strCadenoMemoriaOriginal, strCadenaDeserializadaOriginal) Then
            Return "Funciona"
        Else
            Return "PROBLEMAS - NO FUNCIONA"
        End If
    End Function

    Public Function Serializa() As String
        Dim thisOrderOriginal = New OrdenDeCompra
        Dim shipto = New Direccion() With {
                .Nombre = "Lucía Ejemplo",
                .Line1 = "1 Main St.",
                .Ciudad = "AnyTown",
                .Estado = "WA",
                .CodigoPostal = "00000"
            }
        thisOrderOriginal.LaDireccion = shipto
        ' The date comes from the clock, so the XML text is different on each day the test runs.
        thisOrderOriginal.FechaOrden = DateTime.Now.ToLongDateString
        Dim Articulo1 As New ArtículoPedido
        Articulo1.ItemName = "Widget S"
        Articulo1.Descripcion = "Small widget"
        ' CDec turns the Double literal into a Decimal, so the sums below use decimal arithmetic.
        Articulo1.PrecioUnidad = CDec(5.23)
        Articulo1.Cantidad = 3
        Articulo1.Calculate()
        Dim temp(0) As ArtículoPedido
        temp(0) = Articulo1
        thisOrderOriginal.ElArticuloPedido = temp
        '  Calculate Totals
        Dim subTotal As Decimal = 0 'subtotal
        ' With the one article, the subtotal is 15.69. Adding shipping of 12.51 gives a TotalCoste
        ' of 28.20.
        For Each lineItem As ArtículoPedido In temp
            subTotal += lineItem.ImporteTotal
        Next
        thisOrderOriginal.SubTotal = subTotal
        thisOrderOriginal.CostoDelEnvio = CDec(12.51)
        thisOrderOriginal.TotalCoste = _
            thisOrderOriginal.SubTotal + thisOrderOriginal.CostoDelEnvio

        Dim strCadenaXMLSerializada As String
        ' CadenaXml is read inside the Using block, before the helper is disposed at End Using.
        Using testSerialization = New Util.IO.Xml.FileSerializaXmlGalvarel2021(Me.Nomfic)
            testSerialization.ObjetoQueSeSerializa = thisOrderOriginal
            testSerialization.ExecuteTrabajo()
            strCadenaXMLSerializada = testSerialization.CadenaXml
        End Using
        Return strCadenaXMLSerializada
    End Function

    Public Function Deserializa() As String
        Dim thisOrderOriginal = New OrdenDeCompra
        Dim strCadenaXMLDeserializada As String
        ' An empty OrdenDeCompra is passed together with the file name when the helper is built.
        Using testDeserialization = New Util.IO.Xml.FileDeserializaGalvarelXml2021(Me.Nomfic, thisOrderOriginal)
            testDeserialization.ExecuteTrabajo()
            ' CType throws if the deserialized object is not an OrdenDeCompra. Only the XML string
            ' is returned; the rebuilt order is not compared.
            thisOrderOriginal = CType(testDeserialization.ObjetoQueSeDeserializa, FileSerializacionXml2021_Test.OrdenDeCompra)
            strCadenaXMLDeserializada = testDeserialization.CadenaXml
        End Using

        Return strCadenaXMLDeserializada


    End Function


End Class
End Namespace
