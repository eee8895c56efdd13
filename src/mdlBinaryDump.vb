' Locates logged records in a binary image of flash memory, where each file byte sits at its flash
' address, and decodes fields from them. getAlarmSp and getAdderss scan the alarm-trend and
' interval regions sector by sector for blank sectors. They then call search_EEEE to find the &HEE
' &HEE start marker and return sp, eSec and rec_type through ByRef arguments. NextOne steps
' through interval records using the eSec and rec_type these produce, reading each through
' getFlashDump, and logDate, logStr and isConcentration decode bytes from the buffers it returns.
' VB file positions are 1-based, so every read adds one to a 0-based flash address.
' InitializeBinary creates an image already in the blank state.
Imports System.IO

Public Module mdlBinaryDump

#Region "Spec 10.0 memory constants from Version 1.3"

    ''' <summary>
    ''' Each region has a start address (Sp), the start of its last sector (Ep) and a sector stride
    ''' (Sz); the scans read Ep itself as a sector, so for the interval region (&amp;H4FF00 -
    ''' &amp;H40000) / &amp;H100 = 255 steps give 256 sectors.
    ''' </summary>
    Public Const IntervalSectorSp As Integer = &H40000
    Public Const IntervalSectorEp As Integer = &H4FF00
    Public Const IntervalSectorSz As Integer = &H100


    Public Const CalibrationSectorSp As Integer = &H70000
    Public Const CalibrationSectorEp As Integer = &H78000
    Public Const CalibrationSectorSz As Integer = &H8000

    ''' <summary>
    ''' For the alarm-trend region (&amp;H2B000 - &amp;H10000) / &amp;H3000 = 9, so the scans visit
    ''' 10 sector starts and land exactly on both Ep and Sp.
    ''' </summary>
    Public Const AlarmTrendSectorSp As Integer = &H10000
    Public Const AlarmTrendSectorEp As Integer = &H2B000
    Public Const AlarmTrendSectorSz As Integer = &H3000
    Public Const AlarmTrendSectorGap As Integer = &H180

    Public Const AlarmHeadSectorSp As Integer = &H10000
    Public Const AlarmHeadSectorEp As Integer = &H2B000
    Public Const AlarmHeadSectorSz As Integer = &H3000

    Public Const EventAlarmSectorSp As Integer = &H50000
    Public Const EventAlarmSectorEp As Integer = &H58000
    Public Const EventAlarmSectorSz As Integer = &H8000

    Public Const EventTroubleSectorSp As Integer = &H60000
    Public Const EventTroubleSectorEp As Integer = &H68000
    Public Const EventTroubleSectorSz As Integer = &H8000

    Public Const PowerSectorSp As Integer = &H0
    Public Const PowerSectorEp As Integer = &H8000
    Public Const PowerSectorSz As Integer = &H8000

#End Region

#Region "Flash Log Constants"

    'Logical byte-count for Power Sector
    'includes "Header"
    Public Const LG_POWER_SZ As Integer = &H100

    'Logical byte-count for Calibration Sector
    'includes "Calibration Header"
    Public Const LG_CALIBRATION_SZ As Integer = &H100

    Public Const LG_ALARM_EVENT_SZ As Integer = &H100
    Public Const LG_TROUBLE_EVENT_SZ As Integer = &H100

    Public Const LG_ALARM_TREND_SZ As Integer = &H4000
    Public Const LG_ALARM_HEAD_SZ As Integer = &H100
    Public Const LG_ALARM_DATA_SZ As Integer = &H10
    Public Const LG_ALARM_RECORD As Integer = &H2D0

#End Region

#Region "Flash Byte Constants"

    ''' <summary>
    ''' InitializeBinary fills new images with this byte, and a sector counts as empty when its
    ''' first four bytes all equal it.
    ''' </summary>
    Public Const BLANK As Integer = &HFF

    ''' <summary>
    ''' START is the two-byte pattern search_EEEE looks for, NODATA matches the DD DD pair
    ''' isConcentration maps to -121, and NONE matches its FF FF pair.
    ''' </summary>
    Public Const START As Integer = &HEEEE
    Public Const NODATA As Integer = &HDDDD
    Public Const SUSPEND As Integer = &HFF07
    Public Const NONE As Integer = &HFFFF

#End Region

    Public Const FLASH_SIZE As Integer = &H80000 '524288 bytes (512k bytes)

    Public Const IRDA_GETN As Integer = &H200
    Public Const cETX As Integer = 3

    Public g_lastCalpage As Long

    ''' <summary>
    ''' Returns, for the image at fpath, the flash address of the alarm-trend start marker in sp and
    ''' the last sector start to read in eSec. rec_type is 0 when the first sector is blank and no
    ''' marker lies above it, 1 when the records start low, and 2 or 3 when the marker lies above
    ''' the first blank sector. When no sector is blank, sp is -1 and eSec and rec_type keep their
    ''' incoming values.
    ''' </summary>
    Public Sub getAlarmSp(ByVal fpath As String, _
        ByRef sp As Integer, ByRef eSec As Integer, ByRef rec_type As Integer)

        Dim z_address As Integer
        Dim data() As Byte
        Dim dsz As Integer = 4

        Dim fno As Integer = FreeFile()
        FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read)
        Try

        ' The downward scan stops at the highest sector whose first four bytes are not all blank;
        ' if every sector is blank it ends at &H10000 - &H3000 = &HD000.
        z_address = AlarmTrendSectorEp

        Do
            'Find the limit
            data = getFlashDump(fno, z_address, dsz)
            If Not (data(0) = BLANK And _
               data(1) = BLANK And _
               data(2) = BLANK And _
               data(3) = BLANK) Then
                Exit Do
            End If

            'searching upward direction for two contiguous blanks
            z_address -= AlarmTrendSectorSz
        Loop While z_address >= AlarmTrendSectorSp

        ' upward_address + Sz - 1 is the last byte of that highest written sector and bounds each
        ' marker search below.
        Dim upward_address As Integer = z_address

        'searching upward direction for two contiguous blanks
        z_address = AlarmTrendSectorSp
        ' The upward scan finds the lowest blank sector; with none blank it exits at &H2E000, past
        ' Ep.
        Do
            data = getFlashDump(fno, z_address, dsz)
            If data(0) = BLANK And _
               data(1) = BLANK And _
               data(2) = BLANK And _
               data(3) = BLANK Then
                Exit Do
            End If
            z_address += AlarmTrendSectorSz
        Loop While z_address <= AlarmTrendSectorEp

        If z_address > AlarmTrendSectorEp Then
            sp = -1
        Else

            ' With the gap below the top sector, the marker is sought above it first, e.g. a blank
            ' sector at &H16000 searches &H19000 through the end of the highest written sector.
            If Not z_address = AlarmTrendSectorEp Then

                'progress from bottom
                sp = search_EEEE(fno, z_address + AlarmTrendSectorSz, upward_address + AlarmTrendSectorSz - 1)
                ' No marker above the gap: search only the first sector &H10000 to &H12FFF and end
                ' at the sector below the gap, or, when the gap is the first sector itself, set
                ' both sp and eSec to Sp.
                If sp = -1 Then
                    If z_address <> AlarmTrendSectorSp Then
                        sp = search_EEEE(fno, AlarmTrendSectorSp, AlarmTrendSectorSp + &H2FFF)
                        eSec = z_address - AlarmTrendSectorSz
                        rec_type = 1
                    Else
                        sp = AlarmTrendSectorSp
                        eSec = AlarmTrendSectorSp
                        rec_type = 0
                    End If
                Else
                    ' A marker above the gap ends at Ep when the gap is at Sp (type 2), otherwise
                    ' at the sector just below the gap (type 3).
                    If z_address = AlarmTrendSectorSp Then
                        rec_type = 2
                        eSec = AlarmTrendSectorEp
                    Else
                        rec_type = 3
                        eSec = z_address - AlarmTrendSectorSz
                    End If
                End If

            Else

                'from top
                sp = search_EEEE(fno, AlarmTrendSectorSp, upward_address + AlarmTrendSectorSz - 1)
                ' Only the top sector is blank here, so the search ran from Sp and reading ends
                ' one sector below Ep.
                eSec = z_address - AlarmTrendSectorSz
                rec_type = 1

            End If

        End If

        Finally
            ' The FreeFile number is released even when a read throws.
            FileClose(fno)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same two scans as getAlarmSp on the interval region with its &amp;H100 stride. A
    ''' region with no blank sector gives sp = Sp, eSec = &amp;H4FE00 (one sector below Ep) and type
    ''' 1 rather than -1. The fallback searches only the first &amp;H100 bytes and defaults to Sp.
    ''' Type 2 ends at Ep - Sz rather than Ep.
    ''' </summary>
    Public Sub getAdderss(ByVal fpath As String, _
        ByRef sp As Integer, ByRef eSec As Integer, ByRef rec_type As Integer)

        Dim z_address As Integer
        Dim data() As Byte
        Dim dsz As Integer = 4

        Dim fno As Integer = FreeFile()
        FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read)
        Try

        z_address = IntervalSectorEp

        Do
            'Find the limit
            data = getFlashDump(fno, z_address, dsz)
            If Not (data(0) = BLANK And _
               data(1) = BLANK And _
               data(2) = BLANK And _
               data(3) = BLANK) Then
                Exit Do
            End If

            'searching upward direction for two contiguous blanks
            z_address -= IntervalSectorSz
        Loop While z_address >= IntervalSectorSp

        Dim upward_address As Integer = z_address

        'searching upward direction for two contiguous blanks
        z_address = IntervalSectorSp
        Do
            data = getFlashDump(fno, z_address, dsz)
            If data(0) = BLANK And _
               data(1) = BLANK And _
               data(2) = BLANK And _
               data(3) = BLANK Then
                Exit Do
            End If
            z_address += IntervalSectorSz
        Loop While z_address <= IntervalSectorEp

        If z_address > IntervalSectorEp Then
            sp = IntervalSectorSp
            eSec = &H4FE00
            rec_type = 1
        Else

            If Not z_address = IntervalSectorEp Then

                'progress from bottom
                sp = search_EEEE(fno, z_address + IntervalSectorSz, upward_address + IntervalSectorSz - 1)
                ' E.g. a blank sector at &H40300 means the search above covered &H40400 through
                ' upward_address + &HFF.
                If sp = -1 Then
                    If z_address <> IntervalSectorSp Then
                        sp = search_EEEE(fno, IntervalSectorSp, IntervalSectorSp + &HFF)
                        If sp = -1 Then
                            sp = IntervalSectorSp
                        End If
                        eSec = z_address - IntervalSectorSz
                        rec_type = 1
                    Else
                        sp = IntervalSectorSp
                        eSec = IntervalSectorSp
                        rec_type = 0
                    End If
                Else
                    If z_address = IntervalSectorSp Then
                        rec_type = 2
                        eSec = IntervalSectorEp - IntervalSectorSz
                    Else
                        rec_type = 3
                        eSec = z_address - IntervalSectorSz
                    End If
                End If

            Else

                'from top
                sp = search_EEEE(fno, IntervalSectorSp, upward_address + IntervalSectorSz - 1)
                eSec = z_address - IntervalSectorSz
                rec_type = 1

            End If

        End If

        Finally
            FileClose(fno)
        End Try

    End Sub

    ''' <summary>
    ''' Scans flash addresses address through ed for two consecutive &amp;HEE bytes whose fourth
    ''' byte past the first EE is 0 or &amp;H40, returning the first EE's address or -1; c3EEEE is 0
    ''' with no EE pending, 1 after one EE and 2 once found.
    ''' </summary>
    Function search_EEEE(ByVal fno As Integer, ByVal address As Integer, ByVal ed As Integer) As Integer

        Dim ad As Integer
        Dim b As Byte
        Dim data(3) As Byte
        Dim c3EEEE As Integer

        ' ad is a 1-based file position, so it runs from address + 1 to ed + 1 to cover flash
        ' bytes address through ed.
        ad = address + 1
        Do While ad <= ed + 1
            FileGet(fno, b, ad)
            If b = &HEE Then

                'detect the first E
                If c3EEEE = 0 Then
                    c3EEEE = 1
                Else
                    ' On the second EE at position ad, data(0) is that EE and data(3) is flash
                    ' byte ad + 2, four past the first EE.
                    Dim cnt As Integer
                    For cnt = 0 To 3
                        FileGet(fno, data(cnt), ad + cnt)
                    Next

                    If data(3) = 0 Then
                        c3EEEE = 2
                        Exit Do
                    ElseIf data(3) = &H40 Then
                        c3EEEE = 2
                        Exit Do
                    Else
                        ' A rejected pair clears the state, so only a further EE can begin a new
                        ' pair.
                        c3EEEE = 0
                    End If
                End If

            Else
                c3EEEE = 0
            End If
            ad += 1
        Loop

        ' E.g. EE bytes at flash &H40010 and &H40011 stop the loop with ad = &H40012, so ad - 2
        ' gives &H40010.
        If c3EEEE = 2 Then
            Return ad - 2
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Reads bytes consecutive bytes from a 0-based flash address; bytes of 0 gives an empty array.
    ''' </summary>
    Public Function getFlashDump( _
        ByVal fno As Integer, ByVal address As Long, ByVal bytes As Integer) As Byte()

        Dim data(bytes - 1) As Byte

        Dim indx As Integer
        For indx = 1 To bytes
            'address starts from 0 on the file
            FileGet(fno, data(indx - 1), address + indx)
        Next

        Return data

    End Function

    ''' <summary>
    ''' Steps adr one interval sector (&amp;H100), resets st, and reads stp bytes there into bt;
    ''' returns False past the range or when the new record starts with two blank bytes, so stp must
    ''' be at least 2.
    ''' </summary>
    Public Function NextOne( _
        ByRef rec_type As Integer, ByVal fno As Integer, ByVal eSec As Long, _
        ByRef adr As Long, ByRef st As Integer, ByRef stp As Integer, ByRef bt() As Byte _
        ) As Boolean

        Dim bln As Boolean = True

        ' The bound is tested before stepping: with eSec = &H40300 and adr = &H40300, sector
        ' &H40400 is still read, and a blank one there makes the result False.
        If rec_type <> 3 Then
            If adr <= eSec Then
                adr += CLng(IntervalSectorSz)
            Else
                bln = False
            End If
        Else
            ' Type 3 runs up to Ep, then wraps to Sp and becomes -1 so later calls stop at eSec;
            ' an adr above Ep stays where it is.
            If adr < IntervalSectorEp Then
                adr += CLng(IntervalSectorSz)
            ElseIf adr = IntervalSectorEp Then
                adr = IntervalSectorSp
                rec_type = -1
            End If
        End If

        st = 0
        bt = getFlashDump(fno, adr, stp)

        If bt(0) = BLANK And bt(1) = BLANK Then
            bln = False
        End If

        Return bln

    End Function

    'inputted recod must be started from the date 
    Public Function logDate(ByVal vData() As Byte, ByVal st As Integer) As DateTime

        Dim sYr As String
        Dim sMo As String
        Dim sDt As String
        Dim sHr As String
        Dim sMn As String
        Dim sSc As String

        Try
            ' Bytes are plain binary: year byte 7 becomes "2007" via the "0" padding, a value of
            ' 100 or more keeps only its last two digits, and CDate parses the result in the
            ' current culture.
            sYr = "20" + Right("0" + CStr(vData(st)), 2)
            sMo = CStr(vData(st + 1))
            sDt = CStr(vData(st + 2))
            sHr = CStr(vData(st + 3))
            sMn = CStr(vData(st + 4))
            sSc = CStr(vData(st + 5))

            logDate = CDate(sYr & "/" & sMo & "/" & sDt & " " & sHr & ":" & sMn & ":" & sSc)

        Catch ex As Exception

            ' Any failure, from an index past the array to values CDate rejects such as blank &HFF
            ' bytes (month 255), yields 1900-01-01.
            logDate = New DateTime(1900, 1, 1)

        End Try

    End Function

    ''' <summary>
    ''' Converts ln bytes from st one character per byte via Chr, mapping 0 bytes to spaces so
    ''' padded fields keep their length; ln of 0 gives an empty string.
    ''' </summary>
    Public Function logStr(ByVal vData() As Byte, ByVal st As Integer, ByVal ln As Integer) As String

        Dim i As Integer
        logStr = ""
        For i = st To st + ln - 1
            If vData(i) = 0 Then
                logStr &= " "
            Else
                logStr &= Chr(vData(i))
            End If
        Next

    End Function

    'The concept of returning a negative value is that the value will not
    '   be read as integer, but be processed in "upd_rec". Such a special value
    '   can not be read as integer in the "logFunctions".
    Public Function isConcentration(ByVal v1 As Byte, ByVal v2 As Byte) As Integer

        ' Any other pair returns 0, meaning it matched none of the three markers.
        isConcentration = 0
        If v1 = &HDD And v2 = &HDD Then
            isConcentration = -121
        ElseIf v1 = &HFE And v2 = &HFE Then
            isConcentration = -118
        ElseIf v1 = &HFF And v2 = &HFF Then
            isConcentration = -101
        End If

    End Function

    ''' <summary>
    ''' Creates or overwrites FilePath with FileSize bytes of BLANK, the state the sector scans
    ''' treat as empty.
    ''' </summary>
    Public Sub InitializeBinary(ByVal FilePath As String, ByVal FileSize As Integer)

        Dim bw As BinaryWriter = New BinaryWriter(New FileStream(FilePath, _
            FileMode.Create), System.Text.Encoding.ASCII)

        ' Write(Byte()) writes these bytes raw, so the writer's ASCII encoding plays no part.
        Dim s As String = "".PadLeft(FileSize, Chr(BLANK))
        Dim byteToWrite() As Byte = System.Text.Encoding.GetEncoding(0).GetBytes(s)

        'Write a value to the binary file
        bw.Write(byteToWrite)
        bw.Close()

    End Sub

End Module
