' Presents a block of text as a sequence of lines, split on Environment.NewLine with the chosen
' StringSplitOptions. The outer class only stores the text and the options. Every GetEnumerator
' call and every Count call builds a new private enumerator, which does the split in its own
' constructor, so each enumeration gets a fresh array and position. The enumerator walks that
' array with a position that starts at -1. Dispose on either object drops the text or the array it
' holds.
Namespace Enumerable
Public Class CadenaToLineasEnumerable
    Implements System.Collections.IEnumerable
    Implements System.Collections.Generic.IEnumerable(Of String)
    Implements IDisposable


    ''' <summary>
    ''' Stored unchanged and not split here, so a Nothing text is accepted at construction and only
    ''' fails when Count or GetEnumerator calls Split on it.
    ''' </summary>
    Public ReadOnly Property TextoOriginal() As String = String.Empty

    ''' <summary>
    ''' The None initializer is always overwritten by the constructor, and the one-argument
    ''' constructor passes RemoveEmptyEntries.
    ''' </summary>
    Public ReadOnly Property LocalStringSplitOptions() As StringSplitOptions = StringSplitOptions.None

#Region "Constructores"
    Public Sub New(ByVal paramTextoOriginal As String)
        ' Empty lines are dropped by default: where NewLine is CR LF, "a" CR LF CR LF "b" yields
        ' two items, "a" and "b".
        Me.New(paramTextoOriginal, StringSplitOptions.RemoveEmptyEntries)
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="paramTextoOriginal"></param>
    ''' <param name="paramStringSplitOptions"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal paramTextoOriginal As String, ByVal paramStringSplitOptions As StringSplitOptions)
        MyBase.New()

        Me.TextoOriginal = paramTextoOriginal
        Me.LocalStringSplitOptions = paramStringSplitOptions
    End Sub
#End Region

#Region "Implements from IEnumerable"

    Public Function Count() As Integer
        ' Splits the whole text only to read the array length, so it costs as much as a full
        ' enumeration. It returns the same number of items an enumeration gives with the same
        ' options.
        Return New AuxCadenaToLineasEnumerator(Me.TextoOriginal, Me.LocalStringSplitOptions).Count
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New AuxCadenaToLineasEnumerator(Me.TextoOriginal, Me.LocalStringSplitOptions)
    End Function

    ''' <summary>
    ''' Has its own name because VB cannot declare two GetEnumerator functions that differ only in
    ''' return type. Both interface methods return the same kind of enumerator.
    ''' </summary>
    Public Function GetEnumeratorOfString() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
        Return New AuxCadenaToLineasEnumerator(Me.TextoOriginal, Me.LocalStringSplitOptions)
    End Function

#End Region

#Region "IEnumerator(Of String)"

    Private Class AuxCadenaToLineasEnumerator
        Implements System.Collections.IEnumerator
        Implements System.Collections.Generic.IEnumerator(Of String)
        Implements IDisposable


        ''' <summary>
        ''' Holds the split lines. Dispose sets it to Nothing, after which Count and MoveNext can no
        ''' longer read its length.
        ''' </summary>
        Private _matrizLineasSeparadas() As String
        ''' <summary>
        ''' -1 means before the first line, and the first MoveNext moves it to 0.
        ''' </summary>
        Private _posicion As Integer = -1

#Region "Constructores"
        Public Sub New(ByVal paramTextoOriginal As String)
            Me.New(paramTextoOriginal, StringSplitOptions.RemoveEmptyEntries)
        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="paramTextoOriginal"></param>
        ''' <param name="paramStringSplitOptions"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal paramTextoOriginal As String, ByVal paramStringSplitOptions As StringSplitOptions)
            MyBase.New()

            Dim mStringSeparators(0) As String
            mStringSeparators(0) = System.Environment.NewLine

            ' Splits only on the exact NewLine string, so where NewLine is CR LF a lone LF stays
            ' inside a line. With None, "a" CR LF CR LF "b" gives three items, and the middle one
            ' is empty.
            Me._matrizLineasSeparadas = paramTextoOriginal.Split(mStringSeparators, paramStringSplitOptions)
        End Sub

#End Region

#Region "Methods of AuxCadenaToLineasEnumerator"

        Public Function Count() As Integer
            Return _matrizLineasSeparadas.Length
        End Function

#End Region

#Region "Implements from IEnumerator"
        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                ' Reading before the first MoveNext (position -1), or after MoveNext has returned
                ' False (position equal to the length), raises IndexOutOfRangeException. That is
                ' turned into the InvalidOperationException that IEnumerator callers expect.
                Try
                    Return _matrizLineasSeparadas(_posicion)

                Catch ex As System.IndexOutOfRangeException
                    Throw New InvalidOperationException()
                End Try
            End Get
        End Property

        Private ReadOnly Property IEnumerator_Current As String Implements IEnumerator(Of String).Current
            Get
                ' Goes through the untyped Current, so the same InvalidOperationException applies.
                ' The stored items are already strings.
                Return CStr(Current)
            End Get
        End Property

        ''' <summary>
        ''' Funcion
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Reset() Implements IEnumerator.Reset
            _posicion = -1
        End Sub

        ''' <summary>
        ''' Funciones
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            ' Increments on every call, even past the end, so further calls after the last item
            ' keep returning False.
            _posicion += 1

            Return (_posicion < _matrizLineasSeparadas.Length)
        End Function

#End Region

#Region "Dispose"

        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Pero no esta DISPOSE
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Virtual dispose method
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Only the first call clears state. Later calls see the flag and do nothing.
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                End If

                _matrizLineasSeparadas = Nothing
                _posicion = 0
            End If
        End Sub

        ''' <summary>
        ''' Free resources
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() _
        Implements IDisposable.Dispose

            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class

#End Region

#Region "Dispose"

    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Pero no esta DISPOSE
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Virtual dispose method
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then

            End If

            ' After this, Count and GetEnumerator call Split on a Nothing text and fail.
            ' Enumerators already created keep their own arrays.
            Me._TextoOriginal = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Free resources
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() _
    Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region

End Class
End Namespace
