Imports System.IO
Imports System.Windows
Imports System.Windows.Controls

Imports Dll_Infraestructura2024.Util.Lanzar

Imports Microsoft.VisualBasic.DateAndTime

Namespace Menus

  ''' <summary>
  ''' The private constructor and NotInheritable leave only the Shared Tools-menu entry points.
  ''' </summary>
  Public NotInheritable Class WpfMenuMisHerramientas

    Private Sub New()
    End Sub

    Public Shared Sub AccionMenuHerramientasCalculadora()
      WpfLanzarCalculadora.TryLanzarCalculadora()
    End Sub

    Public Shared Sub AccionMenuHerramientasBlokDeNotas()
      WpfLanzarNotepad.TryLanzarNotepad()
    End Sub

    Public Shared Sub AccionMenuHerramientasNavegador()
      WpfLanzarNavegadorPorDefecto.TryLanzarNavegadorPorDefecto()
    End Sub

    Public Shared Sub AccionMenuHerramientasOpciones()

      ' Manual placement means no Left or Top is set here, so the position comes from the window's
      ' own properties.
      Dim o = New WindowMenuHerramientasOpciones
      'Posicionar la ventana de forma manual
      o.WindowStartupLocation = WindowStartupLocation.Manual
      'MOSTRAR la ventana
      o.ShowDialog()
      ' ShowDialog blocks until the dialog is closed, so Close runs only after the user has
      ' dismissed it.
      o.Close()
    End Sub


    ''' <summary>
    ''' Accion de contar palabras del contenido de un TextBox de la ventana
    ''' </summary>
    Public Shared Sub AccionMenuHerramientasContarPalabras(ByRef paramVentanaPadre As Window, paramTextoBoxParaAnalizar As TextBox)
      Dim infoTextoAImprimir As String

      ' Empty or whitespace-only text opens no dialog. An informational message box is shown
      ' instead.
      If String.IsNullOrWhiteSpace(paramTextoBoxParaAnalizar.Text) Then
        '.....................................................................
        'Generar osala de mensajes.....................
        infoTextoAImprimir = "Estadísticas"
        Dim titulo As String
        Using o As StringWriter = New StringWriter()
          ' Now is local time. It is converted so the value matches the "(UTC)" label.
          o.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
          o.WriteLine("Estadísticas  : ")
          o.WriteLine("---------------------------------------------")
          o.WriteLine("PROBLEMA")
          o.WriteLine("El texto esta vacío, no se puede contar nada")
          o.WriteLine("/Eof")
          o.Flush()
          ' titulo becomes the message body, and infoTextoAImprimir becomes the caption.
          titulo = o.ToString()
        End Using
        '.....................................................................
        'Mostrar ventana informativa de errores
        Dim resultado As MessageBoxResult = MessageBox.Show(titulo, infoTextoAImprimir, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)

      Else
        '.....................................................................
        'Mostrar Ventana para contar palabras del TEXTO
        'Ventana relacionada con la principal 
        Dim o = New WindowMenuHerramientasContarPalabrasDialog()
        ' Owner must be set before ShowDialog for CenterOwner to centre on the parent. The
        ' counting call below also runs before ShowDialog, because ShowDialog blocks.
        o.Owner = paramVentanaPadre
        'Posicionar la ventana en el centro de la ventana principal
        o.WindowStartupLocation = WindowStartupLocation.CenterOwner
        'Realizar el cálculo en la ventana Hija de la principal
        o.ZAccionMenuHerramientasContarPalabras(paramTextoBoxParaAnalizar)
        'MOSTRAR la ventana
        o.ShowDialog()
        o.Close()
        '.....................................................................
      End If
    End Sub


    ''' <summary>
    ''' Accion de contar palabras en el texto  
    ''' </summary>
    Public Shared Sub AccionMenuHerramientasContarPalabras(paramTextoParaAnalizar As String)
      Dim infoTextoAImprimir As String

      ' This overload takes plain text and gives the dialog no owner or start location.
      If String.IsNullOrWhiteSpace(paramTextoParaAnalizar) Then
        '.....................................................................
        'Generar osala de mensajes.....................
        infoTextoAImprimir = "Estadísticas"
        Dim titulo As String
        Using o As StringWriter = New StringWriter()
          o.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
          o.WriteLine("Estadísticas  : ")
          o.WriteLine("---------------------------------------------")
          o.WriteLine("PROBLEMA")
          o.WriteLine("El texto esta vacío, no se puede contar nada")
          o.WriteLine("/Eof")
          o.Flush()
          titulo = o.ToString()
        End Using
        '.....................................................................
        'Mostrar ventana informativa de errores
        Dim resultado As MessageBoxResult = MessageBox.Show(titulo, infoTextoAImprimir, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)

      Else
        '.....................................................................
        'Mostrar Ventana para contar palabras del TEXTO
        Dim o = New WindowMenuHerramientasContarPalabrasDialog
        'Realizar el cálculo en la ventana
        o.ZAccionMenuHerramientasContarPalabras(paramTextoParaAnalizar)
        'MOSTRAR la ventana
        o.ShowDialog()
        o.Close()
        '.....................................................................
      End If
    End Sub

  End Class

End Namespace
