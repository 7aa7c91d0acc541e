' Represents a country with no data: every inherited property stays Nothing. Its factory and parse
' methods ignore their arguments and return a fresh empty instance.
Option Strict On
Option Explicit On
Option Infer Off

<Serializable>
Public Class UnPaisVoNothing
    Inherits UnPaisVo

    Protected Sub New()
        MyBase.New()
    End Sub

    ' [REGLA-101-Create+New]
    Public Shared Shadows Function CreateNew() As UnPaisVoNothing
        Return New UnPaisVoNothing()

    End Function

    Private Shared Shadows Function Create(paramCodigo_ISO_3166_ALPHA_2 As String,
                                           paramCodigo_ISO_3166_ALPHA_3 As String,
                                           paramCodigo_Numerico As String,
                                           paramNombre_ISO_oficial As String,
                                           paramNombre_Español As String,
                                           paramNombre_Ingles As String,
                                           paramNombre_Frances As String,
                                           paramCapitalDelPais As String,
                                           paramDominioDeNivelSuperior As String,
                                           paramPrefijoTelefonicoInternacional As String,
                                           paramObservaciones As String) As UnPaisVoNothing

        Return New UnPaisVoNothing()

    End Function


    Public Overloads Shared Function Parse(paramcadenaEntrada As String) As UnPaisVoNothing

        Return UnPaisVoNothing.CreateNew
    End Function

    ''' <summary>
    ''' Unlike ToCsvRegistro below, this overrides the base method, so the empty text also appears
    ''' through an UnPaisVo reference.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Empty
    End Function


    ''' <summary>
    ''' The base ToCsvRegistro is not Overridable, so this version, which returns an empty string,
    ''' runs only through a variable typed UnPaisVoNothing. Through an UnPaisVo reference the base
    ''' method writes eleven empty quoted fields.
    ''' </summary>
    Public Function ToCsvRegistro() As String
        Return String.Empty
    End Function

End Class
