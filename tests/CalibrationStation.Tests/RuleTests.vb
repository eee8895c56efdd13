' Rules that need neither database nor station: the frame checksum and CStation.ini.
Public Class RuleTests

    Private Class Probe
        Inherits BaseCommunication
    End Class

    <Fact>
    Public Sub ChecksumIsTheTwoLowHexDigitsOfTheNegatedSum()
        Dim link As New Probe()
        ' STX "0100QE,R," ETX: the bytes add up to 0x206, and -0x206 ends in 0xFA.
        Assert.Equal("FA", link.CalculateSum(ChrW(2) & "0100QE,R," & ChrW(3)))
        ' A sum that is a multiple of 256 gives "00", padded to two digits.
        Assert.Equal("00", link.CalculateSum("@@@@"))
    End Sub

    <Fact>
    Public Sub IniFileReadsAndWritesKeysAsSettingDoes()
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(path, "[Communication]" & vbCrLf & "Port=COM3" & vbCrLf & vbCrLf & "[IntervalSetting]" & vbCrLf & "BumpTestInterval=30" & vbCrLf)
        Dim ini As New General.IniFile()
        Assert.Equal("COM3", ini.ReadValueFromIniFile("Communication", "Port", "", path))
        Assert.Equal("-1", ini.ReadValueFromIniFile("Communication", "Baudrate", "-1", path))
        ini.WriteValueToIniFile("Communication", "Baudrate", "9600", path)
        ini.WriteValueToIniFile("Communication", "Port", "COM4", path)
        ini.WriteValueToIniFile("DisplaySetting", "FontSize", "9", path)
        Assert.Equal("9600", ini.ReadValueFromIniFile("Communication", "Baudrate", "-1", path))
        Assert.Equal("COM4", ini.ReadValueFromIniFile("Communication", "Port", "", path))
        Assert.Equal("9", ini.ReadValueFromIniFile("DisplaySetting", "FontSize", "-1", path))
        Assert.Equal("30", ini.ReadValueFromIniFile("IntervalSetting", "BumpTestInterval", "-1", path))
        IO.File.Delete(path)
    End Sub
End Class
