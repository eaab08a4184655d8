''' <summary>
''' The daily report sent from the main window, in both modes, against the services that
''' services.sh brings up.
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' The folder the daily files are read from. The shell writes files under this whole path as
    ''' one literal name in the working directory.
    ''' </summary>
    Private Const msArchive As String = "C:\LORREVEX\RECEIVE\archive\234\"
    ''' <summary>
    ''' The files carry tomorrow's date as yyMMdd, because for a business date of yesterday the
    ''' program looks for files dated one day after today, as the theory's first case (one day back,
    ''' files at +1) also shows.
    ''' </summary>
    Private ReadOnly msFilesDate As String = Format(Today.AddDays(1), "yyMMdd")
    Private mForm As frmMain

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from the saved settings.ini
    ''' and from empty tables.
    ''' </summary>
    Public Sub New()
        LoadProgramSettings()
        EmptyTables()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the window closes its connection, which would otherwise keep Mono from ending.
        mForm?.Close()
        ' The mode is set back to direct and saved, so settings.ini is left in direct mode.
        gbWebService = False
        SaveProgramSettings()
        ' Removes the files the shell made in the working directory, whose literal names begin
        ' with "C:".
        RunShell("rm -f C:*")
    End Sub

    ''' <summary>
    ''' MONO_IOMAP turns the backslashes of a file that .NET creates into folders, so the archive
    ''' files are made by the shell under the literal names that the program reads.
    ''' </summary>
    Private Shared Sub RunShell(ByVal sCommand As String)
        ' sCommand is wrapped in double quotes for sh -c, so it must not contain double quotes
        ' itself. The wait makes sure the files exist before the test goes on.
        Process.Start("sh", "-c """ & sCommand & """").WaitForExit()
    End Sub

    Private Sub FillReport(ByVal form As frmMain, ByVal sRestoNumber As String, ByVal dOpen As Double)
        form.txtRestoNumber.Text = sRestoNumber
        form.txtRestoName.Text = "Harbour"
        form.dtpMyDate.Value = Today.AddDays(-1)
        form.txtOpen.Text = dOpen.ToString()
        form.txtClose.Text = "2500.5"
        ' Text that is not a number, to check that Labour is stored as 0.
        form.txtLabour.Text = "not a number"
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Send_InsertsOneRowPerTableThenUpdatesThem(ByVal bWebService As Boolean)
        ' The cash-sheet file gets the 5 bytes "12345" and the labour file gets none, so their
        ' sizes read 5 and 0. No hourly file is made, and its size is expected as -1.
        RunShell("printf 12345 > '" & msArchive & msFilesDate & CashSheetExtension & "'; : > '" & msArchive & msFilesDate & LabourExtention & "'")
        mForm = ShowMainForm(bWebService)
        Assert.Equal(If(bWebService, "Web service reached", "Connected to 127.0.0.1"), mForm.lblStatus.Text)

        FillReport(mForm, "1234", 100)
        ' A second send for the same restaurant and date must update rather than add, so the send
        ' with an opening of 150 leaves one row per table that holds 150.
        mForm.btnSend.PerformClick()
        Assert.Equal("Daily report sent", mForm.lblStatus.Text)
        FillReport(mForm, "1234", 150)
        mForm.btnSend.PerformClick()
        Assert.Equal("Daily report sent", mForm.lblStatus.Text)

        Dim dtResto As DataTable = Query("SELECT * FROM tblresto")
        Assert.Equal(1, dtResto.Rows.Count)
        Assert.Equal("Harbour", dtResto.Rows(0)("RestoName"))
        Assert.Equal("1.0.0.0", dtResto.Rows(0)("RunningVersion"))
        Dim dtSales As DataTable = Query("SELECT * FROM tblrestosales")
        Assert.Equal(1, dtSales.Rows.Count)
        Assert.Equal(150.0, dtSales.Rows(0)("Opening"))
        Assert.Equal(2500.5, dtSales.Rows(0)("Closing"))
        Assert.Equal(0.0, dtSales.Rows(0)("Labour"))
        Assert.Equal(Today.AddDays(-1), dtSales.Rows(0)("MyDate"))
        ' The sales row points at the restaurant row through tblResto_ID.
        Assert.Equal(dtResto.Rows(0)("ID"), dtSales.Rows(0)("tblResto_ID"))
        Dim dtFiles As DataTable = Query("SELECT * FROM tblfiles")
        Assert.Equal(1, dtFiles.Rows.Count)
        Assert.Equal(msFilesDate & ".225", dtFiles.Rows(0)("CashSheetFileName"))
        Assert.Equal(5L, dtFiles.Rows(0)("CashSheetSize"))
        Assert.Equal(msFilesDate & ".220", dtFiles.Rows(0)("HourlyFileName"))
        Assert.Equal(-1L, dtFiles.Rows(0)("HourlySize"))
        Assert.Equal(msFilesDate & ".22D", dtFiles.Rows(0)("ProductFileName"))
        Assert.Equal(0L, dtFiles.Rows(0)("LabourSize"))
    End Sub

    <Fact>
    Public Sub Send_WithoutRestoNumberLogsAndWritesNoFiles()
        mForm = ShowMainForm(False)
        ' With an empty restaurant number the first two sends pass, but the file step fails, logs
        ' from FileNameOfDailyFiles and writes no tblfiles row.
        FillReport(mForm, "", 100)
        mForm.btnSend.PerformClick()
        Assert.Equal("Daily files not sent, see Log.txt", mForm.lblStatus.Text)

        Assert.Contains("Routine: FileNameOfDailyFiles", LogText())
        Assert.Equal(0, Query("SELECT * FROM tblfiles").Rows.Count)
    End Sub

    ''' <summary>
    ''' The business date is days back from today; the files' dates are days from today.
    ''' </summary>
    <Theory>
    <InlineData(-1, False, False, 1, 2)>
    <InlineData(-3, True, False, -2, -2)>
    <InlineData(-4, False, True, -1, 0)>
    Public Sub DailyFileNames_FollowEarlyCloseDateAdvancedAndPosVersion(ByVal iDaysBack As Integer, ByVal bEarlyClose As Boolean,
                                                                        ByVal bDateAdvanced As Boolean, ByVal iFilesDays As Integer, ByVal iLabourDays As Integer)
        ' The traced cases are as follows. One day back with no flags gives files one day after
        ' today and labour two days after. Three days back with EarlyClose gives both files one
        ' day after the business date. Four days back with DateAdvanced gives three and four days
        ' after the business date.
        Dim MyModule As New DailySales_Struc
        MyModule.RestoNumber = "1234"
        MyModule.PosVersion = "18.1HF2"
        MyModule.MyDate = Format(Today.AddDays(iDaysBack), "yyyy-MM-dd")
        MyModule.EarlyClose = bEarlyClose
        MyModule.DateAdvanced = bDateAdvanced
        gbWebService = False
        Dim oSQL As New MySql.Data.MySqlClient.MySqlConnection
        Using oSQL
            Assert.True(ConnectToMySQL(oSQL))

            Assert.True(CheckMyDailySalesFiles(oSQL, MyModule))
        End Using

        Dim dt As DataTable = Query("SELECT CashSheetFileName, LabourFileName FROM tblfiles")
        Assert.Equal(Format(Today.AddDays(iFilesDays), "yyMMdd") & ".225", dt.Rows(0)(0))
        Assert.Equal(Format(Today.AddDays(iLabourDays), "yyMMdd") & ".230", dt.Rows(0)(1))
    End Sub

End Class
