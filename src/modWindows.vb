Imports System.Text.RegularExpressions

Module modWindows
    Private msModuleName As String = "modVersion"

    Public Function CreateDesktopShortcut() As Boolean
        '--------------------------------------------------------------------------------
        ' Purpose of this function is to create a desktop shortcut for Daily Sales Report
        '--------------------------------------------------------------------------------
        Dim bResult As Boolean = False
        Try


            Dim WSHShell As IWshRuntimeLibrary.WshShellClass
            Dim MyShortcut As IWshRuntimeLibrary.IWshShortcut
            Dim strDesktopPath As String

            WSHShell = New IWshRuntimeLibrary.WshShellClass
            strDesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            ' Create the shortcut
            MyShortcut = CType(WSHShell.CreateShortcut(strDesktopPath & _
                "\Daily Sales Report.lnk"),  _
                IWshRuntimeLibrary.IWshShortcut)
            MyShortcut.TargetPath = DoubleQuoteMyPath(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")

            MyShortcut.Save()
            bResult = True
        Catch ex As Exception
            WriteToLog(msModuleName, "CreateDesktopShortcut", ex.Message, Erl())
            bResult = False

        End Try
        ' False whenever creating or saving the shortcut throws.
        Return bResult

    End Function
    Public Function CreateScheduledTask(ByVal UserName As String, ByVal UserPassword As String) As Boolean
        '--------------------------------------------------------------------------------
        ' Purpose of this function is to create a scheduled task for Daily Sales
        '--------------------------------------------------------------------------------
        Try
            Dim dCurrentTime As Date
            dCurrentTime = Now
            Dim sCommand As String


            sCommand = BuildTaskCommand(UserName, UserPassword)
            ' Waits for schtasks to exit before returning, and its exit code is not checked.
            Shell(sCommand, AppWinStyle.NormalFocus, True)
            CreateScheduledTask = True
        Catch ex As Exception
            WriteToLog(msModuleName, "CreateScheduledTask", ex.Message, Erl())
        End Try
    End Function
    Public Function BuildTaskCommand(ByVal sUser As String, ByVal sPassword As String) As String
        ' If building fails, the empty string is returned.
        Dim sCommand As String = ""
        Try
            Dim sComputerName As String
            sComputerName = My.Computer.Name
            ' A failed version lookup returns 0, so it also takes this branch. Only major versions
            ' above 5 get the /S and /RL HIGHEST switches.
            If WhatVersionOfWindowsIsRunning() <= 5 Then
                sCommand = "schtasks /Create /SC DAILY /RU " & QuoteArgument(sUser) & " /RP " & QuoteArgument(sPassword)
                sCommand = sCommand & " /TN ""Daily Sales Report"""
                sCommand = sCommand & " /TR ""C:\Zaldatia\DailySales\DailySalesReport.exe auto"""
                ' Starting at 04:00 and repeating every 30 minutes for 16 hours, the report runs
                ' from about 04:00 until 20:00 each day.
                sCommand = sCommand & " /ST ""04:00:00"""
                sCommand = sCommand & " /RI ""30"""
                sCommand = sCommand & " /DU ""16:00"""
            Else
                sCommand = "schtasks /Create /S " & sComputerName & " /RU " & QuoteArgument(sUser) & " /RP " & QuoteArgument(sPassword)
                sCommand = sCommand & " /SC DAILY /TN ""Daily Sales Report"""
                sCommand = sCommand & " /TR ""C:\Zaldatia\DailySales\DailySalesReport.exe auto"""
                sCommand = sCommand & " /ST ""04:00:00"""
                sCommand = sCommand & " /RI ""30"""
                sCommand = sCommand & " /DU ""16:00"""
                sCommand = sCommand & " /RL HIGHEST "
            End If

        Catch ex As Exception
            WriteToLog(msModuleName, "BuildTaskCommand", ex.Message, Erl())
        End Try
        Return sCommand
    End Function
    Private Function QuoteArgument(ByVal sValue As String) As String
        ' Wrap a value as a single command line argument so it cannot add further switches
        If sValue Is Nothing Then sValue = ""
        ' Doubles any backslashes that sit before a quote and escapes the quote itself, following
        ' the usual Windows argument rules. For example, a\"b becomes a\\\"b, so the quote stays
        ' part of the value.
        sValue = Regex.Replace(sValue, "(\\*)""", "$1$1\""")
        ' Trailing backslashes are doubled so they cannot escape the closing quote added below.
        ' For example, pa\ becomes "pa\\".
        sValue = Regex.Replace(sValue, "(\\+)$", "$1$1")
        Return """" & sValue & """"
    End Function
    Public Function WhatVersionOfWindowsIsRunning() As Integer
        Dim iResult As Integer = 0
        Try
            ' Microsoft KB article Q158238 provides some code on page 4 of the document
            ' to determine what version of windows is running this code.
            ' Windows Versions and their platform numbers:
            ' Windows 95 - Version 4.0 Platform 4 (Major versions: 4, minor versions: 0)
            ' Windows 98 - Version 4.X Platform 4 (Major version: 4, minor version > 0, 10 for example)
            ' Windows ME - Version 4.9 Platform 4 (Major version: 4, minor version: 90)
            '    NOTE: According to KB article Q158238, running VER will return 4.9
            ' Windows NT - Version 4 Platform 1 (Major version: 4, minor version: 0)
            ' Windows 2000 - Version 5.0 Platform 4 (Major version: 5, minor version: 0)
            ' Windows XP - Version 5.1 Platform 4 (Major version: 5, minor version: 1) guess here too
            ' So we have to call a WMI object that will return to us the "Version" property of
            ' the Win32_OperatingSystem WMI class instance that we grap...

            Dim strComputer As String
            Dim strVersion As String = ""
            Dim objWMIService As System.Object
            Dim objItems As System.Object
            Dim objItem As System.Object

            ' populate the strComputer to the current computer
            strComputer = "."
            ' "." means the local machine.
            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & strComputer & "\root\cimv2")
            objItems = objWMIService.ExecQuery("Select * from Win32_OperatingSystem")

            For Each objItem In objItems
                ' If several instances come back, the last one wins. A value like "6.1.7601" gives
                ' 6. An empty value or one with no dot makes the length -1, so Mid throws and the
                ' result stays 0.
                strVersion = objItem.Version
            Next

            ' if the version is 6.x.x the it is running Vista.
            iResult = CInt(Mid(strVersion, 1, InStr(1, strVersion, ".") - 1))

        Catch ex As Exception
            WriteToLog(msModuleName, "WhatVersionOfWindowsIsRunning", ex.Message, Erl())
        End Try
        Return iResult
    End Function


End Module
