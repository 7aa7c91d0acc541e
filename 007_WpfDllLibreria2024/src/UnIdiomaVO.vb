Imports System.IO

''' <summary>
''' POJO, (POCO), Modelo de los datos.
''' POJO, Clase simple
''' </summary>
<Serializable()>
Public Class UnIdiomaVO
    Implements IDisposable, IEquatable(Of UnIdiomaVO)
#Region "Campos"
    Private _Codigo_ISO_3166_ALPHA_3 As String
    Private _Codigo_ISO_3166_ALPHA_3_Terminologico As String
    Private _Codigo_ISO_3166_ALPHA_2 As String
    Private _Nombre_Ingles As String
    Private _Nombre_Frances As String
    Private _Nombre_Español As String
    Private campoDisposedValue As Boolean
#End Region

#Region "Propiedades publicas"

    Public Property Codigo_ISO_3166_ALPHA_3 As String
        Get
            Return Me._Codigo_ISO_3166_ALPHA_3
        End Get
        Set(value As String)
            _Codigo_ISO_3166_ALPHA_3 = value
        End Set
    End Property

    Public Property Codigo_ISO_3166_ALPHA_3_Terminologico As String
        Get
            Return Me._Codigo_ISO_3166_ALPHA_3_Terminologico
        End Get
        Set(value As String)
            _Codigo_ISO_3166_ALPHA_3_Terminologico = value
        End Set
    End Property

    Public Property Codigo_ISO_3166_ALPHA_2 As String
        Get
            Return Me._Codigo_ISO_3166_ALPHA_2
        End Get
        Set(value As String)
            _Codigo_ISO_3166_ALPHA_2 = value
        End Set
    End Property

    Public Property Nombre_Ingles As String
        Get
            Return Me._Nombre_Ingles
        End Get
        Set(value As String)
            _Nombre_Ingles = value
        End Set
    End Property

    Public Property Nombre_Frances As String
        Get
            Return Me._Nombre_Frances
        End Get
        Set(value As String)
            _Nombre_Frances = value
        End Set
    End Property

    Public Property Nombre_Español As String
        Get
            Return Me._Nombre_Español
        End Get
        Set(value As String)
            _Nombre_Español = value
        End Set
    End Property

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

        ' With every field set to String.Empty, a record from CreateNew never holds Nothing,
        ' so ToString, the CSV output and GetHashCode work on it at once.
        _Codigo_ISO_3166_ALPHA_3 = String.Empty
        _Codigo_ISO_3166_ALPHA_3_Terminologico = String.Empty
        _Codigo_ISO_3166_ALPHA_2 = String.Empty
        _Nombre_Ingles = String.Empty
        _Nombre_Frances = String.Empty
        _Nombre_Español = String.Empty

    End Sub

    ''' <summary>
    ''' All six fields come back empty, so two records made here compare equal.
    ''' </summary>
    Public Shared Function CreateNew() As UnIdiomaVO
        Return New UnIdiomaVO
    End Function

    ''' <summary>
    ''' Nombre_Español is not a parameter and stays String.Empty. Any argument may be Nothing
    ''' and is stored as given.
    ''' </summary>
    Public Shared Function Create(paramID639_Alfa3Char As String,
                                 paramID639_Alfa3Char_Term As String,
                                 paramID639_Alfa2Char As String,
                                 paramNombreIngles As String,
                                 paramNombreFrances As String
                                   ) As UnIdiomaVO

        ' Reglas de negocio del objeto..  si existen se aplican
        Return New UnIdiomaVO With {
            .Codigo_ISO_3166_ALPHA_3 = paramID639_Alfa3Char,
            .Codigo_ISO_3166_ALPHA_3_Terminologico = paramID639_Alfa3Char_Term,
            .Codigo_ISO_3166_ALPHA_2 = paramID639_Alfa2Char,
            .Nombre_Ingles = paramNombreIngles,
            .Nombre_Frances = paramNombreFrances
            }
    End Function

    ''' <summary>
    ''' Copies five fields and leaves Nombre_Español empty. The copy therefore equals the source
    ''' only when the source's Spanish name is empty. A Nothing argument raises
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Function Create(paramUnIdiomaVo As UnIdiomaVO) As UnIdiomaVO

        ' Reglas de negocio del objeto..  si existen se aplican
        Return New UnIdiomaVO With {
            .Codigo_ISO_3166_ALPHA_3 = paramUnIdiomaVo.Codigo_ISO_3166_ALPHA_3,
            .Codigo_ISO_3166_ALPHA_3_Terminologico = paramUnIdiomaVo.Codigo_ISO_3166_ALPHA_3_Terminologico,
            .Codigo_ISO_3166_ALPHA_2 = paramUnIdiomaVo.Codigo_ISO_3166_ALPHA_2,
            .Nombre_Ingles = paramUnIdiomaVo.Nombre_Ingles,
            .Nombre_Frances = paramUnIdiomaVo.Nombre_Frances
            }
    End Function

    Public Sub New(paramID639_Alfa3Char As String,
                                 paramID639_Alfa3Char_Term As String,
                                 paramID639_Alfa2Char As String,
                                 paramNombreIngles As String,
                                 paramNombreFrances As String)

        ' Only Nombre_Español keeps this empty default; the other five are overwritten below.
        _Codigo_ISO_3166_ALPHA_3 = String.Empty
        _Codigo_ISO_3166_ALPHA_3_Terminologico = String.Empty
        _Codigo_ISO_3166_ALPHA_2 = String.Empty
        _Nombre_Ingles = String.Empty
        _Nombre_Frances = String.Empty
        _Nombre_Español = String.Empty

        ' Reglas de negocio del objeto..  si existen se aplican
        _Codigo_ISO_3166_ALPHA_3 = paramID639_Alfa3Char
        _Codigo_ISO_3166_ALPHA_3_Terminologico = paramID639_Alfa3Char_Term
        _Codigo_ISO_3166_ALPHA_2 = paramID639_Alfa2Char
        _Nombre_Ingles = paramNombreIngles
        _Nombre_Frances = paramNombreFrances
    End Sub
