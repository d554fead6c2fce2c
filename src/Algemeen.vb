Imports System.Globalization
Imports System.Runtime.InteropServices

''' <summary>
''' Members shared by Form1, Form2 and Database: dates, sizes, colours and the device's power status.
''' </summary>
Public Module Algemeen

    ''' <summary>Row height of a channel in the grid and of the time bar; 17 rows fill the 306-pixel buffers.</summary>
    Public Const zH As Integer = 18

    ''' <summary>Background colours of the programme blocks, indexed by C And &amp;HF.</summary>
    Public aC() As Color = {Color.MidnightBlue, Color.DarkGreen, Color.DarkRed, Color.DarkSlateGray, _
        Color.Indigo, Color.Maroon, Color.Navy, Color.DarkOliveGreen, Color.SaddleBrown, Color.Teal, _
        Color.Purple, Color.DarkSlateBlue, Color.DarkCyan, Color.Sienna, Color.DimGray, Color.DarkMagenta}

    ''' <summary>Major version of the OS; orientation is only touched above 4.</summary>
    Public OS As Integer = Environment.OSVersion.Version.Major

    Private ReadOnly dBegin As Date = #1/1/2000#
    Private ReadOnly nl As New CultureInfo("nl-NL")

    ''' <summary>The day as yyyyMMdd, for file names and the URL.</summary>
    Public Function dtos(ByVal d As Date) As String
        Return d.ToString("yyyyMMdd")
    End Function

    ''' <summary>Whole minutes since 1-1-2000 0:00; Mod 1440 gives the minute of the day.</summary>
    Public Function dtol(ByVal d As Date) As Integer
        Return CInt((d - dBegin).Ticks \ TimeSpan.TicksPerMinute)
    End Function

    Public Function ltod(ByVal l As Integer) As Date
        Return dBegin.AddMinutes(l)
    End Function

    ''' <summary>The date in Dutch; kort gives the short form that fits Label1.</summary>
    Public Function datum(ByVal d As Date, ByVal kort As Boolean) As String
        Return d.ToString(If(kort, "ddd d MMM", "dddd d MMMM"), nl)
    End Function

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SYSTEM_POWER_STATUS_EX
        Public ACLineStatus As Byte
        Public BatteryFlag As Byte
        Public BatteryLifePercent As Byte
        Public Reserved1 As Byte
        Public BatteryLifeTime As UInteger
        Public BatteryFullLifeTime As UInteger
        Public Reserved2 As Byte
        Public BackupBatteryFlag As Byte
        Public BackupBatteryLifePercent As Byte
        Public Reserved3 As Byte
        Public BackupBatteryLifeTime As UInteger
        Public BackupBatteryFullLifeTime As UInteger
    End Structure

    Public Declare Function GetSystemPowerStatusEx Lib "coredll.dll" (ByRef pStatus As SYSTEM_POWER_STATUS_EX, ByVal fUpdate As Boolean) As Integer

End Module
