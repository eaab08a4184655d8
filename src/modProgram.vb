''' <summary>
''' Defines the per-restaurant record used by the daily-sales routines and loads or saves the
''' program's settings through modINI, keeping them in the gb/gs variables.
''' </summary>
Module modProgram
    Private msMousuleName As String = "modProgram"

    ''' <summary>
    ''' Passed ByRef through the archive routines; MyDate is text that those routines parse with
    ''' CDate, and tblFiles_ID is filled in during that chain.
    ''' </summary>
    Public Structure DailySales_Struc
        Dim tblResto_ID As Long
        Dim tblRestoSales_ID As Long
        Dim tblFiles_ID As Long
        Dim RestoNumber As String
        Dim RestoName As String
        Dim ComputerName As String
        Dim MyDate As String
        Dim RestoClosed As Boolean
        Dim Open As Double
        Dim Close As Double
        Dim Deposit As Double
        Dim HourlySales As Double
        Dim ProductMix As Double
        Dim Labour As Double
        Dim RunningVersion As String
        Dim LastUpdate As String
        Dim LastWrite As String
        Dim LatestUpdateFolder As String
        Dim LatestUpdateFolderTime As String
        Dim PosVersion As String
        Dim EarlyClose As Boolean
        Dim DateAdvanced As Boolean
    End Structure

    Public Function LoadProgramSettings() As Boolean
        ' The version copy sits outside the Try, so a failure here reaches the caller instead of
        ' the log.
        modVersion.ThisVersion.a_Major = My.Application.Info.Version.Major
        modVersion.ThisVersion.b_Minor = My.Application.Info.Version.Minor
        modVersion.ThisVersion.c_Build = My.Application.Info.Version.Build
        modVersion.ThisVersion.d_Revision = My.Application.Info.Version.Revision

        Dim ret As Boolean = False
        Try
            ' The default True is passed as text. An INI value that cannot convert to
            ' gbWebService's type throws, is logged, and leaves the settings after it unread and
            ' ret False.
            gbWebService = ReadIni("Settings", "gbWebService", True)
            ' Each read returns its default when the key or settings.ini is absent, so a first run
            ' works without a settings file.
            gsWebServicePath = ReadIni("Settings", "gsWebServicePath", "http://sugarcrm.vendor.example/dailysales/rest/")
            gsMySQLDatabasePath = ReadIni("Settings", "gsMySQLDatabasePath", "sales-db.example")
            gsMySQLDatabaseName = ReadIni("Settings", "gsMySQLDatabaseName", "dailysales")
            gsMySQLDatabaseUser = ReadIni("Settings", "gsMySQLDatabaseUser", "root")
            gsMySQLDatabasePassword = ReadIni("Settings", "gsMySQLDatabasePassword", "YOUR_DB_PASSWORD")
            ' ret becomes True only after all six reads succeed.
            ret = True
        Catch ex As Exception
            Call WriteToLog(msMousuleName, "LoadProgramSettings", ex.Message, Erl())
        End Try
        Return ret
    End Function
    Public Function SaveProgramSettings() As Boolean
        Dim ret As Boolean = False
        Try
            ' Only the web-service flag and path are written back; the database settings read at
            ' load are not saved by this routine.
            writeIni("Settings", "gbWebService", gbWebService)
            writeIni("Settings", "gsWebServicePath", gsWebServicePath)
            ret = True
        Catch ex As Exception
            Call WriteToLog(msMousuleName, "SaveProgramSettings", ex.Message, Erl())
        End Try
        Return ret
    End Function
End Module
