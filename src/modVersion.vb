Imports MySql.Data.MySqlClient
Module modVersion

    Private msModuleName As String = "modVersion"
    ''' <summary>
    ''' The running application's version, filled by ReadMyVersion; LatestExeLocation is not set
    ''' there.
    ''' </summary>
    Public ThisVersion As Version_Struc = New Version_Struc

    ''' <summary>
    ''' Four version parts plus a download location, used both for the running version and for the
    ''' latest version read from tblVersion.
    ''' </summary>
    Structure Version_Struc
        Dim a_Major As Integer
        Dim b_Minor As Integer
        Dim c_Build As Integer
        Dim d_Revision As Integer
        Dim LatestExeLocation As String
    End Structure

    ''' <summary>
    ''' Pauses for the given number of seconds while pumping Windows messages so the form keeps
    ''' repainting; the loop polls the stopwatch continuously rather than sleeping.
    ''' </summary>
    Private Sub Wait(ByVal WaitInSeconds As Integer)
        Dim oStopWatch = New Stopwatch()
        oStopWatch.Start()
        Do While oStopWatch.ElapsedMilliseconds < (WaitInSeconds * 1000)
            Application.DoEvents()
        Loop
        oStopWatch.Stop()
    End Sub

    Public Sub ReadMyVersion()
        Try
            ThisVersion.a_Major = My.Application.Info.Version.Major
            ThisVersion.b_Minor = My.Application.Info.Version.Minor
            ThisVersion.c_Build = My.Application.Info.Version.Build
            ThisVersion.d_Revision = My.Application.Info.Version.Revision
        Catch ex As Exception
            Debug.Print(ex.Message)
            WriteToLog(msModuleName, "ReadMyVersion", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Loads tblVersion, copies its latest version and executable location into MyVersionStruc, and
    ''' returns True when that version is higher than the running assembly's. Parts are compared in
    ''' the order major, minor, build, revision, and a later part decides only when all earlier ones
    ''' are equal: with equal majors, a latest minor of 3 beats a running minor of 2 whatever the
    ''' build and revision. An empty table or any error returns False.
    ''' </summary>
    Public Function CheckNewVersion(ByRef oSQL As MySqlConnection, ByRef MyVersionStruc As Version_Struc) As Boolean
        Dim bNewVersion As Boolean = False
        Dim oCmd As MySqlCommand = New MySqlCommand
        Dim DT As DataTable = New DataTable
        Dim oReader As MySqlDataReader

        Try

            ' The web path sends the query through RESTRead and never touches oSQL, so oSQL needs
            ' to be open only for the direct path.
            If gbWebService Then 'READ THROUGH WEB SERVICE
                DT = RESTRead("Select * FROM tblVersion")
            Else 'READ DIRECT TO SERVER
                oCmd = New MySqlCommand("Select * FROM tblVersion", oSQL)
                oReader = oCmd.ExecuteReader
                DT.Load(oReader)
            End If

            'THIS TABLE CAN ONLY HAVE ONE ENTRY IN IT LIKE tblSettings 

            If DT.Rows.Count > 0 Then
                ' Each row overwrites the fields, so with several rows the last one wins.
                ' MakeZeroIfNull turns NULL or non-numeric parts into 0, and a missing column
                ' throws into the catch.
                For i As Integer = 0 To DT.Rows.Count - 1
                    MyVersionStruc.a_Major = CInt(MakeZeroIfNull(DT.Rows(i).Item("LatestMajor")))
                    MyVersionStruc.b_Minor = CInt(MakeZeroIfNull(DT.Rows(i).Item("LatestMinor")))
                    MyVersionStruc.c_Build = CInt(MakeZeroIfNull(DT.Rows(i).Item("LatestBuild")))
                    MyVersionStruc.d_Revision = CInt(MakeZeroIfNull(DT.Rows(i).Item("LatestRevision")))
                    MyVersionStruc.LatestExeLocation = DT.Rows(i).Item("LatestExeLocation").ToString
                Next

                If MyVersionStruc.a_Major > My.Application.Info.Version.Major Then
                    bNewVersion = True
                Else
                    If MyVersionStruc.a_Major >= My.Application.Info.Version.Major Then
                        If MyVersionStruc.b_Minor > My.Application.Info.Version.Minor Then
                            bNewVersion = True
                        Else
                            If MyVersionStruc.b_Minor >= My.Application.Info.Version.Minor Then
                                If MyVersionStruc.c_Build > My.Application.Info.Version.Build Then
                                    bNewVersion = True
                                Else
                                    If MyVersionStruc.c_Build >= My.Application.Info.Version.Build Then
                                        If MyVersionStruc.d_Revision > My.Application.Info.Version.Revision Then
                                            bNewVersion = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToLog(msModuleName, "CheckNewVersion", ex.Message, Erl)
        Finally
            ' A reader exists only on the direct path; closing it frees the connection for its
            ' next command.
            If oReader Is Nothing Then

            Else
                oReader.Close()
                oReader = Nothing
            End If
            oCmd = Nothing
        End Try
        DT = Nothing
        Return bNewVersion
    End Function

    ''' <summary>
    ''' Downloads the executable at LatestExeLocation into the temp folder, checks the version again
    ''' to set the status label, then starts the downloaded file and ends this application. DoEvents
    ''' after each label change lets the status strip repaint during the blocking calls. If the
    ''' download or start fails, the error text is shown in the label and the application keeps
    ''' running.
    ''' </summary>
    Public Sub DownloadAndRunUpdate(ByRef oSQL As MySqlConnection, ByRef MyVersionStruc As Version_Struc, ByRef MyLabel As ToolStripStatusLabel)

        Dim FILE_NAME As String
        Dim sLabel As String

        Try
            Dim MyWebClient As New System.Net.WebClient
            FILE_NAME = My.Computer.FileSystem.SpecialDirectories.Temp + "\DailySalesUpdate.exe"
            sLabel = MyLabel.Text

            MyLabel.Text = "New version found, downloading..."
            My.Application.DoEvents()
            ' DownloadFile blocks until the whole file is written and replaces a file of that name
            ' left by an earlier run.
            MyWebClient.DownloadFile(MyVersionStruc.LatestExeLocation, FILE_NAME)

            MyLabel.Text = "Connecting to SQL Server"
            If oSQL.State = ConnectionState.Open Then
                MyLabel.Text = "Checking for new version"
                My.Application.DoEvents()
                ' MyVersionStruc is passed on ByRef, so this refreshes it from tblVersion; only
                ' the no-update case changes the label.
                If CheckNewVersion(oSQL, MyVersionStruc) Then

                Else
                    MyLabel.Text = "No new updates"
                    My.Application.DoEvents()
                End If
            End If
            Wait(1)

            Dim info As New System.IO.FileInfo(FILE_NAME)
            If info.Exists Then
                ' The End statement below stops this process right after the update is launched.
                System.Diagnostics.Process.Start(info.FullName)
                End
            End If

        Catch ex As Exception
            WriteToLog(msModuleName, "DownloadAndRunUpdate", ex.Message, Erl)
            MyLabel.Text = ex.Message
            My.Application.DoEvents()
        Finally

        End Try


    End Sub


End Module
