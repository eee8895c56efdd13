' Reads and writes single key values in an INI-format file by section and key, using the Win32
' ANSI private-profile functions. Reading fills a fixed buffer through the native call and cuts it
' at the terminator, while writing passes the value straight through. Both native declarations
' compile only when STUBS is undefined, so in a STUBS build the two names must resolve to other
' members of this partial class.
Namespace General
Partial Public Class IniFile
#If Not STUBS Then
    Protected Declare Function GetPrivateProfileString Lib "kernel32" Alias _
           "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
                                       ByVal lpKeyName As String, _
                                       ByVal lpDefault As String, _
                                       ByVal lpReturnedString As String, _
                                       ByVal nSize As Int32, _
                                       ByVal lpFileName As String) As Int32

    Protected Declare Function WritePrivateProfileString Lib "kernel32" Alias _
           "WritePrivateProfileStringA" (ByVal lpApplicationName As String, _
                                          ByVal lpKeyName As String, _
                                          ByVal lpString As String, _
                                          ByVal lpFileName As String) As Int32
#End If


    Public Function ReadValueFromIniFile(ByVal sectionName As String, _
                                         ByVal keyName As String, _
                                         ByVal defaultValue As String, _
                                         ByVal iniFileName As String) As String
        Dim i As Int32
        Dim strBuffer As String
        Dim strReturn As String

        'Allocate space for a return String and returns it to the callers
        strBuffer = Space(256)
        'Retrieves the ini file value
        i = GetPrivateProfileString(sectionName, keyName, defaultValue, strBuffer, 256, iniFileName)
        ' The native call writes the value, or defaultValue when the key is absent, into the
        ' buffer and follows it with a null character. Only the text before the first null is
        ' returned, so a value longer than 255 characters comes back cut short.
        strReturn = strBuffer.Substring(0, InStr(strBuffer, vbNullChar) - 1)
        Return strReturn
    End Function

    Public Sub WriteValueToIniFile(ByVal sectionName As String, _
                                   ByVal keyName As String, _
                                   ByVal value As String, _
                                   ByVal iniFileName As String)
        Dim i As Int32
        i = WritePrivateProfileString(sectionName, keyName, value, iniFileName)
    End Sub
End Class
End Namespace
