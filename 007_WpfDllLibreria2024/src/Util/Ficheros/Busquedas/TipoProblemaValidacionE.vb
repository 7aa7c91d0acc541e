' Declares validation outcome codes with explicit consecutive values 0 through 22; None is 0, the
' value any unassigned variable of this type holds.
Option Strict On
Option Explicit On

Namespace Util.Ficheros.Busquedas
Public Enum TipoProblemaValidacionE
    None = 0
    Cancelada = 1
        ContadorTotalTratados = 2
        ContadorTotalAceptados = 3
        ContadorTotalRechazados = 4
        DirectoryNotFoundException = 5
    DirectoryEmpty = 6
    DirectoryReadOnly = 7
    DirectoryHidden = 8
    DirectorySystem = 9
        FileNotFoundException = 10
        FileEmpty = 11
    FileReadOnly = 12
    FileHidden = 13
    FileSystem = 14
        ArgumentException = 15
        ArgumentNullException = 16
        UnauthorizedAccessException = 17
        SecurityException = 18
        PathTooLongException = 19
        IOException = 20
        NotSupportedException = 21
    ''' <summary>
    ''' Exception is the highest value, so a new member should take 23 or above rather than renumber
    ''' existing ones.
    ''' </summary>
    Exception = 22
End Enum
End Namespace
