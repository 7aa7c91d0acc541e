' Holds one country's codes and names as eleven string properties and turns them into CSV text.
' Instances come from the factory methods or the copy constructor, because the parameterless
' constructor is protected; the copy paths transfer every property one by one. ToCsvCabeceras
' produces the comment block and quoted header row, and ToCsvRegistro produces one quoted data row
' in the same column order, so the two must change together. Dispose only blanks the properties
' and records that it ran.
Option Strict On
Option Explicit On
Option Infer Off

<Serializable>
Public Class UnPaisVo
    Implements IDisposable '(1 de 3)


    Public Property Codigo_ISO_3166_ALPHA_2 As String
    Public Property Codigo_ISO_3166_ALPHA_3 As String
    Public Property Codigo_Numerico As String
    Public Property Nombre_ISO_oficial As String
    Public Property Nombre_Español As String
    Public Property Nombre_Ingles As String
    Public Property Nombre_Frances As String
    Public Property Capital_DelPais As String
    Public Property Dominio_Nivel_Superior As String
    Public Property Prefijo_Telefonico_Internacional As String
    Public Property Observaciones As String


    ''' <summary>
    ''' Protected so outside code must go through CreateNew or Create, while the subclass can still
    ''' chain to it.
    ''' </summary>
    Protected Sub New()

    End Sub


    Public Shared Function CreateNew() As UnPaisVo
        Return New UnPaisVo()

    End Function

    Public Shared Function Create(paramCodigo_ISO_3166_ALPHA_2 As String,
                                  paramCodigo_ISO_3166_ALPHA_3 As String,
                                  paramCodigo_Numerico As String,
                                  paramNombre_ISO_oficial As String,
                                  paramNombre_Español As String,
                                  paramNombre_Ingles As String,
                                  paramNombre_Frances As String,
                                  paramCapitalDelPais As String,
                                  paramDominioDeNivelSuperior As String,
                                  paramPrefijoTelefonicoInternacional As String,
                                  paramObservaciones As String) As UnPaisVo

        Return New UnPaisVo() With {
        .Codigo_ISO_3166_ALPHA_2 = paramCodigo_ISO_3166_ALPHA_2,
        .Codigo_ISO_3166_ALPHA_3 = paramCodigo_ISO_3166_ALPHA_3,
        .Codigo_Numerico = paramCodigo_Numerico,
        .Nombre_ISO_oficial = paramNombre_ISO_oficial,
        .Nombre_Español = paramNombre_Español,
        .Nombre_Ingles = paramNombre_Ingles,
        .Nombre_Frances = paramNombre_Frances,
        .Capital_DelPais = paramCapitalDelPais,
        .Dominio_Nivel_Superior = paramDominioDeNivelSuperior,
        .Prefijo_Telefonico_Internacional = paramPrefijoTelefonicoInternacional,
        .Observaciones = paramObservaciones
        }
    End Function


    ''' <summary>
    ''' Builds a separate instance with the same values; the strings themselves are shared, which is
    ''' harmless because .NET strings are immutable. Passing Nothing fails with a
    ''' NullReferenceException on the first property read.
    ''' </summary>
    Public Shared Function Create(paramUnObjetoPaisVo As UnPaisVo) As UnPaisVo

        Return New UnPaisVo() With {
        .Codigo_ISO_3166_ALPHA_2 = paramUnObjetoPaisVo.Codigo_ISO_3166_ALPHA_2,
        .Codigo_ISO_3166_ALPHA_3 = paramUnObjetoPaisVo.Codigo_ISO_3166_ALPHA_3,
        .Codigo_Numerico = paramUnObjetoPaisVo.Codigo_Numerico,
        .Nombre_ISO_oficial = paramUnObjetoPaisVo.Nombre_ISO_oficial,
        .Nombre_Español = paramUnObjetoPaisVo.Nombre_Español,
        .Nombre_Ingles = paramUnObjetoPaisVo.Nombre_Ingles,
        .Nombre_Frances = paramUnObjetoPaisVo.Nombre_Frances,
        .Capital_DelPais = paramUnObjetoPaisVo.Capital_DelPais,
        .Dominio_Nivel_Superior = paramUnObjetoPaisVo.Dominio_Nivel_Superior,
        .Prefijo_Telefonico_Internacional = paramUnObjetoPaisVo.Prefijo_Telefonico_Internacional,
        .Observaciones = paramUnObjetoPaisVo.Observaciones
        }
    End Function

    ''' <summary>
    ''' Performs the same copy as the Create overload that takes an instance, but as a public
    ''' constructor; keep both in step when a property is added.
    ''' </summary>
    Public Sub New(paramUnObjetoPaisVo As UnPaisVo)

        Codigo_ISO_3166_ALPHA_2 = paramUnObjetoPaisVo.Codigo_ISO_3166_ALPHA_2
        Codigo_ISO_3166_ALPHA_3 = paramUnObjetoPaisVo.Codigo_ISO_3166_ALPHA_3
        Codigo_Numerico = paramUnObjetoPaisVo.Codigo_Numerico
        Nombre_ISO_oficial = paramUnObjetoPaisVo.Nombre_ISO_oficial
        Nombre_Español = paramUnObjetoPaisVo.Nombre_Español
        Nombre_Ingles = paramUnObjetoPaisVo.Nombre_Ingles
        Nombre_Frances = paramUnObjetoPaisVo.Nombre_Frances
        Capital_DelPais = paramUnObjetoPaisVo.Capital_DelPais
        Dominio_Nivel_Superior = paramUnObjetoPaisVo.Dominio_Nivel_Superior
        Prefijo_Telefonico_Internacional = paramUnObjetoPaisVo.Prefijo_Telefonico_Internacional
        Observaciones = paramUnObjetoPaisVo.Observaciones
    End Sub


    'REGLA-404  "sobrescribo-ToString-Object"...
    'Por si necesitamos ver alguna de las propiedades de la clase...
    Public Overrides Function ToString() As String
        ' Width 3 right-aligns the alpha-3 code, width 2 right-aligns the alpha-2 code, and -35
        ' left-aligns the official name, padding it with spaces up to 35 characters. Longer values
        ' are not cut, so a 40-character name overruns the column. A Nothing value prints as
        ' blanks of that width.
        Return $"| {Codigo_ISO_3166_ALPHA_3,3} | {Codigo_ISO_3166_ALPHA_2,2} | {Nombre_ISO_oficial,-35}"

    End Function


    ''' <summary>
    ''' Every line of the result begins with a semicolon, including the header row, whose first
    ''' field is prefixed with one. The header row ends without a line break, leaving the separator
    ''' between it and any record to whoever joins them.
    ''' </summary>
    Public Shared Function ToCsvCabeceras() As String

        Using miauxRetorno As New IO.StringWriter

            'Agrego Información a los comentarios de CABECERA del Fichero...
            miauxRetorno.WriteLine("; -----------------------------------")
            miauxRetorno.WriteLine("; Países según el código ISO 3166    ")
            miauxRetorno.WriteLine("; Fecha de creación [2020-01-03]     ")
            miauxRetorno.WriteLine("; -----------------------------------")

            'Título de la primera linea...
            miauxRetorno.Write(";{0}{1}{0},", Chr(34), "Codigo_ISO_3166_ALPHA_2")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Codigo_ISO_3166_ALPHA_3")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Codigo_Numerico")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Nombre_ISO_oficial")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Nombre_Español")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Nombre_Ingles")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Nombre_Frances")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Capital_Del_Pais")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Top_Level_Domain")
            miauxRetorno.Write("{0}{1}{0},", Chr(34), "Prefijo_Telefonico_Internacional")
            miauxRetorno.Write("{0}{1}{0}", Chr(34), "Observaciones")
            miauxRetorno.Flush()
            Return miauxRetorno.ToString
        End Using
    End Function


    Public Function ToCsvRegistro() As String

        Using miauxRetorno As New IO.StringWriter

            ' Each value is run through CampoCsv, wrapped in Chr(34), the double quote, and
            ' followed by a comma, except for the last column. A value a"b becomes "a""b" and
            ' Nothing becomes "". The column order must match ToCsvCabeceras.
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Codigo_ISO_3166_ALPHA_2))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Codigo_ISO_3166_ALPHA_3))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Codigo_Numerico))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Nombre_ISO_oficial))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Nombre_Español))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Nombre_Ingles))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Nombre_Frances))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Capital_DelPais))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Dominio_Nivel_Superior))
            miauxRetorno.Write("{0}{1}{0},", Chr(34), CampoCsv(Prefijo_Telefonico_Internacional))
            miauxRetorno.Write("{0}{1}{0}", Chr(34), CampoCsv(Observaciones))

            miauxRetorno.Flush()

            ' The row has no trailing line break, the same as the header.
            Return miauxRetorno.ToString
        End Using
    End Function

    ' Dobla las comillas internas; Nothing se escribe como cadena vacía.
    Private Shared Function CampoCsv(paramValor As String) As String
        Return If(paramValor, String.Empty).Replace("""", """""")
    End Function

#Region "IDisposable Support"
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Lets callers check whether Dispose has already blanked this instance.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' The flag is set before the properties are cleared, so a second call finds it True and does
    ''' nothing; the argument is not consulted. After disposal every property reads Nothing, and
    ''' ToCsvRegistro yields eleven empty quoted fields.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean) '(2 de 3)
        ' Comprobamos si ya se ha liberado; si no, liberamos los recursos administrados.
        If (Not Me.campoDisposedValue) Then 'si no he hecho el Dispose 
            Me.campoDisposedValue = True
            Codigo_ISO_3166_ALPHA_2 = Nothing
            Codigo_ISO_3166_ALPHA_3 = Nothing
            Codigo_Numerico = Nothing
            Nombre_ISO_oficial = Nothing
            Nombre_Español = Nothing
            Nombre_Ingles = Nothing
            Nombre_Frances = Nothing
            Capital_DelPais = Nothing
            Dominio_Nivel_Superior = Nothing
            Prefijo_Telefonico_Internacional = Nothing
            Observaciones = Nothing
        End If
    End Sub

    ' Este código se ha agregado para implementar el patrón descartable MyBase correctamente.
    Public Sub Dispose() Implements IDisposable.Dispose '(3 de 3)
        ' No cambie este código. Coloque el código de limpieza en el método Dispose anterior.
        ' [REGLA-RIESGO-Sub-Dispose]-333
        Dispose(True)
        ' Dispose(True) runs the clearing above; SuppressFinalize then tells the garbage collector
        ' not to call a finalizer for this object.
        GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class
