' Stands in for an INI file that holds nothing. Every typed getter returns the caller's default,
' the listing methods return Nothing, and the write, delete and flush calls return without doing
' anything. The two properties are plain auto-properties that keep whatever is assigned, and the
' class never reads them itself. Dispose follows the standard pattern but only records that it
' ran.
Imports System.ComponentModel
Imports System.IO
Imports Dll_Infraestructura2024.Util.Ini

Namespace Ini
    Public Class IniFileNull
        Implements IIniFile
        Implements IDisposable

        ''' <summary>
        ''' Auto-property with no file behind it: assigning a FileInfo opens, reads or writes
        ''' nothing.
        ''' </summary>
        Public Property ValorEntradaNombreFicheroFI As FileInfo Implements IIniFile.ValorEntradaNombreFicheroFI
        Public Property ValorEntradaSoloNombreFicheroWithoutExtensionString As String Implements IIniFile.ValorEntradaSoloNombreFicheroWithoutExtensionString

        ''' <summary>
        ''' Every typed getter ignores the section and key, so GetDouble("A", "B", 2.5) returns 2.5
        ''' even after a WriteValue to that key.
        ''' </summary>
        Public Function GetDouble(sectionName As String, keyName As String, defaultValue As Double) As Double Implements IIniFile.GetDouble
            Return defaultValue
        End Function

        Public Function GetInt16(sectionName As String, keyName As String, defaultValue As Short) As Short Implements IIniFile.GetInt16
            Return defaultValue
        End Function

        Public Function GetInt32(sectionName As String, keyName As String, defaultValue As Integer) As Integer Implements IIniFile.GetInt32
            Return defaultValue
        End Function

        Public Function GetBoolean(sectionName As String, keyName As String, defaultValue As Boolean) As Boolean Implements IIniFile.GetBoolean
            Return defaultValue
        End Function

        Public Function GetString(sectionName As String, keyName As String, defaultValue As String) As String Implements IIniFile.GetString
            Return defaultValue
        End Function

        ''' <summary>
        ''' Returns Nothing rather than an empty array, so a caller that loops over the result must
        ''' test for Nothing first.
        ''' </summary>
        Public Function GetSectionNames() As String() Implements IIniFile.GetSectionNames
            Return Nothing
        End Function

        Public Function GetKeyNames(sectionName As String) As String() Implements IIniFile.GetKeyNames
            Return Nothing
        End Function

        ''' <summary>
        ''' Also Nothing rather than an empty dictionary or list, so callers must check before
        ''' reading entries.
        ''' </summary>
        Public Function GetSectionValuesToDictionary(sectionName As String) As Dictionary(Of String, String) Implements IIniFile.GetSectionValuesToDictionary
            Return Nothing
        End Function

        Public Function GetSectionValuesToList(sectionName As String) As List(Of KeyValuePair(Of String, String)) Implements IIniFile.GetSectionValuesToList
            Return Nothing
        End Function

        ''' <summary>
        ''' Each WriteValue overload discards its value, so a later getter still returns the
        ''' caller's default.
        ''' </summary>
        Public Sub WriteValue(sectionName As String, keyName As String, value As String) Implements IIniFile.WriteValue

        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Double) Implements IIniFile.WriteValue

        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Short) Implements IIniFile.WriteValue

        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Integer) Implements IIniFile.WriteValue

        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Single) Implements IIniFile.WriteValue

        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Boolean) Implements IIniFile.WriteValue

        End Sub

        Public Sub DeleteKey(sectionName As String, claveABorrar As String) Implements IIniFile.DeleteKey

        End Sub

        Public Sub DeleteSection(sectionName As String) Implements IIniFile.DeleteSection

        End Sub
        ''' <summary>
        ''' Nothing is ever buffered, so there is nothing to flush.
        ''' </summary>
        Public Sub Flush() Implements IIniFile.Flush

        End Sub

#Region "IDisposable Support"
        ''' <summary>
        ''' Set by the first Dispose call, so any later call skips the body.
        ''' </summary>
        Private disposedValue As Boolean

        ''' <summary>
        ''' The class holds no resources, so the disposing branch has nothing to release.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
                Me.disposedValue = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' The class declares no finalizer, so this call changes nothing here.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
