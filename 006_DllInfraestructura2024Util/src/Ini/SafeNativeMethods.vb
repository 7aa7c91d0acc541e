Imports System.Runtime.InteropServices
Imports System.Security

Namespace Ini
'''<summary>
''' Métodos nativos (kernel32) para leer y escribir ficheros Ini
''' </summary>
<SuppressUnmanagedCodeSecurity()> Friend NotInheritable Class SafeNativeMethods

   ''' <summary>
   ''' The A aliases select the ANSI entry points. Declare marshals strings as ANSI, so characters
   ''' outside the current code page do not survive a read or write.
   ''' </summary>
   Private Declare Function GetPrivateProfileIntPrivada Lib "kernel32" Alias "GetPrivateProfileIntA" _
      (ByVal lpApplicationName As String,
       ByVal lpKeyName As String,
       ByVal nDefault As Integer,
       ByVal lpFileName As String) As Integer
   '
   Private Declare Function GetPrivateProfileSectionNames Lib "kernel32" Alias "GetPrivateProfileSectionNamesA" _
      (ByVal lpszReturnBuffer As String,
       ByVal nSize As Integer,
       ByVal lpFileName As String) As Integer
   '
   Private Declare Function GetPrivateProfileSectionPrivada Lib "kernel32" Alias "GetPrivateProfileSectionA" _
      (ByVal lpApplicationName As String,
       ByVal lpReturnedString As String,
       ByVal nSize As Integer,
       ByVal lpFileName As String) As Integer
   '
   Private Declare Function GetPrivateProfileStringPrivada Lib "kernel32" Alias "GetPrivateProfileStringA" _
      (ByVal lpApplicationName As String,
       ByVal lpKeyName As String,
       ByVal lpDefault As String,
       ByVal lpRetrundeString As String,
       ByVal nSize As Integer,
       ByVal lpFileName As String) As Integer
   '
   Private Declare Function WritePrivateProfileStringPrivate Lib "kernel32" Alias "WritePrivateProfileStringA" _
      (ByVal lpApplicationName As String,
       ByVal lpKeyName As String,
       ByVal lpString As String,
       ByVal lpFileName As String) As Integer
   '
   Private Declare Function WritePrivateProfileStringPrivate Lib "kernel32" Alias "WritePrivateProfileStringA" _
      (ByVal lpApplicationName As String,
       ByVal lpKeyName As String,
       ByVal lpString As Integer,
       ByVal lpFileName As String) As Integer
   '
   Private Declare Function WritePrivateProfileStringPrivate Lib "kernel32" Alias "WritePrivateProfileStringA" _
      (ByVal lpApplicationName As String,
       ByVal lpKeyName As Integer,
       ByVal lpstring As Integer,
       ByVal lpFileName As String) As Integer
   '

   Private Declare Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" _
           (ByVal lpApplicationName As Integer,
            ByVal lpKeyName As Integer,
            ByVal lpString As Integer,
            ByVal lpFileName As String) As Integer

   '
   Friend Sub New()
      ' Every member other than this constructor is Shared, so an instance holds no state; the
      ' constructor only chains to Object, and being Friend it keeps the class from being created
      ' outside this assembly.
      MyBase.New()
   End Sub

   ''' <summary>
   ''' The second argument is passed on as the key name, and nSize as the default returned when the
   ''' key is missing.
   ''' </summary>
   Friend Shared Function GetPrivateProfileInt(ByVal lpApplicationName As String,
                                               <Out()> ByRef lpReturnedString As String,
                                               ByVal nSize As Integer,
                                               ByVal lpFileName As String) As Integer
      '
      Return GetPrivateProfileIntPrivada(lpApplicationName, lpReturnedString, nSize, lpFileName)
   End Function

   ''' <summary>
   ''' Returns nothing through its own body: the ByVal String in the Declare lets the API fill the
   ''' caller's string, and the ByRef wrapper hands that filled text back. The caller must pre-size
   ''' lpReturnedString to at least nSize characters. The result is every section name, each ending
   ''' in a null, with an extra null at the end. For sections A and BC the buffer holds "A\0BC\0\0"
   ''' and the return is 5, which excludes the final null. If the buffer is too small, the list is
   ''' cut short and nSize - 2 is returned.
   ''' </summary>
   Friend Shared Function GetProfileSectionNames(<Out()> ByRef lpReturnedString As String,
                                                 ByVal nSize As Integer,
                                                 ByVal lpFileName As String) As Integer
      '
      Return GetPrivateProfileSectionNames(lpReturnedString, nSize, lpFileName)
   End Function

   ''' <summary>
   ''' Uses the same buffer contract as GetProfileSectionNames. Here each entry is a "key=value"
   ''' line from section lpApplicationName, ending in a null, and the list ends with a double null.
   ''' The return value counts the characters without the final null, and a buffer that is too small
   ''' yields nSize - 2.
   ''' </summary>
   Friend Shared Function GetPrivateProfileSection(ByVal lpApplicationName As String,
                                                   <Out()> ByRef lpReturnedString As String,
                                                   ByVal nSize As Integer, ByVal lpFileName As String) As Integer
      '
      Return GetPrivateProfileSectionPrivada(lpApplicationName, lpReturnedString, nSize, lpFileName)
   End Function

   ''' <summary>
   ''' Copies the value of lpKeyName, or lpDefault if the key is absent, into the pre-sized
   ''' lpRetrundeString and returns its length without the null. For example, value "abc" and nSize
   ''' 255 give 3, so the caller should keep only the first 3 characters. A Nothing key or section
   ''' instead lists the names, and a value that does not fit is truncated with nSize - 1 returned.
   ''' </summary>
   Friend Shared Function GetPrivateProfileString(ByVal lpApplicationName As String,
                                                  ByVal lpKeyName As String,
                                                  ByVal lpDefault As String,
                                                  <Out()> ByRef lpRetrundeString As String,
                                                  ByVal nSize As Integer, ByVal lpFileName As String) As Integer
      '
      Return GetPrivateProfileStringPrivada(lpApplicationName,
                                            lpKeyName,
                                            lpDefault,
                                            lpRetrundeString,
                                            nSize,
                                            lpFileName)
   End Function

   ''' <summary>
   ''' Creates or replaces the key in the section, creating the file or section if needed. A Nothing
   ''' lpString deletes the key, and a Nothing lpKeyName deletes the whole section. A nonzero return
   ''' means success.
   ''' </summary>
   Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String,
                                                    ByVal lpKeyName As String,
                                                    ByVal lpString As String,
                                                    ByVal lpFileName As String) As Integer
      '
      Return WritePrivateProfileStringPrivate(lpApplicationName, lpKeyName, lpString, lpFileName)
   End Function
   ''' <summary>
   ''' Chosen by overload resolution when the value is an Integer, this maps to the Declare whose
   ''' value slot is Integer. The API reads that slot where it expects a pointer to the value text,
   ''' so 0 means no value and the key is removed.
   ''' </summary>
   Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String,
                                                    ByVal lpKeyName As String,
                                                    ByVal lpString As Integer,
                                                    ByVal lpFileName As String) As Integer
      '
      Return WritePrivateProfileStringPrivate(lpApplicationName, lpKeyName, lpString, lpFileName)
   End Function
   ''' <summary>
   ''' In this overload both the key and value slots are Integer, so passing 0 for the key reaches
   ''' the API as no key name, which removes the entire lpApplicationName section from the file.
   ''' </summary>
   Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String,
                                                    ByVal lpKeyName As Integer,
                                                    ByVal lpstring As Integer,
                                                    ByVal lpFileName As String) As Integer
      '
      Return WritePrivateProfileStringPrivate(lpApplicationName, lpKeyName, lpstring, lpFileName)
   End Function

   ''' <summary>
   ''' Passing 0 for the section, key and value asks the API to write its cached copy of strFilename
   ''' to disk instead of changing any entry.
   ''' </summary>
   Friend Shared Sub Flush(ByVal strFilename As String)
      ' The return value is ignored, so a failed flush goes unnoticed.
      Dim rtn As Integer = FlushPrivateProfileString(0, 0, 0, strFilename)
   End Sub

End Class
End Namespace
