''' <summary>
''' Checks the helpers that set the program up on Windows. The desktop shortcut must be saved on the
''' desktop, and its contents, trimmed of quotes, must end with DailySalesReport.exe.
''' BuildTaskCommand must keep the user and the password as single quoted arguments: a\"b\ becomes
''' "a\\\"b\\", where the backslash before a quote is doubled and the quote escaped, and the
''' trailing backslash is doubled before the closing quote. CreateScheduledTask must record the task
''' through schtasks in the folder named by SCHTASKS_FOLDER, with the program, schedule and user but
''' no password.
''' </summary>
Public Class WindowsTests

    <Fact>
    Public Sub CreateDesktopShortcut_SavesTheShortcutToTheProgramOnTheDesktop()
        Dim sDesktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Directory.CreateDirectory(sDesktop)
        Dim sShortcut As String = Path.Combine(sDesktop, "Daily Sales Report.lnk")
        File.Delete(sShortcut)

        Assert.True(CreateDesktopShortcut())

        Assert.EndsWith("DailySalesReport.exe", File.ReadAllText(sShortcut).Trim(""""c))
    End Sub

    ''' <summary>
    ''' Without WMI the version of Windows reads as 0, so the command is the one for Windows 5 and older.
    ''' </summary>
    <Fact>
    Public Sub BuildTaskCommand_QuotesUserAndPasswordAsSingleArguments()
        Assert.Equal("schtasks /Create /SC DAILY /RU ""shop\clerk"" /RP ""a\\\""b\\"" /TN ""Daily Sales Report""" &
                     " /TR ""C:\Zaldatia\DailySales\DailySalesReport.exe auto"" /ST ""04:00:00"" /RI ""30"" /DU ""16:00""",
                     BuildTaskCommand("shop\clerk", "a\""b\"))
    End Sub

    <Fact>
    Public Sub CreateScheduledTask_RecordsTheTaskThroughSchtasks()
        Dim sTask As String = Path.Combine(Environment.GetEnvironmentVariable("SCHTASKS_FOLDER"), "Daily Sales Report")
        File.Delete(sTask)

        Assert.True(CreateScheduledTask("shop\clerk", "pa\"))

        Assert.Equal("Name: Daily Sales Report" & vbLf & "Program: C:\Zaldatia\DailySales\DailySalesReport.exe auto" & vbLf &
                     "Schedule: /SC DAILY /ST 04:00:00 /RI 30 /DU 16:00" & vbLf & "User: shop\clerk" & vbLf, File.ReadAllText(sTask))
    End Sub

End Class
