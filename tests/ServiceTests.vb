''' <summary>
''' Reading the database through the web service stand-in, and the version check, against the
''' services that services.sh brings up.
''' </summary>
Public Class ServiceTests

    ''' <summary>
    ''' Each test starts from the saved settings and empty tables, so tblVersion has no row until a
    ''' test inserts one.
    ''' </summary>
    Public Sub New()
        LoadProgramSettings()
        EmptyTables()
    End Sub

    <Fact>
    Public Sub RESTRead_GivesTheColumnsAndEveryRowOrNone()
        ' RESTRead takes SQL text and returns a DataTable. The two rows from the UNION must come
        ' back with both column names in order.
        Dim dt As DataTable = RESTRead("SELECT 1 AS Number, 'first' AS Name UNION ALL SELECT 2, 'second'")
        Assert.Equal("Name", dt.Columns(1).ColumnName)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("second", dt.Rows(1)("Name"))

        ' An empty result must still carry its column, with zero rows.
        dt = RESTRead("SELECT ID FROM tblVersion")
        Assert.Equal("ID", dt.Columns(0).ColumnName)
        Assert.Equal(0, dt.Rows.Count)
    End Sub

    ''' <summary>
    ''' The program runs as version 1.0.0.0.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub CheckNewVersion_FindsOnlyANewerVersion(ByVal bWebService As Boolean)
        ' The global mode decides whether CheckNewVersion reads through the connection or through
        ' the web service. In web-service mode the connection is left closed.
        gbWebService = bWebService
        Dim oSQL As New MySql.Data.MySqlClient.MySqlConnection
        Using oSQL
            If Not bWebService Then Assert.True(ConnectToMySQL(oSQL))
            ' Major, minor, build and revision of the database's version, then 1 when it is newer.
            For Each iVersion() As Integer In {New Integer() {1, 0, 0, 1, 1}, New Integer() {1, 1, 0, 0, 1}, New Integer() {1, 0, 0, 0, 0}, New Integer() {0, 9, 9, 9, 0}}
                ' The table is emptied before each insert, so CheckNewVersion sees exactly one
                ' version row.
                Query("TRUNCATE tblVersion; INSERT INTO tblVersion (LatestMajor, LatestMinor, LatestBuild, LatestRevision, LatestExeLocation) " &
                      "VALUES (@p0, @p1, @p2, @p3, @p4)", iVersion(0), iVersion(1), iVersion(2), iVersion(3), "http://127.0.0.1/update.exe")
                Dim MyVersion As New Version_Struc

                Assert.Equal(iVersion(4) = 1, CheckNewVersion(oSQL, MyVersion))
                ' The exe location is filled in whether or not the version is newer.
                Assert.Equal("http://127.0.0.1/update.exe", MyVersion.LatestExeLocation)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Answers one request on 127.0.0.1:8766 with sBody, and keeps the request's method.
    ''' </summary>
    Private Function Serve(ByVal sBody As String) As Net.HttpListener
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://127.0.0.1:8766/")
        listener.Start()
        ' The callback answers only the first request. The listener is returned at once, and the
        ' caller's Using disposes it, which stops it.
        listener.BeginGetContext(Sub(ar)
                                     Dim context As Net.HttpListenerContext = listener.EndGetContext(ar)
                                     ' Set on the listener's thread and read by the test after the
                                     ' request has returned.
                                     msMethod = context.Request.HttpMethod
                                     Dim body() As Byte = Text.Encoding.UTF8.GetBytes(sBody)
                                     context.Response.OutputStream.Write(body, 0, body.Length)
                                     context.Response.Close()
                                 End Sub, Nothing)
        Return listener
    End Function
    Private msMethod As String

    <Fact>
    Public Sub RESTGetToDataTable_ReadsTheJsonArrayAtTheCallersAddress()
        Using Serve("[{""ID"":""7"",""Name"":""Harbour""},{""ID"":""8"",""Name"":""Quay""}]")
            Dim dt As DataTable = RESTGetToDataTable("http://127.0.0.1:8766/resto")

            Assert.Equal(2, dt.Rows.Count)
            Assert.Equal("8", dt.Rows(1)("ID"))
            Assert.Equal("Quay", dt.Rows(1)("Name"))
        End Using
    End Sub

    <Fact>
    Public Sub RESTRequest_GetSendsNoBodyAndGivesTheReply()
        Using Serve("{""ID"":""7""}")
            ' A GET is sent even though a body is passed, and the reply text comes back unchanged.
            Assert.Equal("{""ID"":""7""}", RESTRequest(New Uri("http://127.0.0.1:8766/resto"), Text.Encoding.UTF8.GetBytes("{}"), Method_enum.GET_en))
            Assert.Equal("GET", msMethod)
        End Using
    End Sub

    ''' <summary>
    ''' ca-cert.pem beside the tests is swapped for another self-signed certificate, which did not
    ''' sign the server's.
    ''' </summary>
    <Fact>
    Public Sub ConnectToMySQL_RefusesAServerThatTheCaFileDidNotSign()
        Dim sCaFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ca-cert.pem")
        Dim bCa() As Byte = File.ReadAllBytes(sCaFile)
        Dim db As MySql.Data.MySqlClient.MySqlConnection = Nothing
        Try
            ' openssl overwrites the CA file with a fresh self-signed certificate. The key goes to
            ' /dev/null, since only the certificate is needed.
            Process.Start("openssl", "req -x509 -newkey rsa:2048 -nodes -subj /CN=127.0.0.1 -keyout /dev/null -out " & sCaFile).WaitForExit()
            ' Pooled connections were opened under the old CA, so the pools are cleared to force a
            ' new handshake.
            MySql.Data.MySqlClient.MySqlConnection.ClearAllPools()

            Assert.False(ConnectToMySQL(db))
        Finally
            db?.Close()
            ' The original CA bytes are written back in Finally, so later tests can connect even
            ' if the assert fails.
            File.WriteAllBytes(sCaFile, bCa)
        End Try
    End Sub

End Class
