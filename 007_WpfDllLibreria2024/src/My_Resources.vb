''' <summary>
''' Textos de la librería que el XAML toma con x:Static.
''' </summary>
Public NotInheritable Class My_Resources

    ''' <summary>
    ''' Tooltip del botón de error de <see cref="Uc_Wpf_OpenFileDialog2024"/>; el mismo texto que pone su code-behind.
    ''' </summary>
    Public Shared ReadOnly Property ZTextBoxNombreDeFicheroHayError As String = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"

End Class
