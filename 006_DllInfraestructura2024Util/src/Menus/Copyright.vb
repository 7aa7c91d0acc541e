Namespace Menus

  ''' <summary>
  ''' Every member is Shared, and the constructor is Protected, so instances can only be created
  ''' from a derived class.
  ''' </summary>
  Public Class Copyright

    ''' <summary>
    ''' Constructor Protegido de la clase (evitar usar new)
    ''' </summary>
    Protected Sub New()
    End Sub


    ''' <summary>
    ''' Generar Textro Copyright
    ''' </summary>
    ''' <param name="paramAñoDeInicio">Año de inicio del desarrollo</param>
    Public Shared Function GenerarTextoCopyright(paramAñoDeInicio As Integer) As String
      Dim literalCopyright As String = String.Empty

      If Date.Now.Year < paramAñoDeInicio Then
        literalCopyright = String.Format(" Copyright © Desde [1997] - Pablo ('pgr77') Ortega Lázaro - {0:0000}", Date.Now.Year)
      End If

      If Date.Now.Year = paramAñoDeInicio Then
        literalCopyright = String.Format(" Copyright © Desde [1997] - Pablo ('pgr77') Ortega Lázaro - {0:0000}", Date.Now.Year)
      End If

      ' Only this branch prints two years: the start year and then the current one. Each is padded
      ' by {0:0000}, so a start year of 5 prints as 0005.
      If Date.Now.Year > paramAñoDeInicio Then
        literalCopyright = String.Format(" Copyright © Desde [1997] - Pablo ('pgr77') Ortega Lázaro - {0:0000} - {1:0000}", paramAñoDeInicio, Date.Now.Year)
      End If

      Return literalCopyright
    End Function

  End Class

End Namespace
