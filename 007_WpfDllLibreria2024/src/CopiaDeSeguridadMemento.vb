''' <summary>
''' Holds a memento key, a backup on/off flag and a backup directory, each defaulting to empty or
''' False.
''' </summary>
Public Class CopiaDeSeguridadMemento

    Public Property ClaveMemento As String = String.Empty
    Public Property CheckBoxHacerCopiasDeSeguridad As Boolean = False
    Public Property DirectorioDondeSeHaceLaCopia As String = String.Empty

    ''' <summary>
    ''' Each call builds a new instance that carries those defaults.
    ''' </summary>
    Public Shared Function CreateNew() As CopiaDeSeguridadMemento
        Return New CopiaDeSeguridadMemento()
    End Function

End Class
