' Mirrors the open wrapper but uses the WPF SaveFileDialog. The base class title, default
' extension and generated filter are applied, and the current name is preselected when one is
' held. The name picked by the user is stored back only when the dialog returns True. Failures are
' wrapped in an exception whose message lists the current name, extension and filter.
Option Explicit On
Option Infer Off
Option Strict On

Imports System
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Namespace NomFic


    Public Class NombreDeFicheroSaveFileDialog2021
        Inherits NombreDeFicheroFileDialogBASE2021

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' The nullable result is returned unchanged, so the caller must handle True, False and
        ''' Nothing; only True changes the held name.
        ''' </summary>
        Public Function ShowDialog() As Boolean?
            Try
                Dim dialogo As New Microsoft.Win32.SaveFileDialog
                If String.IsNullOrWhiteSpace(Me.DefaultTituloVentanaFileDialog) Then
                    dialogo.Title = "Guardar [Save] un documento"
                Else
                    dialogo.Title = Me.DefaultTituloVentanaFileDialog
                End If
                ' A blank DefaultExtension falls back to ".Txt". This fixed value goes only to the
                ' dialog and is not stored in the property.
                If String.IsNullOrWhiteSpace(Me.DefaultExtension) Then
                    dialogo.DefaultExt = ".Txt"
                Else
                    dialogo.DefaultExt = Me.DefaultExtension
                End If
                ' Called after DefaultExt is set, so it also rewrites DefaultExtension and
                ' FiltroFileDialog on the instance before the dialog opens.
                dialogo.Filter = Me.GenerarTextoFiltro()
                ' Preselecting the held name lets the dialog open with the current file proposed
                ' for saving.
                If Not Me.IsEmpty Then dialogo.FileName = Me.NombreCompletoFicheroString

                Dim resultadoDelDialogo As Boolean? = dialogo.ShowDialog() ' SE ABRE EL DIALOGO
                If resultadoDelDialogo = True Then
                    Me.NombreCompletoFicheroString = dialogo.FileName
                End If

                Return resultadoDelDialogo

            Catch ex As Exception
                Dim msjTrabajadoPorControlDeExcepciones As String
                Using textoDelMensaje As New StringWriter
                    textoDelMensaje.Write("ERROR EN:")
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    textoDelMensaje.WriteLine(".")
                    textoDelMensaje.WriteLine("MENSAJE DEL CONTROL: ")
                    textoDelMensaje.WriteLine($"Falla el proceso de obtener un nombre de fichero usando un dialogo [SaveFileDialog]  ")
                    textoDelMensaje.WriteLine($"Nombre de fichero : [{Me.NombreCompletoFicheroString}] ")
                    ' These two values may already show what GenerarTextoFiltro wrote, if the
                    ' failure came after that call.
                    textoDelMensaje.WriteLine($"Default Extension : [{Me.DefaultExtension}] ")
                    textoDelMensaje.WriteLine($"Filtro            : [{Me.FiltroFileDialog}] ")
                    textoDelMensaje.WriteLine("Mensaje de error del sistema:")
                    textoDelMensaje.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    textoDelMensaje.WriteLine("Message: [{0}]", ex.Message)
                    textoDelMensaje.WriteLine("/Eof")
                    textoDelMensaje.Flush()
                    msjTrabajadoPorControlDeExcepciones = textoDelMensaje.ToString
                End Using
                ' The message is copied out before the Using block ends, and the caught exception
                ' becomes the inner exception.
                Throw New Exception(msjTrabajadoPorControlDeExcepciones, ex)
            End Try
        End Function

        ''' <summary>
        ''' Adds no cleanup of its own, so disposal runs only the base class logic, and only once,
        ''' guarded by IsDisposed.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.IsDisposed Then

                MyBase.Dispose(True)
            End If
        End Sub

    End Class

End Namespace
