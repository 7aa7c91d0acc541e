' Round-trips one sample object through a JSON file to exercise the serializer and deserializer
' pair. Test builds a Usuario with nested Direccion entries and has SerializaJson2024GALVAREL
' write it to a fixed path. It then has a new DeserializaJson2024GALVAREL read the same file back
' as the Usuario type. The debugger breaks let the file and the rebuilt object be inspected.
Imports System.IO
Imports Dll_Infraestructura2024.Util.Log


Namespace IO.Json
    Public Class SerializacionJsonTEST

        Public Class Usuario

            Public Property Name As String
            Public Property Age As Integer
            Public Property IsAlive As Boolean
            Public Property Languages As List(Of String)
            Public Property LastAccess As DateTime
            ''' <summary>
            ''' Keyed entries such as "Home" and "Office" travel as JSON object members, each
            ''' holding a nested Direccion.
            ''' </summary>
            Public Property Addresses As Dictionary(Of String, Direccion)
            Public Property ExtraInfo As String

        End Class

        Public Class Direccion

            Public Property Street As String
            Public Property City As String
            Public Property State As String
            Public Property Zip As String

        End Class
        Public Shared Sub Test()

            Dim usuario = New Usuario() With {
                .Name = "Juan Ejemplo",
                .Age = 30,
                .IsAlive = True,
                .Languages = New List(Of String) From {
                        "Español",
                        "Ingles"
                    },
                .LastAccess = Date.Now,
                .Addresses = New Dictionary(Of String, Direccion) From {
                    {"Home", New Direccion() With {
                        .Street = "Rua Exemplo, 1",
                        .City = "Lisboa"
                        }
                    },
                    {"Office", New Direccion() With {
                        .Street = "Avenida Ejemplo, 34",
                        .City = "Madrid",
                        .Zip = "28080"
                        }
                    }
                }
            }

            Dim ficheroJson As New FileInfo("E:\Json\Usuarios.json")

            ' The file name and the object must be set before ExecuteTrabajo runs.
            Dim serializar As New SerializaJson2024GALVAREL

            serializar.ValorEntradaNombreFicheroFI = ficheroJson

            serializar.ValorEntradaObjetoQueSeSerializa = usuario

            serializar.ExecuteTrabajo()

            Debugger.Break()

            Dim deserializar As New DeserializaJson2024GALVAREL

            deserializar.ValorEntradaNombreFicheroFI = ficheroJson
            ' The deserializer needs both the file and the type; if either is Nothing,
            ' DeserializaJson throws, logs, and rethrows a SerializaJson2024Exception. Its stored
            ' output starts as Nothing, so the type-match check is skipped here.
            deserializar.ValorEntradaTypeObjetoQueSeDeserializa = usuario.GetType

            ' Blocks until the background deserialization task finishes.
            deserializar.ExecuteTrabajo()

            ' CType fails if the result is not a Usuario; a JSON null gives Nothing.
            Dim UserDeserializado As Usuario = CType(deserializar.ValorSalidaObjetoQueSeDeserializa, Usuario)

            Debugger.Break()

        End Sub

    End Class


End Namespace
