' Shows the WPF OpenFileDialog, filling it from the base class settings and storing the chosen
' file name back into the instance. The title and default extension fall back to fixed texts when
' blank. The filter comes from GenerarTextoFiltro, and an existing name is preselected. The
' nullable result of the dialog is returned to the caller unchanged.
Option Explicit On
Option Infer Off
Option Strict On

Imports System
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Namespace NomFic


    Public Class NombreDeFicheroOpenFileDialog2021
        Inherits NombreDeFicheroFileDialogBASE2021

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Returns True when a file was accepted, and in that case the held file name is replaced.
        ''' Any other result leaves the name as it was.
        ''' </summary>
        Public Function ShowDialog() As Boolean?
            Dim resultadoDelDialogo As Boolean?
            Try
                Dim dialogo As New Microsoft.Win32.OpenFileDialog
                If String.IsNullOrWhiteSpace(Me.DefaultTituloVentanaFileDialog) Then
                    dialogo.Title = "Leer [Open] un documento."
                Else
                    dialogo.Title = Me.DefaultTituloVentanaFileDialog
                End If
                If String.IsNullOrWhiteSpace(Me.DefaultExtension) Then
                    dialogo.DefaultExt = ".Txt"
                Else
                    ' The value is read before GenerarTextoFiltro runs, so the dialog gets the
                    ' caller's casing, while the property itself ends up lowercased.
                    dialogo.DefaultExt = Me.DefaultExtension
                End If
                dialogo.Filter = Me.GenerarTextoFiltro
                If Not Me.IsEmpty Then dialogo.FileName = Me.NombreCompletoFicheroString

                resultadoDelDialogo = dialogo.ShowDialog() ' SE ABRE EL DIALOGO
                ' Comparing the nullable result with True yields False or Nothing for any other
                ' outcome, and both skip the assignment.
                If resultadoDelDialogo = True Then
                    Me.NombreCompletoFicheroString = dialogo.FileName
                End If

                Return resultadoDelDialogo

            Catch ex As Exception
                Using textoDelMensaje As New StringWriter
                    textoDelMensaje.Write("ERROR EN:")
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    textoDelMensaje.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    textoDelMensaje.WriteLine(".")
                    textoDelMensaje.WriteLine("MENSAJE DEL CONTROL: ")
                    textoDelMensaje.WriteLine($"Falla el proceso de obtener un nombre de fichero usando un dialogo [OpenFileDialog] ")
                    textoDelMensaje.WriteLine($"Nombre de fichero : [{Me.NombreCompletoFicheroString}] ")
                    textoDelMensaje.WriteLine("Mensaje de error del sistema:")
                    textoDelMensaje.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    textoDelMensaje.WriteLine("Message: [{0}]", ex.Message)
                    textoDelMensaje.WriteLine("/Eof")
                    ' The message text is taken before the throw leaves the Using block, which
                    ' then disposes the writer. The caught exception becomes the inner exception.
                    Throw New Exception(textoDelMensaje.ToString(), ex)
                End Using
            End Try
        End Function

        ''' <summary>
        ''' Has no state of its own to clear, so it only hands over to the base disposal.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.IsDisposed Then

                MyBase.Dispose(True)
            End If
        End Sub

    End Class

End Namespace
