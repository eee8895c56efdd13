' Shared helpers for the forms: detecting the Windows version, finding tree nodes, child controls
' and owned forms, checking printers, converting between integers and binary digit strings,
' copying an embedded resource to disk, exporting a ListView as delimited text, validating
' characters, rounding numbers for display, widening grid columns, and compacting a Jet database
' through JRO. The methods share no state and can be called in any order.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports JRO

Namespace General
Public Class Other
    ''' <summary>
    ''' Returns True only on the NT platform family. On the 9x family it returns False. Versions not
    ''' listed leave Os empty, and NT major versions above 5 still return True with Os empty.
    ''' </summary>
    Public Function getOs(ByRef Os As String) As Boolean
        Dim ov As OperatingSystem = Environment.OSVersion
        Dim Revision As Integer

        getOs = False
        Os = ""
        With ov
            Select Case ov.Platform
                Case PlatformID.Win32Windows
                    Select Case .Version.Minor
                        Case 0
                            Os = "Win95"
                        Case 10
                            Revision = .Version.Revision
                            If Revision.ToString = "2222" Then
                                Os = "Win98SE"
                            Else
                                Os = "Win98"
                            End If
                        Case 90
                            Os = "WinME"
                    End Select
                    getOs = False
                Case PlatformID.Win32NT
                    Select Case .Version.Major
                        Case 3
                            Os = "WinNT3.51"
                        Case 4
                            Os = "WinNT4.0"
                        Case 5
                            If .Version.Minor = 0 Then
                                Os = "Win2000"
                            Else
                                ' Any NT 5 minor version other than 0 is reported as WinXP.
                                Os = "WinXP"
                            End If
                    End Select
                    getOs = True
            End Select
        End With
    End Function

    Public Sub AddBmpToImageList(ByRef imgList As ImageList, ByVal fileName As String)
        Dim newImg As Bitmap
        ' A missing file is skipped silently, and the bitmap is loaded from the path with its
        ' backslashes turned into forward slashes.
        If Not System.IO.File.Exists(fileName) Then
            Exit Sub
        End If
        newImg = New Bitmap(fileName.Replace("\", "/"))
        imgList.Images.Add(newImg)
    End Sub

    ''' <summary>
    ''' Searches only the given level of the tree, not child nodes. Returns the zero-based index of
    ''' the first node whose text equals nodeName, or -1 if none matches.
    ''' </summary>
    Public Function GetTreeViewNodeIndex(ByVal treeNodes As TreeNodeCollection, ByVal nodeName As String) As Integer
        Dim i As Integer
        Dim j As Integer

        j = treeNodes.Count
        For i = 1 To j
            If treeNodes.Item(i - 1).Text = nodeName Then
                GetTreeViewNodeIndex = i - 1
                Exit Function
            End If
        Next
        GetTreeViewNodeIndex = -1
    End Function

    ''' <summary>
    ''' Only direct children are searched, so controls inside containers are not found; the first
    ''' match wins.
    ''' </summary>
    Public Function GetControlByName(ByVal chiContorls As Control.ControlCollection, ByVal chiName As String) As Control
        Dim ctl As Control
        For Each ctl In chiContorls
            If ctl.Name = chiName Then
                Return ctl
            End If
        Next
        Return Nothing
    End Function

    Public Function GetOwnedFormByType(ByVal parForm As Form, ByVal formType As Type) As Form
        Dim item As Form
        For Each item In parForm.OwnedForms
            ' Is compares exact types, so an owned form of a derived class does not match.
            If item.GetType Is formType Then
                Return item
            End If
        Next
        Return Nothing
    End Function

#If STUBS Then
    ''' <summary>
    ''' Mono prints text at coordinates taken as points whatever the page unit, so text placed in
    ''' hundredths of an inch parts from the lines and boxes: in points scaled to hundredths of an
    ''' inch both agree. Mono hands every page the same Graphics, hence no ScaleTransform.
    ''' </summary>
    Public Sub PrintInPoints(ByVal g As Graphics)
        g.PageUnit = GraphicsUnit.Point
        ' At 0.72 points per hundredth of an inch, a coordinate of 100 maps to 72 points, which is
        ' one inch in both units.
        g.Transform = New Drawing2D.Matrix(0.72F, 0, 0, 0.72F, 0, 0)
    End Sub
#End If

    Public Function ExistPrinter(ByVal checkPrinterName As String) As Boolean
        Dim printerName As String
        For Each printerName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            If printerName = checkPrinterName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds the digits from the lowest upward by prepending each remainder of division by two.
    ''' For example, 6 gives remainders 0, 1, 1, so the result is "110". Zero or a negative number
    ''' gives an empty string.
    ''' </summary>
    Public Function Dec2Bin(ByVal hexNum As Integer) As String
        Dim binStr As String
        Dim temp As Integer
        temp = hexNum
        binStr = ""
        Do While temp > 0
            If temp Mod 2 = 0 Then
                binStr = "0" & binStr
            Else
                binStr = "1" & binStr
            End If
            temp = Int(temp / 2)
        Loop
        Return binStr
    End Function

    ''' <summary>
    ''' Reads left to right, doubling the total and adding one for each "1". For example, "110" goes
    ''' 1, 3, 6. Any other character counts as zero, so "1x1" gives 5.
    ''' </summary>
    Public Function Bin2Dec(ByVal binStr As String) As Integer
        Dim i As Integer
        Dim j As Integer

        Bin2Dec = 0
        j = Len(binStr)
        For i = 1 To j
            Bin2Dec *= 2
            If Mid(binStr, i, 1) = "1" Then
                Bin2Dec += 1
            End If
        Next
    End Function

    Public Function BitCnt(ByVal binStr As String) As Integer
        Dim i As Integer
        Dim j As Integer

        BitCnt = 0
        j = Len(binStr)
        For i = 1 To j
            If Mid(binStr, i, 1) = "1" Then
                BitCnt += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Creates or overwrites fileName with an embedded resource of the running assembly.
    ''' resourceName must be the full manifest name.
    ''' </summary>
    Public Sub Resorce2File(ByVal resourceName As String, ByVal fileName As String)
        Dim asm As System.Reflection.Assembly
        Dim _stream As System.IO.Stream
        Dim reader As System.IO.BinaryReader
        Dim readBIte As Byte
        Dim fs As System.IO.FileStream
        Dim writer As System.IO.BinaryWriter

        asm = Reflection.Assembly.GetExecutingAssembly
        _stream = asm.GetManifestResourceStream(resourceName)
        reader = New System.IO.BinaryReader(_stream)
        fs = New System.IO.FileStream(fileName, IO.FileMode.Create)
        writer = New System.IO.BinaryWriter(fs)

        'loop throug the file and write it to disk one byte at a time
        While True
            Try
                readBIte = reader.ReadByte()
            Catch ex As System.IO.EndOfStreamException
                'end of file so just break out of the loop
                Exit While
            End Try
            writer.Write(readBIte)
        End While

        'close the writer - this flushes and closes the underlying stream for us
        writer.Close()
        'close the reader
        reader.Close()

    End Sub

    ''' <summary>
    ''' Writes a title line, a line of column headers, then one line per item with one sub-item per
    ''' column, joined by sep and ended with CRLF. Each item needs at least as many sub-items as
    ''' there are columns. curSep starts empty so that no separator precedes the first field.
    ''' </summary>
    Public Function ListView2Stream(ByVal lvwOutput As ListView, _
                                    ByVal titleStr As String, _
                                    ByVal sep As String) As System.IO.MemoryStream
        Dim outStream As New System.IO.MemoryStream
        Dim sw As New System.IO.StreamWriter(outStream)
        Dim curSep As String
        Dim colHdr As System.Windows.Forms.ColumnHeader
        Dim i As Integer
        Dim item As System.Windows.Forms.ListViewItem

        sw.Write(titleStr)
        sw.Write(vbCrLf)

        curSep = ""
        For Each colHdr In lvwOutput.Columns
            sw.Write(curSep)
            sw.Write(colHdr.Text)
            curSep = sep
        Next
        'newrow
        sw.Write(vbCrLf)
        For Each item In lvwOutput.Items
            curSep = ""
            For i = 0 To lvwOutput.Columns.Count - 1
                sw.Write(curSep)
                sw.Write(item.SubItems.Item(i).Text)
                curSep = sep
            Next
            'newrow
            sw.Write(vbCrLf)
        Next
        ' The writer is left open because closing it would close the memory stream; rewinding the
        ' stream lets the caller read from the start.
        sw.Flush()
        outStream.Seek(0, IO.SeekOrigin.Begin)
        Return outStream
    End Function

    ''' <summary>
    ''' type is a bit mask of allowed characters: 1 lowercase, 2 uppercase, 4 digits, 8 hyphen,
    ''' space and asterisk, 16 the characters of "123456789XYZ". For example, 5 accepts "abc1" but
    ''' rejects "aB".
    ''' </summary>
    Public Function IsAlphaNumeric(ByVal txt As String, ByVal type As Integer) As Boolean
        Dim i As Integer
        Dim pattern As String

        pattern = ""
        If (type And &H1) = &H1 Then
            pattern = pattern & "abcdefghijklmnopqrstuvwxyz"
        End If
        If (type And &H2) = &H2 Then
            pattern = pattern & "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        End If
        If (type And &H4) = &H4 Then
            pattern = pattern & "0123456789"
        End If
        If (type And &H8) = &H8 Then
            pattern = pattern & "- *"
        End If
        If (type And &H10) = &H10 Then
            pattern = pattern & "123456789XYZ"
        End If

        For i = 0 To txt.Length - 1
            If InStr(pattern, txt.Substring(i, 1)) = 0 Then
                Exit For
            End If
        Next
        ' A completed loop leaves i equal to txt.Length, while an early exit leaves it smaller.
        ' Empty text is rejected, and so is any text when type selects no characters.
        If i < txt.Length Or txt.Length = 0 Then
            IsAlphaNumeric = False
        Else
            IsAlphaNumeric = True
        End If
    End Function

    ''' <summary>
    ''' Rounds half up to the step by scaling, adding 0.5, truncating and scaling back. For example,
    ''' 2.37 with step 0.05 gives 47.4 + 0.5 = 47.9, truncated to 47, divided by 20 to 2.35. A step
    ''' not listed returns val unrounded.
    ''' </summary>
    Public Function DigitToFormat(ByVal val As Single, ByVal digit As Single) As String
        Select Case CStr(digit)
            Case "0.01"
                Return Format(Decimal.Divide(Decimal.Truncate(New Decimal(val * 100 + 0.5)), New Decimal(100)), "0.00")
            Case "0.05"
                Return Format(Decimal.Divide(Decimal.Truncate(New Decimal(val * 20 + 0.5)), New Decimal(20)), "0.00")
            Case "0.1"
                Return Format(Decimal.Divide(Decimal.Truncate(New Decimal(val * 10 + 0.5)), New Decimal(10)), "0.0")
            Case "0.5"
                Return Format(Decimal.Divide(Decimal.Truncate(New Decimal(val * 2 + 0.5)), New Decimal(2)), "0.0")
            Case "1"
                Return Format(Decimal.Truncate(New Decimal(val + 0.5)), "0")
            Case Else
                Return Format(val)
        End Select
    End Function

    ''' <summary>
    ''' Takes the decimal count from the step's string form. For 0.05, the reversed text "50.0" has
    ''' the point at position 3, giving "0.00"; a whole step gives "0".
    ''' </summary>
    Public Function DigitToFormat2(ByVal val As Single, ByVal digit As Single) As String
        Dim i As Integer
        Dim valStr As String

        valStr = CStr(digit)
        i = InStr(StrReverse(valStr), ".")
        If i = 0 Then
            Return Format(val, "0")
        Else
            Return Format(val, "0." & Replace(Space(i - 1), " ", "0"))
        End If
    End Function

    ''' <summary>
    ''' Only widens columns of the first table style that have nonzero width, so each fits its
    ''' header and every non-null cell in the view's rows.
    ''' </summary>
    Public Sub FitWidth(ByVal g As Graphics, ByVal dg As DataGrid, ByVal dv As DataView)
        Dim i As Short
        Dim j As Short
        Dim colStyle As DataGridColumnStyle
        Dim xColStyle As xDataGridTextBoxColumn
        Dim colSize As Size

        ' A grid filled before it is bound (for Mono's DataGrid) is fitted once bound.
        If dg.DataSource Is Nothing Then Exit Sub
        i = 0
        For Each colStyle In dg.TableStyles.Item(0).GridColumnStyles
            If colStyle.GetType.FullName = "CalibrationStation.General.xDataGridTextBoxColumn" Then
                If Not colStyle.Width = 0 Then
                    xColStyle = colStyle
                    colSize = xColStyle.GetPrefSize(g, colStyle.HeaderText)
                    If colStyle.Width < colSize.Width Then
                        colStyle.Width = colSize.Width
                    End If
                    For j = 0 To dv.Count - 1
                        If Not TypeOf dg.Item(j, i) Is DBNull Then
                            colSize = xColStyle.GetPrefSize(g, dg.Item(j, i))
                            If colStyle.Width < colSize.Width Then
                                colStyle.Width = colSize.Width
                            End If
                        End If
                    Next
                End If
            End If
            ' i counts every column style, skipped ones included, so it stays the grid column
            ' index used by dg.Item.
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Compacts into a .tmp file, keeps the previous file as .old, then moves the compacted copy
    ''' into the original name. tmpConnStr names the source and connStr the destination.
    ''' </summary>
    Public Sub CompactMDB(ByVal mdbFilename As String, ByVal mdbPassword As String)

        Dim connStr As String
        Dim tmpConnStr As String
        Dim jetEng As JRO.JetEngine
        Dim tmpFilename As String

        tmpFilename = mdbFilename & ".tmp"

        tmpConnStr = "Provider=Microsoft.Jet.OLEDB.4.0"
        tmpConnStr &= ";Data Source=" & mdbFilename
        tmpConnStr &= ";Jet OLEDB:Database Password=" & mdbPassword

        connStr = "Provider=Microsoft.Jet.OLEDB.4.0"
        connStr &= ";Data Source=" & tmpFilename
        connStr &= ";Jet OLEDB:Database Password=" & mdbPassword

        jetEng = New JetEngine

        System.IO.File.Delete(tmpFilename)
        jetEng.CompactDatabase(tmpConnStr, connStr)

        System.IO.File.Delete(mdbFilename & ".old")
        ' File.Move fails when the target exists, which is why any old .old file is deleted first.
        System.IO.File.Move(mdbFilename, mdbFilename & ".old")
        System.IO.File.Move(tmpFilename, mdbFilename)

    End Sub

End Class
End Namespace
