Option Strict On
Option Infer On

Imports System.IO
Imports System.Runtime
Imports Dll_Infraestructura2024.Util.IO
Imports Dll_Infraestructura2024.Util.IO.Json

Imports Dll_Infraestructura2024.Util.Log

Namespace IO.Json
    ''' <summary>
    ''' Esta clase construye un objeto que se SERIALIZA SOBRE FICHERO desde un
    ''' SAVE FILE DIALOG
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SerializaJson2024SaveDialog
        Inherits SerializaJson2024GALVAREL

        ''' <summary>
        ''' Constructor por defecto
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Crea una nueva instancia de SerializaJson2024SaveDialog
        ''' </summary>
        ''' <returns></returns>
        Shared Function CreateNew() As SerializaJson2024SaveDialog

            Return New SerializaJson2024SaveDialog

        End Function

        ''' <summary>
        ''' Almacena en formato JSON un objeto 
        ''' </summary>
        ''' <param name="paramObjetoQueSeSerializa">Objeto que se serializa</param>
        ''' <remarks>
        ''' </remarks>
        Public Sub SaveFileJson(paramObjetoQueSeSerializa As Object)

            Dim ficheroDeSalida As FileInfo = Nothing

            Try

                ' Checked before the dialog opens, so a Nothing object never prompts the user. The
                ' exception still passes through the catch below and leaves wrapped.
                If paramObjetoQueSeSerializa Is Nothing Then

                    Throw New ArgumentNullException(paramName:=NameOf(paramObjetoQueSeSerializa),
                                                     message:="[Control parámetros] El objeto que se serializa tiene un valor NULL")

                End If

                'Realizamos el cuadro de diálogo
                Using nuevoCuadroDialogoSaveFile As New WpfShowFileDialog
                    'Realizamos la elección del fichero de salida
                    nuevoCuadroDialogoSaveFile.TituloCuadroDialogo =
                                                        "Guardar (serializar) un objeto en formato Json"

                    'Establecemos un objeto de filtro
                    Dim filtroNombreFicheros As New WpfFiltros

                    filtroNombreFicheros.Add("Json", "Serialización Json")
                    nuevoCuadroDialogoSaveFile.FiltrosFicheros = filtroNombreFicheros

                    'Indicamos la extension a añadir en caso de escribir el fichero
                    'sin ninguna extensión
                    nuevoCuadroDialogoSaveFile.AddExtension = True 'ponemos priordidad a la extendion
                    'Establecemos que la extensio por defecto SOLO será
                    'sin el punto
                    nuevoCuadroDialogoSaveFile.DefaultExt = "Json"

                    ' The extension is given without the leading dot. The instance DefaultExt is
                    ' applied last during dialog setup, so this value is the one the dialog uses.
                    ficheroDeSalida = nuevoCuadroDialogoSaveFile.ShowSaveFileDialog
                End Using


                ' Nothing means the user cancelled. In that case nothing is written and no
                ' exception is raised.
                If ficheroDeSalida IsNot Nothing Then
                    SerializaJson(ficheroDeSalida, paramObjetoQueSeSerializa)
                End If

            Catch ex As Exception

                '(1) Cremos el objeto Exception
                Dim miSerializacionException As New SerializaJson2024Exception(
                      SerializaJson2024Exception.TipoExceptionE.Serializacion,
                      ficheroDeSalida,
                      paramObjetoQueSeSerializa,
                      paramObjetoQueSeSerializa?.GetType,
                      OpcionesDeSerializacion,
                      ValorSalidaCadenaJson,
                      ex.Message,
                      ex)

                '(2) Grabamos el LOG

                Using miLog2020 As New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    ' The wrapper may carry a Nothing file and a Nothing type when the failure
                    ' came before a file was chosen or from a null object. Every failure,
                    ' including the argument check, is logged before it is rethrown as
                    ' SerializaJson2024Exception.
                    miLog2020.WriteEntryError(miSerializacionException.Message,
                                            "D:\NET\Definitivos2024\Wpf_Dll_Infraestructura2024\04_Entity_Layer\04_22_Infraestructura\04_22_10_Util_IO\Json\Borrables\SerializaJson2024SaveDialog.vb")
                End Using


                '(3) Tiramos la Exception
                Throw miSerializacionException

            End Try



        End Sub

        ''' <summary>
        ''' Ejecuta el proceso de grabar en el objeto
        ''' </summary>
        Public Sub ExecuteTrabajo()

            ' The work runs on a task while Wait blocks the caller. An exception from SaveFileJson
            ' reaches the caller wrapped in an AggregateException.
            Dim execute As New Threading.Tasks.Task(Sub()
                                        SaveFileJson(ValorEntradaObjetoQueSeSerializa)
                                    End Sub)
            execute.Start()
            execute.Wait()

        End Sub

    End Class


End Namespace
