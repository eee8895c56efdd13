' Reads and writes fixed 24-byte records in a random-access file passed by file number: a Date,
' Single readings per ModeNo and a reserved zero Integer. PutData and GetData share the same
' 1-based positions and translate zero readings both ways.
Option Strict On
Option Explicit On

Imports System.io

Module modTrendFile

    Public Const REC_SIZE As Integer = 24
    Private Const DATE_P  As Integer = 1
    Private Const GAS_P   As Integer = 9
    Public Const DUMMY_ZERO As Single = (-100)

    Public Sub PutData(ByVal RecNo As Long, _
                    ByVal fno As Integer, ByVal ModeNo As Integer, _
                    ByVal Value As Single, _
                    ByVal SampleDate As Date _
                    )

        ' E.g. RecNo 2, ModeNo 3 puts its Single at 9 + 8 + 24 = 41; ModeNo 1 to 3 fill bytes 8 to
        ' 19 before the slot at 20.
        FilePut(fno, _
                SampleDate, DATE_P + (RecNo - 1) * REC_SIZE)

        'to avoid shift
        'reserved always 0
        FilePut(fno, _
                0, DATE_P + REC_SIZE - 4 + (RecNo - 1) * REC_SIZE)

        ' GetData turns a stored -100 back into 0 and a stored 0 into -101.
        If Value = 0.0F Then
            Value = DUMMY_ZERO
        End If

        FilePut(fno, _
                Value, GAS_P + (ModeNo - 1) * 4 + (RecNo - 1) * REC_SIZE)

    End Sub

    Public Sub DeleteFolder(ByVal strFolder As String)
        ' Errors such as a missing or non-empty folder are swallowed.
        On Error Resume Next
        Directory.Delete(strFolder)
        On Error GoTo 0
    End Sub

    Public Sub GetData(ByVal RecNo As Long, _
                    ByVal fno As Integer, ByVal ModeNo As Integer, _
                    ByRef Value As Single _
                    )
        FileGet(fno, _
                Value, GAS_P + (ModeNo - 1) * 4 + (RecNo - 1) * REC_SIZE)

        If Value = 0.0! Then
            Value = -101.0!
        ElseIf Value = DUMMY_ZERO Then
            Value = 0.0!
        End If

    End Sub

    Public Function ValideName(ByRef idstr As String) As String

        Dim s As Char
        Dim ret As Integer

        ValideName = idstr
        ' Each occurrence of these nine characters becomes "_", e.g. "a:b?c" gives "a_b_c".
        For Each s In "*<>:\/?|"""

            Do
                ret = InStr(ValideName, s)
                If Not ret = 0 Then
                    ValideName = Mid(ValideName, 1, ret - 1) & "_" & Mid(ValideName, ret + 1)
                Else
                    Exit Do
                End If
            Loop

        Next

    End Function

End Module
