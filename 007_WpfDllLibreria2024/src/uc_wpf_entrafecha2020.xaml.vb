' A date-entry control that holds its value only as formatted text inside
' ControlTxtBoxUnaLinea2019. Text exposes that text as it is, while ZDateTime parses it on read
' and, on write, formats through ZEscribeFechaToString using ZCadenaFormato. The buttons clear the
' box, write the current time, or open Window_Wpf_EntraFechaDialog seeded with the same format and
' date, copying the dialog's Text back only when it returns True.
Imports System.Windows

Public Class Uc_Wpf_EntraFecha2020


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Property Text As String
        Get
            If ControlTxtBoxUnaLinea2019 Is Nothing Then
                Return String.Empty
            End If
            Return ControlTxtBoxUnaLinea2019.ZText
        End Get
        Set(value As String)
            ControlTxtBoxUnaLinea2019.ZText = value
        End Set
    End Property
    Public Property ZDateTime As DateTime
        Get
            If ControlTxtBoxUnaLinea2019 Is Nothing Then
                Return Date.Now
            Else
                ' Blank text reads as the current time instead of failing, but non-blank text that
                ' DateTime.Parse cannot read throws.
                If String.IsNullOrWhiteSpace(ControlTxtBoxUnaLinea2019.ZText) Then
                    Return Date.Now
                End If
                Return DateTime.Parse(ControlTxtBoxUnaLinea2019.ZText)
            End If
        End Get
        Set(value As DateTime)
            ControlTxtBoxUnaLinea2019.ZText = ZEscribeFechaToString(value)
        End Set
    End Property


    Protected Friend Property ZCadenaFormato As String = "{0,4:0000}-{1,2:00}-{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}"


    Public Function ZEscribeFechaToString(paramDateTime As DateTime) As String

        ' DateTime.MinValue counts as no date and gives an empty string, which ZDateTime later
        ' reads back as the current time.
        If DateTime.Compare(paramDateTime, DateTime.MinValue) = 0 Then
            Return String.Empty
        End If
        ' Fields are zero-padded by the format, so year 7, month 3, day 5 at 9:07:02 becomes
        ' "0007-03-05 T 09:07:02".
        Return String.Format(ZCadenaFormato, paramDateTime.Year, paramDateTime.Month, paramDateTime.Day,
                                         paramDateTime.Hour, paramDateTime.Minute, paramDateTime.Second)
    End Function

    Private Sub ButtonBorraDescripcion_Click(sender As Object, e As RoutedEventArgs)
        ControlTxtBoxUnaLinea2019.ZClear()
    End Sub

    Private Sub ButtonFechaAhora_Click(sender As Object, e As RoutedEventArgs)
        ControlTxtBoxUnaLinea2019.ZText = ZEscribeFechaToString(Date.Now)
    End Sub

    Private Sub ButtonAbreDialogo_Click(sender As Object, e As RoutedEventArgs)
        Dim myWindowDialogo = New Window_Wpf_EntraFechaDialog()
        myWindowDialogo.WindowStartupLocation = WindowStartupLocation.CenterOwner
        myWindowDialogo.ZCadenaFormato = Me.ZCadenaFormato
        Dim fechaRecuperada As DateTime
        Try
            ' Text that cannot be converted falls back to now, and assigning ZDateTime then
            ' rewrites the box in this control's format before the dialog opens.
            fechaRecuperada = CType(Me.ControlTxtBoxUnaLinea2019.ZText, Date)
        Catch ex As Exception
            fechaRecuperada = Date.Now
        End Try
        Me.ZDateTime = fechaRecuperada
        myWindowDialogo.ZDateTime = fechaRecuperada
        Dim resultadoDialogo = myWindowDialogo.ShowDialog()
        If resultadoDialogo = True Then
            ControlTxtBoxUnaLinea2019.ZText = myWindowDialogo.Text
        End If
        myWindowDialogo.Close()
    End Sub

End Class
