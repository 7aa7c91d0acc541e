' A WPF ComboBox whose items are the names of PeriodicidadPagoPrestamoEnum, with the selection
' exposed as an enum value through a bindable dependency property and as a string through a second
' property. The constructor fills the list and selects the first name. A value arriving through a
' binding reaches the property-changed callback, which selects the matching name. The enum getter
' reads that selection back rather than the stored property value. The ZFindString and
' ZFindStringExact helpers run case-insensitive searches over the same item list.
Imports System.Windows.Controls

Public Class ComboBoxPeriodicidadPagoPrestamo
    Inherits ComboBox
    Public Sub New()
        InicializarElComponente()
    End Sub

    Private Sub InicializarElComponente()
        ' Items are added in enum declaration order, so each index matches the position of that
        ' name in Enum.GetNames.
        Me.Items.Clear()
        Dim myEnum As PeriodicidadPagoPrestamoEnum
        For Each regEnum As String In [Enum].GetNames(myEnum.GetType())
            AddText(regEnum)
        Next
        ' Index 0 is selected up front so the enum getter has a name to parse from the start.
        Me.SelectedIndex = 0
        IsEditable = False
    End Sub

    ''' <summary>
    ''' Propiedad de dependencia, para que la vista pueda enlazar ZValorToCampoEnumerado (Binding)
    ''' </summary>
    Public Shared ReadOnly ZValorToCampoEnumeradoProperty As DependencyProperty =
        DependencyProperty.Register(NameOf(ZValorToCampoEnumerado), GetType(PeriodicidadPagoPrestamoEnum), GetType(ComboBoxPeriodicidadPagoPrestamo),
                                    New PropertyMetadata(AddressOf ZValorToCampoEnumeradoCambiado))

    ''' <summary>El valor que llega por el enlace se muestra seleccionado en el combo</summary>
    Private Shared Sub ZValorToCampoEnumeradoCambiado(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Items are plain strings, so assigning the enum's name selects the item whose text is
        ' equal to it.
        CType(d, ComboBoxPeriodicidadPagoPrestamo).SelectedItem = e.NewValue.ToString
    End Sub

    Public Property ZValorToCampoEnumerado As PeriodicidadPagoPrestamoEnum
        Get
            ' The value comes from the current selection, not from the stored dependency property,
            ' so a choice the user makes is what gets returned.
            Dim cadena As String = Me.SelectedItem
            Dim eCampo As PeriodicidadPagoPrestamoEnum
            If cadena Is Nothing Then
                ' With no selection, Mensual is the fallback; otherwise the selected name is
                ' parsed back into the enum.
                Return PeriodicidadPagoPrestamoEnum.Mensual
            Else
                eCampo = [Enum].Parse(eCampo.GetType(), cadena)
                Return eCampo
            End If
        End Get
        Set(value As PeriodicidadPagoPrestamoEnum)
            SetValue(ZValorToCampoEnumeradoProperty, value)
            ' Sets the selection directly as well, since the callback only runs when the stored
            ' value actually changes.
            SelectedItem = value.ToString
        End Set
    End Property

    Public Property ZValorToCadenaSelectedValue As String
        Get
            ' No SelectedValuePath is set, so this returns the selected item itself, which is the
            ' name string.
            Return Me.SelectedValue
        End Get
        Set(value As String)
            ' Blank input is ignored and leaves the selection unchanged.
            If String.IsNullOrWhiteSpace(value) Then

            Else
                ' A case-insensitive match with the current value is a no-op, so "mensual" does
                ' nothing while "Mensual" is selected.
                If Me.SelectedValue IsNot Nothing AndAlso String.Equals(Me.SelectedValue.ToString.ToLower, value.ToLower) Then

                Else
                    'Comprobar que el valor a cambiar existe en la colección interna
                    'del control
                    Dim i As Integer
                    Dim encontrado As Boolean = False
                    For i = 0 To Me.Items.Count - 1
                        If String.Equals(CType(Me.Items.Item(i), String).ToLower, value.ToLower) Then
                            encontrado = True
                            Exit For
                        End If
                    Next i
                    If encontrado Then  'existe el item en la colección interna del control. Se pude por tanto cambiar
                        SelectedIndex = i   'Índice del elemento encontrado en la colección
                    Else
                        'En este caso se Selecciona el valor de la posición del combo -1
                        SelectedIndex = -1
                    End If
                End If
            End If
        End Set
    End Property

    Public Function ZFindString(ByVal paramTextoBuscado As String) As Integer
        Return ZFindString(paramTextoBuscado, 0)
    End Function

    Public Function ZFindString(ByVal paramTextoBuscado As String, ByVal paramStartIndex As Integer) As Integer
        ' On an empty list every start index throws, because the second check rejects index 0 as
        ' well.
        If paramStartIndex < 0 Then
            Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es menor que -1")
        End If
        If paramStartIndex >= Me.Items.Count Then
            Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es igual o mayor que el numero de elementos de la colección")
        End If
        If String.IsNullOrWhiteSpace(paramTextoBuscado) Then
            ' Blank search text returns 0, the first index, rather than -1.
            Return 0
        End If
        Dim i As Integer
        Dim PosEncontrada As Integer = 0
        paramTextoBuscado = paramTextoBuscado.ToLower
        Dim encontrado As Boolean = False
        For i = paramStartIndex To (Me.Items.Count - 1)
            ' Substring match: searching "ENS" from the start returns the first index whose
            ' lowered text contains "ens", such as an item named "Mensual".
            If Me.Items.Item(i).ToString.ToLower.IndexOf(paramTextoBuscado) <> -1 Then
                encontrado = True
                PosEncontrada = i
                Exit For
            End If
        Next i
        If (encontrado = False) Then
            PosEncontrada = -1
        End If
        Return PosEncontrada
    End Function

    Public Function ZFindStringExact(ByVal paramTextoBuscado As String) As Integer
        Return ZFindStringExact(paramTextoBuscado, 0)
    End Function

    ''' <summary>
    ''' Same contract as ZFindString, except that the whole lowered text must equal the lowered
    ''' search text.
    ''' </summary>
    Public Function ZFindStringExact(ByVal paramTextoBuscado As String, ByVal paramStartIndex As Integer) As Integer
        If paramStartIndex < 0 Then
            Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es menor que -1")
        End If
        If paramStartIndex >= Me.Items.Count Then
            Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es igual o mayor que el numero de elementos de la colección")
        End If
        If String.IsNullOrWhiteSpace(paramTextoBuscado) Then
            Return 0
        Else
            'Se puede hacer la comparación
            Dim i As Integer
            Dim PosEncontrada As Integer = 0
            Dim encontrado As Boolean = False
            ' This test is always true here, because blank text has already returned 0 in the
            ' outer branch.
            If Not String.IsNullOrWhiteSpace(paramTextoBuscado) Then
                paramTextoBuscado = paramTextoBuscado.ToLower
                For i = paramStartIndex To (Me.Items.Count - 1)
                    If String.Equals(Me.Items.Item(i).ToString.ToLower, paramTextoBuscado) Then
                        encontrado = True
                        PosEncontrada = i
                        Exit For
                    End If
                Next i
                If (encontrado = False) Then
                    PosEncontrada = -1
                End If
            End If
            Return PosEncontrada
        End If
    End Function
End Class