#End Region

#Region "Metodos"
#Region "Object overrides"

    ''' <summary>
    ''' Sobreescribo el to.string por defecto, para que ne vez de mostrar el nombre
    ''' de la clase muestre informacion relevante
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        ' Codes are right-aligned in widths 3 and 2 and the name is left-aligned in 35; longer
        ' values are not cut. Example: "eng", "en", "English" gives "| eng | en | English"
        ' followed by padding up to 35 characters.
        Return $"| {Codigo_ISO_3166_ALPHA_3,3} | {Codigo_ISO_3166_ALPHA_2,2} | {Nombre_Ingles,-35}"
    End Function

    ''' <summary>
    ''' Necesitamos asegurar que 2 objetos sin son iguales
    ''' </summary>
    Public Overloads Shared Function Equals(item1 As UnIdiomaVO, item2 As UnIdiomaVO) As Boolean
        Dim exito As Boolean = False
        ' Compares all six fields ordinally and case-sensitively, and two Nothing values count
        ' as equal. Both arguments must be non-Nothing because their properties are read
        ' directly. Runtime type is ignored here, so a UnIdiomaVONothing equals a UnIdiomaVO
        ' with the same fields.
        If String.Equals(item1.Codigo_ISO_3166_ALPHA_2, item2.Codigo_ISO_3166_ALPHA_2) _
        AndAlso String.Equals(item1.Codigo_ISO_3166_ALPHA_3, item2.Codigo_ISO_3166_ALPHA_3) _
        AndAlso String.Equals(item1.Codigo_ISO_3166_ALPHA_3_Terminologico, item2.Codigo_ISO_3166_ALPHA_3_Terminologico) _
        AndAlso String.Equals(item1.Nombre_Ingles, item2.Nombre_Ingles) _
        AndAlso String.Equals(item1.Nombre_Frances, item2.Nombre_Frances) _
        AndAlso String.Equals(item1.Nombre_Español, item2.Nombre_Español) Then

            exito = True
        End If

        Return exito
    End Function

    ''' <summary>
    ''' Define el hash para este objeto ( la firma del objeto)
    ''' para asi poder ser contenido en una coleccion hashset
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function GetHashCode() As Integer

        ' Only the alpha-3 code feeds the hash. Equal records always share that code, so they
        ' hash alike. Records that differ only in names collide but stay distinct. String
        ' hashes change between process runs on .NET, so never store this value.
        Dim hashCode As Double = Codigo_ISO_3166_ALPHA_3.GetHashCode()
        Do While hashCode > Integer.MaxValue
            hashCode -= Integer.MaxValue
        Loop
        Do While hashCode < Integer.MinValue
            hashCode += Integer.MaxValue
        Loop

        Return Convert.ToInt32(hashCode)
    End Function

    ''' <summary>
    ''' Necesito proporcionar una manera de testear la igualdad con otro objeto.
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Overrides Function Equals(obj As Object) As Boolean

        Dim itemTemp As UnIdiomaVO
        Dim exito As Boolean = False
        ' Types must match exactly, so through this overload a UnIdiomaVONothing never equals
        ' a plain UnIdiomaVO, even where the Shared Equals and the = operator say True. obj
        ' must not be Nothing.
        If (obj.GetType Is Me.GetType) Then
            itemTemp = CType(obj, UnIdiomaVO)
            exito = Equals(Me, itemTemp)
        End If

        Return exito
    End Function

    Public Overloads Function Equals(other As UnIdiomaVO) As Boolean Implements IEquatable(Of UnIdiomaVO).Equals
        Return Equals(Me, other)
    End Function


    Public Shared Operator =(item1 As UnIdiomaVO, item2 As UnIdiomaVO) As Boolean
        ' This goes through the Shared Equals, so both operands must be non-Nothing.
        Return Equals(item1, item2)
    End Operator

    Public Shared Operator <>(item1 As UnIdiomaVO, item2 As UnIdiomaVO) As Boolean
        Return Not Equals(item1, item2)
    End Operator

#End Region

#Region "Salidas, Csv e Interface"


    Public Shared Function ToCsvCabeceras() As String
        Dim mSalida As String

        Using Mi_Salida As New StringWriter()

            ' These ';' lines are notes for readers. The column-name row below carries the
            ' same ';' prefix.
            Mi_Salida.WriteLine("; -----------------------------------")
            Mi_Salida.WriteLine("; Idiomas según el código ISO-639-2  ")
            Mi_Salida.WriteLine("; Fecha de creación [2020-01-03]     ")
            Mi_Salida.WriteLine("; -----------------------------------")
            ' Column order must match ToCsvRegistro, and Nombre_Español appears in neither.
            Mi_Salida.Write(";{0}{1}{0},", Chr(34),
                                NameOf(Codigo_ISO_3166_ALPHA_3))
            ' Literal text, not NameOf, so renaming the property leaves this column name
            ' unchanged.
            Mi_Salida.Write("{0}{1}{0},", Chr(34),
                                 "Codigo_ISO_3166_ALPHA_3_Term")
            Mi_Salida.Write("{0}{1}{0},", Chr(34),
                                NameOf(Codigo_ISO_3166_ALPHA_2))
            Mi_Salida.Write("{0}{1}{0},", Chr(34),
                                NameOf(Nombre_Ingles))
            Mi_Salida.Write("{0}{1}{0},", Chr(34),
                                NameOf(Nombre_Frances))
            Mi_Salida.WriteLine()
            Mi_Salida.Flush()
            mSalida = Mi_Salida.ToString
        End Using
        Return mSalida
    End Function

    Public Function ToCsvRegistro() As String
        Dim mSalida As String
        Using Mi_Salida As New StringWriter()

            ' Each value is wrapped in double quotes and followed by a comma, so the line ends
            ' with a trailing comma. Example: "eng","eng","en","English","anglais",
            Mi_Salida.Write("{0}{1}{0},", Chr(34), Codigo_ISO_3166_ALPHA_3)
            Mi_Salida.Write("{0}{1}{0},", Chr(34), Codigo_ISO_3166_ALPHA_3_Terminologico)
            Mi_Salida.Write("{0}{1}{0},", Chr(34), Codigo_ISO_3166_ALPHA_2)
            Mi_Salida.Write("{0}{1}{0},", Chr(34), CampoCsv(Nombre_Ingles))
            Mi_Salida.Write("{0}{1}{0},", Chr(34), CampoCsv(Nombre_Frances))
            Mi_Salida.WriteLine()
            Mi_Salida.Flush()
            mSalida = Mi_Salida.ToString
        End Using
        Return mSalida
    End Function

    ' Dobla las comillas internas; Nothing se escribe como cadena vacía.
    Private Shared Function CampoCsv(paramValor As String) As String
        Return If(paramValor, String.Empty).Replace("""", """""")
    End Function

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' If the Value is true, Dispose has already been called. Otherwise, the Value is false. The default is false.
    ''' To detect redundant calls.
    ''' </summary>
    ''' <value>true otherwise, false. The default is false.</value>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Dispose(true) is called by the user and must free unmanaged resources along with managed resources.
    ''' Dispose(false) is called by the runtime from inside the finalizer and must free unmanaged resources only.
    ''' Reference:
    ''' ¿De que sirve el metodo Dispose?
    ''' https://es.stackoverflow.com/questions/9001/%C2%BFde-que-sirve-el-metodo-dispose
    '''  NOTA: en Visual Basic, Se llama al objeto sin Dispose(), cuando este objeto es
    '''  llamado tiene, ya, una nueva direccion en memoria, para su proximo uso.
    '''  Esto se llama (Resurrection) ver links con atencion.
    '''  By the Dispose(Boolean) is called from the Finalize method 
    ''' and Dispose can be called more than one time.
    ''' By setting the disposed = true, we can be sure the unmanaged resources are cleaned up once.
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

        ' The flag is set first, so a second Dispose call does nothing. After the first call
        ' every property returns Nothing.
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True

            ' Liberar todos los recursos administrados existentes
            Me._Codigo_ISO_3166_ALPHA_3 = Nothing
            Me._Codigo_ISO_3166_ALPHA_3_Terminologico = Nothing
            Me._Codigo_ISO_3166_ALPHA_2 = Nothing
            Me._Nombre_Ingles = Nothing
            Me._Nombre_Frances = Nothing
            Me._Nombre_Español = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Implements the Dispose method in the Finalizable Object Pattern
    ''' Code should not be added to the Dispose() method because Dispose() can be called more than one time,
    ''' This code could be executed multiple times. 
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' take this object off the finalization(Finalize()) queue  
        ' and prevent finalization code for this object
        ' from executing a second time.

        GC.SuppressFinalize(Me)
    End Sub

#End Region
#End Region

End Class
