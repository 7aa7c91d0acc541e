Imports System.Globalization
Imports System.Windows
Namespace Directorios.ValidationRule
''' <summary>
''' WPF rule for a typed folder path. The text must be non-empty and name an existing directory. The
''' message lists the problem, or on success confirms the full path.
''' </summary>
Public Class StringConvertToDirectoryInfoValidationRule
    Inherits System.Windows.Controls.ValidationRule
    Implements IDisposable

    Public Overrides Function Validate(paramValue As Object, paramCultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult

        ' A null culture falls back to the current culture for the message writers.
        If paramCultureInfo Is Nothing Then
            paramCultureInfo = CultureInfo.CurrentCulture
        End If

        If paramValue Is Nothing Then
            Using sw As New System.IO.StringWriter(paramCultureInfo)
                sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [System.string]")
                sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                sw.Flush()
                Return New Controls.ValidationResult(False, sw.ToString)
            End Using
        End If

        Dim valueString As String
        Try
            ' A failed cast to String is caught and reported instead of propagating.
            valueString = CType(paramValue, String)
        Catch ex As Exception
            Using sw As New System.IO.StringWriter(paramCultureInfo)
                sw.WriteLine("Problemas de conversión")
                sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [System.string]")
                sw.WriteLine("Problema: {0}", ex.Message)
                sw.Flush()
                Return New Controls.ValidationResult(False, sw.ToString)
            End Using
        End Try

        Dim listaDeProblemasEncontrados As New List(Of String)
        ' esValidoOk gates every later step, so only the first failing check is reported and the
        ' list never holds more than one entry.
        Dim esValidoOk As Boolean = True
        If valueString Is Nothing Then
            listaDeProblemasEncontrados.Add("La cadena que contiene un Nombre de directorio completo, tiene un valor NULL.")
            esValidoOk = False
        End If

        If esValidoOk Then
            ' Si no hemos detectado errores
            If String.IsNullOrWhiteSpace(valueString) Then
                listaDeProblemasEncontrados.Add("La cadena que contiene un Nombre de directorio completo, Tiene un valor EMPTY o  WhiteSpace.")
                esValidoOk = False
            End If
        End If

        Dim itemDireInfo As System.IO.DirectoryInfo = Nothing
        If esValidoOk Then
            Try
                itemDireInfo = New System.IO.DirectoryInfo(valueString)
                ' Constructor and Refresh share one Try, so an exception from either is reported
                ' as a failed conversion.
                itemDireInfo.Refresh()
                ' Se ha convertido en una ruta (No elegante) y sin controles
            Catch ex As Exception
                listaDeProblemasEncontrados.Add("La cadena que contiene un Nombre de directorio completo, no ha podido ser convertida en un objeto FileInfo.")
                esValidoOk = False
            End Try

        End If

        If esValidoOk Then
            ' Read after Refresh, so Exists reflects the disk at this call.
            If itemDireInfo.Exists = False Then
                listaDeProblemasEncontrados.Add(String.Format("El directorio No existe en el disco. [{0}]", itemDireInfo.FullName))
                esValidoOk = False
            End If
        End If

        Dim textoValidacion As String
        If Not esValidoOk Then
            If listaDeProblemasEncontrados.Count > 0 Then
                Using sw As New System.IO.StringWriter(paramCultureInfo)
                    For Each item In listaDeProblemasEncontrados
                        sw.WriteLine(item)
                    Next
                    sw.Flush()
                    textoValidacion = sw.ToString
                End Using
            Else
                textoValidacion = "Hay un error, pero no hay un texto asociado - es un problema de programación"
            End If
        Else
            ' FullName is normalized by DirectoryInfo: a relative path is shown resolved against
            ' the current directory.
            textoValidacion = String.Format("La cadena con el directorio completo es CORRECTA. [{0}].", itemDireInfo.FullName)
        End If


        Return New Controls.ValidationResult(esValidoOk, textoValidacion)


    End Function
#Region "Implementation Dispouse Pattern"
    ''' <summary>
    ''' Control del estado del Dispose
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Codigo propio del elemento a borrar (Todos los elementos internos)
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' <list type="bullet">
    '''     <item>
    '''         None (Llamada)[False]
    '''     </item>
    '''     <item>
    '''         Dispose [System.idisposable.Dipose - Sub New(); End Sub](Llamada)[True]
    '''     </item>
    ''' </list>
    ''' 
    ''' </param>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Me.campoDisposedValue Then ' Si ya han llamado el objeto a Dipose, pasamos de él.
            Return ' Objeto ya borrado 
        End If
        ' (1) Si llega aquí es que NO está Borrado
        If Not paramQuienMeLLama Then ' Si ha sido el GC ... por mucho que se empeñe no sabemos nada
            Return ' El GC ha detectado el Ojeto en las teorias del GC es Basura, para nosotros... NO
        End If
        ' (2) Si ha llegado aquí es que han llamado desde L. 'End Sub': Instrucción System.IDispose 
        Me.campoDisposedValue = True ' El objeto lo voy a Borrar a partir de esta instrucción 


    End Sub

    Private campoDisposedValue As Boolean

    ''' <summary>
    '''     LIBERACION DE - Recursos No - Administrados
    ''' LIBERACION DE - Recursos Administrados
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region ' Implementation Dispouse Pattern
End Class
End Namespace
