Option Explicit On
Option Strict On

Namespace Converter
''' <summary>
''' Define entidades a las que puede transformar un string
''' </summary>
Public Enum EEntidades
  ''' <summary>
  ''' Html is 1 and Xml is 2 by implicit numbering; None is the default of an unassigned variable.
  ''' </summary>
  None = 0
  Html
  Xml
End Enum
End Namespace
