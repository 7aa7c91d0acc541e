' Defines two report loggers on LogParaInformesBase2025 for a directory-copy check: one for every
' event and one for errors only. Each returns a fixed report file name without path or extension,
' and builds its header text on first read, caching it in a private field. Only the first class
' copies that file name into ClienteQueEjecutaEsteLog in its constructor. Disposal clears the
' cached header and then hands off to the base class.
Option Explicit On
Option Infer Off
Imports System.IO
Imports Dll_Infraestructura2024.Util.Log

''' <summary>
''' Contiene TODOS los mensajes
''' del Log.
''' </summary>
Public Class InformeLogCopiaDirectorios
    Inherits LogParaInformesBase2025

    ''' <summary>
    ''' Header cache; an empty value means the header has not been built yet.
    ''' </summary>
    Private campoTextoEncabezadoInfome As String = String.Empty

    Protected Overrides Function SoloNombreDeFicheroSinRutaSinExtension() As String
        Return "Informe_ComprobacionCopiaDirectorios_Todo"
    End Function

    Public Overrides ReadOnly Property TextoEncabezadoDelInfome As String
        Get
            ' IsNullOrWhiteSpace also catches the Nothing that Dispose leaves, so reading the
            ' header after disposal rebuilds it.
            If String.IsNullOrWhiteSpace(campoTextoEncabezadoInfome) Then
                Using laCadena As New IO.StringWriter
                    ' The header opens with a blank line before its text.
                    laCadena.WriteLine()
                    laCadena.WriteLine("Proceso de comprobación de la copia de un directorio")
                    laCadena.WriteLine("Este informe muestra TODOS los eventos ocurridos en el ")
                    laCadena.WriteLine("proceso de comprobación de que la copia de un directorio ")
                    laCadena.WriteLine("Se muestran los ficheros copiados correctamente.")
                    laCadena.WriteLine("y también los errores ocurridos y su causa.")

                    laCadena.Flush()
                    campoTextoEncabezadoInfome = laCadena.ToString()
                End Using
            End If
            Return campoTextoEncabezadoInfome
        End Get
    End Property

    Public Sub New()
        MyBase.New
        ' The client name becomes the same text as the file name,
        ' "Informe_ComprobacionCopiaDirectorios_Todo".
        Me.ClienteQueEjecutaEsteLog = Me.SoloNombreDeFicheroSinRutaSinExtension()
    End Sub
    ''' <summary>
    ''' Shadows hides the base CreateNew, so callers get this concrete type back instead of the base
    ''' type.
    ''' </summary>
    Public Shared Shadows Function CreateNew() As InformeLogCopiaDirectorios
        Return New InformeLogCopiaDirectorios()
    End Function

    ''' <summary>
    ''' Work happens only when disposing explicitly and not already disposed; a call with False does
    ''' nothing, not even the base call.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            If (paramQuienMeLLama) Then
                Me.campoTextoEncabezadoInfome = Nothing
                MyBase.Dispose(True)
            End If
        End If
    End Sub

End Class

''' <summary>
''' Contiene mensajes SÓLO de tipo ERROR
''' </summary>
Public Class InformeLogErroresEnCopiaDirectorios
    Inherits LogParaInformesBase2025

    Private campoTextoEncabezadoInfome As String = String.Empty

    Protected Overrides Function SoloNombreDeFicheroSinRutaSinExtension() As String
        Return "Informe_ComprobacionCopiaDirectorios_Errores"
    End Function

    Public Overrides ReadOnly Property TextoEncabezadoDelInfome As String
        Get
            If String.IsNullOrWhiteSpace(campoTextoEncabezadoInfome) Then
                Using laCadena As New IO.StringWriter
                    laCadena.WriteLine()
                    laCadena.WriteLine("Proceso de comprobación de la copia de un directorio")
                    laCadena.WriteLine("Este informe muestra los eventos de ERROR ocurridos en el ")
                    laCadena.WriteLine("proceso de comprobación de que la copia de un directorio ")
                    laCadena.WriteLine("Se muestran ÚNICAMENTE los errores ocurridos y su causa.")
                    laCadena.Flush()
                    campoTextoEncabezadoInfome = laCadena.ToString()
                End Using
            End If
            Return campoTextoEncabezadoInfome
        End Get
    End Property

    Public Sub New()
        MyBase.New
    End Sub
    ''' <summary>
    ''' Shadows the base factory, as in the first class, returning the errors-only type.
    ''' </summary>
    Public Shared Shadows Function CreateNew() As InformeLogErroresEnCopiaDirectorios
        Return New InformeLogErroresEnCopiaDirectorios()
    End Function

    ''' <summary>
    ''' Same guarded clean-up as the first class.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            If (paramQuienMeLLama) Then
                Me.campoTextoEncabezadoInfome = Nothing
                MyBase.Dispose(True)
            End If
        End If
    End Sub

End Class
