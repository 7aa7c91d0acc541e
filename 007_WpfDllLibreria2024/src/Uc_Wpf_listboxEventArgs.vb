''' <summary>
''' Carries an index and an object of any type as event data. Both are set by the constructor and
''' can be read or replaced through ZIndice and ZObjeto, and the object may be Nothing. ToString
''' joins the index and the object's text with one space, so index 3 with object "abc" gives "3
''' abc".
''' </summary>
Public Class Uc_Wpf_listboxEventArgs
    Inherits EventArgs

    Private m_Indice As Integer = 0
    Private m_objetoAModifiar As Object = Nothing

    Public Sub New(ByVal indice As Integer, ByVal unObjeto As Object)
        m_Indice = indice
        m_objetoAModifiar = unObjeto

    End Sub

    Public Property ZIndice() As Integer
        Get
            Return m_Indice
        End Get
        Set(ByVal value As Integer)
            m_Indice = value
        End Set
    End Property

    Public Property ZObjeto() As Object
        Get
            Return m_objetoAModifiar
        End Get
        Set(ByVal value As Object)
            m_objetoAModifiar = value
        End Set
    End Property

    Public Overrides Function ToString() As String

        ' An object that is Nothing, which the constructor accepts, is shown as empty text.
        Return m_Indice.ToString() & " " & If(m_objetoAModifiar Is Nothing, String.Empty, m_objetoAModifiar.ToString())

    End Function


End Class
