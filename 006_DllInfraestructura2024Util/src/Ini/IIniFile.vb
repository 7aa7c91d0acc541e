' Declares a disposable accessor for one INI file, identified by a FileInfo or by a bare name
' without extension. Values are addressed by section and key. Each typed getter takes a fallback
' value, and there are listings of section names, of key names, and of a section's key/value pairs
' as a dictionary or as a list of pairs. WriteValue is overloaded per value type, keys and whole
' sections can be deleted, and the options window calls Flush after its writes and before
' disposing.
Imports System.IO

Namespace Ini
Public Interface IIniFile
  Inherits IDisposable

#Region "Propiedades"
  Property ValorEntradaNombreFicheroFI As FileInfo
  Property ValorEntradaSoloNombreFicheroWithoutExtensionString As String

#End Region

#Region "Lectura"
  Function GetDouble(sectionName As String, keyName As String, defaultValue As Double) As Double
  Function GetInt16(sectionName As String, keyName As String, defaultValue As Short) As Short
  Function GetInt32(sectionName As String, keyName As String, defaultValue As Integer) As Integer
  Function GetBoolean(sectionName As String, keyName As String, defaultValue As Boolean) As Boolean
  Function GetString(sectionName As String, keyName As String, defaultValue As String) As String
  Function GetSectionNames() As String()
  Function GetKeyNames(sectionName As String) As String()
  Function GetSectionValuesToDictionary(sectionName As String) As Dictionary(Of String, String)
  Function GetSectionValuesToList(sectionName As String) As List(Of KeyValuePair(Of String, String))

#End Region

#Region "Escritura"
  Sub WriteValue(sectionName As String, keyName As String, value As String)
  Sub WriteValue(sectionName As String, keyName As String, value As Double)
  Sub WriteValue(sectionName As String, keyName As String, value As Short)
  Sub WriteValue(sectionName As String, keyName As String, value As Integer)
  Sub WriteValue(sectionName As String, keyName As String, value As Single)
  Sub WriteValue(sectionName As String, keyName As String, value As Boolean)
  Sub DeleteKey(sectionName As String, claveABorrar As String)
  Sub DeleteSection(sectionName As String)
  Sub Flush()

#End Region
End Interface
End Namespace
