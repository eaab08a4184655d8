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

End Class
