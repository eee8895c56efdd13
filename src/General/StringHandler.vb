' Converts database values and booleans to display strings and back, fills numbered placeholders
' in message templates, and splits backslash paths into folder, file name and extension. Every
' method is stateless, so one shared instance serves all callers.
Option Explicit On 

Namespace General
Public Class StringHandler


    Public Function DBNull2NullStr(ByVal dbValue As Object) As String

        If dbValue Is System.DBNull.Value Then
            Return ""
        End If

        Return CStr(dbValue)

    End Function

    ''' <summary>
    ''' DBNull becomes 0; any other value goes through CShort, so a number outside -32768 to 32767
    ''' or non-numeric text throws instead of returning.
    ''' </summary>
    Public Function DBNull2Zero(ByVal dbValue As Object) As Short

        If dbValue Is System.DBNull.Value Then
            Return 0S
        End If

        Return CShort(dbValue)

    End Function

    Public Function Bool2YesNo(ByVal boolValue As Boolean) As String

        If boolValue = True Then
            Return "Yes"
        End If
        Return "No"

    End Function

    Public Function Bool2OnOff(ByVal boolValue As Boolean) As String

        If boolValue = True Then
            Return "On"
        End If
        Return "Off"

    End Function

    Public Function Bool2OneZero(ByVal boolValue As Boolean) As String

        If boolValue Then
            Return "1"
        End If
        Return "0"

    End Function

    ''' <summary>
    ''' Only the exact string "1" gives True; "0", " 1", "" and anything else give False.
    ''' </summary>
    Public Function OneZero2Bool(ByVal oneZeroValue As String) As Boolean

        If oneZeroValue = "1" Then
            Return True
        End If
        Return False

    End Function


    ''' <summary>
    ''' Replaces $1, $2, $3 with val1 to val3 and \n with a line break, one marker at a time in that
    ''' order. Doubling a marker's first character escapes it: "$$1" gives a literal "$1". Example:
    ''' ("Cradle $1: $2", "3", "OK") gives "Cradle 3: OK". Text inserted for an earlier marker is
    ''' still searched by the later passes.
    ''' </summary>
    Public Function FormatMessage(ByVal formatStr As String, _
                        Optional ByVal val1 As String = "", _
                        Optional ByVal val2 As String = "", _
                        Optional ByVal val3 As String = "") As String

        Dim TmpStr As String
        Dim ReturnStr As String

        'Format control string
        Dim FmtStr(,) As String
        ReDim FmtStr(3, 1)
        FmtStr(0, 0) = "$1"        'Format control string
        FmtStr(0, 1) = val1
        FmtStr(1, 0) = "$2"        'Format control string
        FmtStr(1, 1) = val2
        FmtStr(2, 0) = "$3"        'Format control string
        FmtStr(2, 1) = val3
        FmtStr(3, 0) = "\n"             'Format control string
        FmtStr(3, 1) = vbNewLine        'Next line marker

        'Exec format contoral
        ReturnStr = formatStr
        Dim StartPos, CodePos As Integer
        For StartPos = 0 To FmtStr.GetUpperBound(0)
            CodePos = 1
            Do
                CodePos = InStr(CodePos, ReturnStr, FmtStr(StartPos, 0))
                If CodePos = 0 Then
                    Exit Do
                End If

                'Exec only first code (Avoid duplicate format)
                If CodePos > 1 AndAlso Mid$(ReturnStr, CodePos - 1, 1) = Mid$(FmtStr(StartPos, 0), 1, 1) Then
                    ReturnStr = Left$(ReturnStr, CodePos - 1) & _
                            Mid$(ReturnStr, CodePos + 1)
                    CodePos += 1
                Else
                    ' All markers are two characters, which CodePos + 2 relies on. Advancing past
                    ' the inserted value stops val1 = "$1" from being found again in an endless
                    ' loop.
                    ReturnStr = Left$(ReturnStr, CodePos - 1) & _
                            FmtStr(StartPos, 1) & Mid$(ReturnStr, CodePos + 2)
                    CodePos += Len(FmtStr(StartPos, 1))
                End If
            Loop
        Next StartPos

        Return ReturnStr

    End Function

    ''' <summary>
    ''' Returns the text after the last backslash, so "C:\data\a.mdb" gives "a.mdb". With no
    ''' backslash it returns the whole input.
    ''' </summary>
    Public Function GetFileName(ByVal fullName As String) As String

        Dim pos As Integer = InStrRev(fullName, "\", , CompareMethod.Binary)
        If pos > 0 Then
            Return Mid$(fullName, pos + 1)
        Else
            Return fullName
        End If

    End Function

    Public Function GetFilePath(ByVal fullName As String) As String

        Dim pos As Integer = InStrRev(fullName, "\", , CompareMethod.Binary)
        If pos > 0 Then
            Return Left$(fullName, pos)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Cuts at the last dot anywhere in the string, so a full path works too: "C:\data\a.mdb" gives
    ''' "C:\data\a".
    ''' </summary>
    Public Function GetMainFileName(ByVal fileName As String) As String

        Dim pos As Integer = InStrRev(fileName, ".", , CompareMethod.Binary)
        If pos > 0 Then
            Return Left$(fileName, pos - 1)
        Else
            Return fileName
        End If

    End Function

    Public Function GetFileExtension(ByVal fileName As String) As String

        Dim pos As Integer = InStrRev(fileName, ".", , CompareMethod.Binary)
        If pos > 0 Then
            Return Mid$(fileName, pos + 1)
        Else
            Return ""
        End If

    End Function

End Class
End Namespace
