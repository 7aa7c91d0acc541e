Option Strict On
Option Explicit On

Namespace LayerModelo
Public Enum ETipoDireccion
    Absoluta
    Relativa
End Enum

' Enum EnumTipoAutor y sus valores
Public Enum EnumTipoAutor
    ''' <summary>
    ''' None = 0 is the value of an unassigned EnumTipoAutor field.
    ''' </summary>
    None = 0
    Autor = 1
    Publicador = 2
    Colaborador = 3
End Enum
End Namespace
