''' <summary>
''' POJO, (POCO), Modelo de los datos.
''' POJO, Clase simple
''' </summary>
<Serializable()>
Public Class UnIdiomaVONothing
    Inherits UnIdiomaVO

#Region "Propiedades privadas"

#End Region

#Region "Constructores"

    ''' <summary>
    ''' Necesario para patron, Factory
    ''' no podemos crear una instancia de esta clase si solo su padre directo,
    ''' puede instanciarla. de ahi que el contructor es PROTECTED
    ''' ( lo heredan sus hijas directas, pero no sus nietas, PRIVATE )
    '''  pero no un publico TODOS
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        ' Every placeholder gets the same six values, so any two placeholders compare equal.
        Me.Codigo_ISO_3166_ALPHA_3 = "---"
        Me.Codigo_ISO_3166_ALPHA_3_Terminologico = "---"
        Me.Codigo_ISO_3166_ALPHA_2 = "--"
        Me.Nombre_Ingles = "none"
        Me.Nombre_Frances = String.Empty
        Me.Nombre_Español = String.Empty
    End Sub

    Public Shared Shadows Function CreateNew() As UnIdiomaVONothing
        Return New UnIdiomaVONothing
    End Function

    ''' <summary>
    ''' All arguments are ignored and the result is always a placeholder. Shadows hides the base
    ''' method only when it is called through UnIdiomaVONothing.
    ''' </summary>
    Public Shared Shadows Function Create(paramID639_Alfa3Char As String,
                                 paramID639_Alfa3Char_Term As String,
                                 paramID639_Alfa2Char As String,
                                 paramNombreIngles As String,
                                 paramNombreFrances As String
                                   ) As UnIdiomaVO

        ' Reglas de negocio del objeto..  si existen se aplican
        Return New UnIdiomaVONothing

    End Function

    ''' <summary>
    ''' The input string is never read, so any value, Nothing included, yields a placeholder.
    ''' </summary>
    Public Shared Shadows Function Parse(paramcadenaEntrada As String) As UnIdiomaVO
        Return New UnIdiomaVONothing
    End Function

    ''' <summary>
    ''' Sobreescribo el to.string por defecto
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        ' Empty text makes the placeholder show blank wherever ToString is used for display,
        ' instead of the base column format.
        Return String.Empty
    End Function

#End Region

End Class
