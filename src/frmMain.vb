Imports MySql.Data.MySqlClient

Public Class frmMain
    ''' <summary>
    ''' The one connection that the modules get as oSQL. In web-service mode it stays closed.
    ''' </summary>
    Private oSQL As New MySqlConnection

    ''' <summary>
    ''' Load reads settings.ini into the globals and copies them into the settings controls, then
    ''' checks the chosen back end, so the settings message on the label is replaced by the
    ''' connection message.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim MyVersion As New Version_Struc

        lblStatus.Text = If(LoadProgramSettings(), "Settings loaded", "Settings not loaded, see Log.txt")
        chkWebService.Checked = gbWebService
        txtWebServicePath.Text = gsWebServicePath

        If gbWebService Then
            lblStatus.Text = If(RESTCheck(), "Web service reached", "Web service not reached, see Log.txt")
        Else
            lblStatus.Text = If(ConnectToMySQL(oSQL), "Connected to ", "Not connected to ") & gsMySQLDatabasePath
        End If

        ' The version check runs in both modes with the same connection, which stays closed in
        ' web-service mode. CheckNewVersion fills MyVersion, and that is what the updater is
        ' given.
        If CheckNewVersion(oSQL, MyVersion) Then
            DownloadAndRunUpdate(oSQL, MyVersion, lblStatus)
        End If
    End Sub

    ''' <summary>
    ''' Under Mono an open MySqlConnection keeps the process from ending, so it is closed here.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        oSQL.Close()
    End Sub

    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSend.Click
        Dim MyModule As New DailySales_Struc

        MyModule.RestoNumber = txtRestoNumber.Text
        MyModule.RestoName = txtRestoName.Text
        MyModule.PosVersion = txtPosVersion.Text
        ' The date is sent as yyyy-MM-dd text, so 13 December 2026 becomes "2026-12-13".
        MyModule.MyDate = Format(dtpMyDate.Value, "yyyy-MM-dd")
        MyModule.RestoClosed = chkRestoClosed.Checked
        MyModule.EarlyClose = chkEarlyClose.Checked
        MyModule.DateAdvanced = chkDateAdvanced.Checked
        ' Each amount box goes through MakeZeroIfNull, so empty or non-numeric text such as "not a
        ' number" is sent as 0 instead of failing the send.
        MyModule.Open = MakeZeroIfNull(txtOpen.Text)
        MyModule.Close = MakeZeroIfNull(txtClose.Text)
        MyModule.Deposit = MakeZeroIfNull(txtDeposit.Text)
        MyModule.HourlySales = MakeZeroIfNull(txtHourlySales.Text)
        MyModule.ProductMix = MakeZeroIfNull(txtProductMix.Text)
        MyModule.Labour = MakeZeroIfNull(txtLabour.Text)
        MyModule.RunningVersion = ThisVersion.a_Major & "." & ThisVersion.b_Minor & "." & ThisVersion.c_Build & "." & ThisVersion.d_Revision
        ' No file of the program finds the latest update folder, so both are sent empty.
        MyModule.LatestUpdateFolder = ""
        MyModule.LatestUpdateFolderTime = ""

        ' The restaurant's ID is looked up before the restaurant row is written, and it is kept on
        ' the module for the steps that follow.
        MyModule.tblResto_ID = RestoID(oSQL, MyModule)
        ' The three sends run in order and stop at the first one that fails, so the label names
        ' that step and no later step is tried.
        If Not RestoNumberToSQL(oSQL, MyModule) Then
            lblStatus.Text = "Restaurant not sent, see Log.txt"
        ElseIf Not DailySalesToSQL(oSQL, MyModule) Then
            lblStatus.Text = "Daily sales not sent, see Log.txt"
        ElseIf Not CheckMyDailySalesFiles(oSQL, MyModule) Then
            lblStatus.Text = "Daily files not sent, see Log.txt"
        Else
            lblStatus.Text = "Daily report sent"
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' The controls are copied into the globals first, because SaveProgramSettings takes no
        ' arguments and, as the settings tests show, writes the globals.
        gbWebService = chkWebService.Checked
        gsWebServicePath = txtWebServicePath.Text
        lblStatus.Text = If(SaveProgramSettings(), "Settings saved", "Settings not saved, see Log.txt")
    End Sub

    Private Sub btnTask_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTask.Click
        ' The user and password go straight from the text boxes to CreateScheduledTask, and the
        ' window keeps neither.
        lblStatus.Text = If(CreateScheduledTask(txtUser.Text, txtPassword.Text), "Scheduled task created", "Scheduled task not created, see Log.txt")
    End Sub

    Private Sub btnShortcut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShortcut.Click
        lblStatus.Text = If(CreateDesktopShortcut(), "Desktop shortcut created", "Desktop shortcut not created, see Log.txt")
    End Sub

End Class
