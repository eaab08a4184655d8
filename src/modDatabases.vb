' Connects to a MySQL database, or to a file database through Jet OLE DB, and keeps three MySQL
' tables in step with a DailySales_Struc. tblresto holds one row per site and terminal,
' tblrestosales holds one day's figures, and tblfiles holds the day's four source-file
' descriptions. Each writer either runs parameterised MySQL commands or, when gbWebService is set,
' passes a NameValueCollection to RESTInsert/RESTUpdate; lookups likewise go through RESTRead or a
' direct reader. Row ids travel between calls in the struct: a zero tblResto_ID or tblFiles_ID
' selects insert, while the sales row is found by SalesExists. After a direct insert, the new id
' is read back with @@Identity on the same command.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports DailySalesReport.modProgram

Module modDatabases
    ''' <summary>
    ''' Passed to WriteToLog so each log entry names the module the error came from.
    ''' </summary>
    Dim ModuleNameForErrorReporting As String = "modDatabases"

    ''' <summary>
    ''' Read only by ConnectToMySQL when it builds its connection string; being Public, they can be
    ''' changed before connecting.
    ''' </summary>
    Public gsMySQLDatabasePath As String = "sales-db.example"
    Public gsMySQLDatabaseName As String = "dailysales"
    Public gsMySQLDatabaseUser As String = "root"
    Public gsMySQLDatabasePassword As String = "YOUR_DB_PASSWORD"

    ''' <summary>
    ''' Builds the connection string from the gsMySQL fields and opens db, creating the connection
    ''' first when the caller passes Nothing; because db is ByRef, the caller receives that new
    ''' object. Returns True only if Open succeeds. A failure is only printed to the debug output,
    ''' not logged, and may leave db created but closed.
    ''' </summary>
    Public Function ConnectToMySQL(ByRef db As MySqlConnection) As Boolean
        Dim bFuncAns As Boolean = False
        Dim sGetMySQLConn As String

        Try
            ' OldGuids and Convert Zero Datetime are Connector/NET options: the first maps
            ' BINARY(16) columns to Guid, the second reads zero dates as DateTime.MinValue instead
            ' of throwing. The string must end with ";" because the SSL part is appended below
            ' with no separator.
            sGetMySQLConn = "Server=" + gsMySQLDatabasePath + ";oldguids=true" +
                ";Uid=" + gsMySQLDatabaseUser +
                ";Pwd=" + gsMySQLDatabasePassword +
                ";Database=" + gsMySQLDatabaseName +
                ";Convert Zero Datetime=True;"

            ' The CA file is looked for next to the executable. SSL Mode=VerifyCA makes Open fail
            ' when the server does not offer TLS or its certificate is not signed by that CA, and
            ' this function then returns False.
            sGetMySQLConn = sGetMySQLConn & "SslCa=" + DoubleBackSlashMyPath(My.Application.Info.DirectoryPath & "\ca-cert.pem") + ";SSL Mode=VerifyCA;"

            If db Is Nothing Then
                db = New MySqlConnection
            End If

            db.ConnectionString = sGetMySQLConn
            db.Open()

            bFuncAns = True

        Catch ex As Exception
            Debug.Print(ex.Message)
            bFuncAns = False
        End Try
        Return bFuncAns
    End Function

    ''' <summary>
    ''' Configures and opens an existing OleDbConnection on a file through the Jet 4.0 provider; db
    ''' is not created here. A missing file returns False with no log entry, while an error on Open
    ''' is logged with the connection string and also returns False.
    ''' </summary>
    Public Function ConnectToDatabase(ByRef db As OleDbConnection, ByVal sPath As String) As Boolean
        Dim bFuncAns As Boolean = False
        Dim info As IO.FileInfo
        Dim sConnectionString As String

        Try
            info = New IO.FileInfo(sPath)

            ' FileInfo.Exists is also False for a directory path, so that case quietly returns
            ' False too.
            If info.Exists Then
                sConnectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;Data Source=" & sPath
                db.ConnectionString = sConnectionString
                db.Open()

                bFuncAns = True
            End If
        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "ConnectToDatabase", ex.Message & vbCrLf & "Connection String: " & db.ConnectionString, Erl())
        End Try
        Return bFuncAns
    End Function

    Public Function GetIdFromCommand(ByRef MyCommand As Object) As Long
        ' Kept as a String and converted to Long on return; the initial 0 becomes the text "0", so
        ' an exception yields 0.
        Dim sGetSQLID As String = 0
        Dim sSQL As String

        Try
            sSQL = "Select @@Identity"
            MyCommand.CommandText = sSQL
            sGetSQLID = MakeZeroIfNull(MyCommand.ExecuteScalar(), Nothing)
        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "GetIdFromCommand", ex.Message, Erl())
        End Try
        Return sGetSQLID
    End Function

    ''' <summary>
    ''' Fills MyDataTable from the caller's SQL or, when sSQL is empty, from a SELECT * over
    ''' sTableName; for example "tblfiles" gives " SELECT *  FROM tblfiles ". Fill adds rows to what
    ''' the table already holds, so pass a created table and clear it if old rows are unwanted.
    ''' Errors go only to the debug output and return False.
    ''' </summary>
    Public Function SelectToDataTableFromDB(ByRef db As OleDbConnection, ByRef MyDataTable As DataTable,
                                        ByVal sTableName As String, Optional ByVal sSQL As String = "") As Boolean
        Dim bFuncAns As Boolean = False
        Dim MyDataSet As New DataSet
        Dim oAdapter As OleDbDataAdapter
        Dim sSQLString As String

        Try
            sSQLString = ""

            If sSQL = "" Then
                sSQLString = sSQLString + " SELECT * "
                sSQLString = sSQLString + " FROM " + sTableName + " "

                sSQL = sSQLString
            End If

            ' A DataAdapter opens a closed connection for the Fill and closes it again, so db need
            ' not be open beforehand.
            oAdapter = New OleDbDataAdapter(sSQL, db)
            oAdapter.Fill(MyDataTable)

            bFuncAns = True

        Catch ex As Exception
            Debug.Print(ex.Message)
            Return False
        Finally
            oAdapter = Nothing
        End Try
        Return bFuncAns
    End Function

    ''' <summary>
    ''' Finds this terminal's tblresto id by RestoNumber plus a prefix match on ComputerName, using
    ''' RESTRead or a direct reader. Returns the first matching ID, or 0 when nothing matches or the
    ''' lookup throws.
    ''' </summary>
    Public Function RestoID(ByRef oSQL As MySqlConnection, ByRef MyModule As DailySales_Struc) As Long
        Dim cmdResto As New MySqlCommand
        Dim MyReader As MySqlDataReader
        Dim MyTable As New DataTable
        Dim lGetId As Long = 0
        Dim sComputerName As String
        Dim sSQLString As String
        Dim iTableRow As Integer

        Try
2:          sComputerName = My.User.Name.ToString.Substring(0, InStr(My.User.Name.ToString, "\")).ToUpper & My.Computer.Name.ToString.ToUpper

            ' The name is the user's domain part up to and including its backslash, upper-cased,
            ' followed by the machine name. For user "SHOP\clerk" on "POS01" it is "SHOP\POS01";
            ' the cut keeps only the text before the last backslash, "SHOP", so the LIKE matches
            ' any ComputerName starting with "SHOP".
            If sComputerName.Contains("\") Then
                sComputerName = sComputerName.Substring(0, InStrRev(sComputerName, "\") - 1)
            Else
3:              If sComputerName.Length < 8 Then
                    ' With no backslash in the user name, InStr returns 0 and Substring(0, 0) is
                    ' empty, so only the machine name remains. Names of 8 or more characters are
                    ' cut to 8; for example "REGISTER01" becomes "REGISTER" and the query matches
                    ' "REGISTER%".
                    sComputerName = sComputerName
                Else
4:                  sComputerName = sComputerName.Substring(0, 8)
                End If
            End If

5:          sSQLString = ""
            sSQLString = sSQLString + " SELECT `ID` FROM `dailysales`.`tblresto` "
            ' Values are escaped with MySqlHelper.EscapeString, and the & "" turns a Nothing field
            ' into an empty string before escaping.
            sSQLString = sSQLString + " WHERE (`RestoNumber` = '" & MySqlHelper.EscapeString(MyModule.RestoNumber & "") & "') "
7:          sSQLString = sSQLString + " AND (`ComputerName` Like '" & MySqlHelper.EscapeString(sComputerName & "") & "%'); "

10:         If gbWebService Then
                ' In web-service mode no reader is opened, so MyReader stays Nothing and the
                ' Finally block skips closing it.
                MyTable = RESTRead(sSQLString)
            Else
20:             cmdResto = New MySqlCommand(sSQLString, oSQL)
                MyReader = cmdResto.ExecuteReader
                MyTable.Load(MyReader)
            End If

25:         If MyTable.Rows.Count > 0 Then
                ' The GoTo leaves after the first row, so only the first match is used even when
                ' several rows share the prefix.
                For iTableRow = 0 To MyTable.Rows.Count - 1
                    lGetId = MakeZeroIfNull(MyTable.Rows(iTableRow).Item("ID").ToString, Nothing)
30:                 GoTo FoundExit
                Next
            End If
FoundExit:

        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "RestoID", ex.Message, Erl())
        Finally
            ' Runs on success and on error alike, closing the reader before the command is
            ' disposed.
            If MyReader Is Nothing Then
            Else
                MyReader.Close()
                MyReader = Nothing
            End If
            cmdResto.Dispose()
            cmdResto = Nothing
        End Try
        Return lGetId
    End Function

    ''' <summary>
    ''' Same lookup pattern as RestoID for tblfiles, keyed by the resto row id and MyDate; returns
    ''' the first ID found, or 0.
    ''' </summary>
    Public Function FilesID(ByRef oSQL As MySqlConnection, ByRef MyModule As DailySales_Struc) As Long
        Dim cmdFiles As New MySqlCommand
        Dim MyReader As MySqlDataReader
        Dim MyTable As New DataTable
        Dim lGetId As Long = 0
        Dim sSQLString As String
        Dim iTableRow As Integer

        Try
            sSQLString = ""
            sSQLString = sSQLString + " SELECT `ID` FROM `dailysales`.`tblfiles` "
            ' tblResto_ID is numeric, so it is concatenated as a bare number without quotes or
            ' escaping.
            sSQLString = sSQLString + " WHERE (`tblresto_id` = " & MyModule.tblResto_ID & ") "
            sSQLString = sSQLString + " AND (`MyDate` = '" & MySqlHelper.EscapeString(MyModule.MyDate & "") & "'); "

            If gbWebService Then
                MyTable = RESTRead(sSQLString)
            Else
                cmdFiles = New MySqlCommand(sSQLString, oSQL)
                MyReader = cmdFiles.ExecuteReader
                MyTable.Load(MyReader)
            End If

            If MyTable.Rows.Count > 0 Then
                For iTableRow = 0 To MyTable.Rows.Count - 1
                    lGetId = MakeZeroIfNull(MyTable.Rows(iTableRow).Item("ID").ToString, Nothing)
                    GoTo FoundExit
                Next
            End If
FoundExit:

        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "FilesID", ex.Message, Erl())
        Finally
            If MyReader Is Nothing Then
            Else
                MyReader.Close()
                MyReader = Nothing
            End If
            cmdFiles.Dispose()
            cmdFiles = Nothing
        End Try
        Return lGetId
    End Function

    ''' <summary>
    ''' Reports whether a tblrestosales row exists for this resto id and MyDate, and stores that
    ''' row's ID in MyModule.tblRestoSales_ID as a side effect. DailySalesToSQL uses that id in its
    ''' UPDATE.
    ''' </summary>
    Public Function SalesExists(ByRef oSQL As MySqlConnection, ByRef MyModule As DailySales_Struc) As Boolean
        Dim cmdSales As New MySqlCommand
        Dim MyReader As MySqlDataReader
        Dim MyTable As New DataTable
        Dim bRestoExists As Boolean = False
        Dim sSQLString As String
        Dim iTableRow As Integer

        ' Reset first so that a missing row or a failed query leaves 0 rather than the id of an
        ' earlier day; a thrown error also makes the result False.
        MyModule.tblRestoSales_ID = 0

        Try
            sSQLString = ""
            sSQLString = sSQLString + "SELECT `ID` FROM `dailysales`.`tblrestosales` WHERE (`tblResto_ID` = " & MyModule.tblResto_ID & " AND `MyDate` = '" & MySqlHelper.EscapeString(MyModule.MyDate & "") & "'); "

10:         If gbWebService Then
20:             MyTable = RESTRead(sSQLString)
            Else
30:             cmdSales = New MySqlCommand(sSQLString, oSQL)
                MyReader = cmdSales.ExecuteReader

40:             MyTable.Load(MyReader)
            End If
50:         If MyTable.Rows.Count > 0 Then
                For iTableRow = 0 To MyTable.Rows.Count - 1
60:                 MyModule.tblRestoSales_ID = MakeZeroIfNull(MyTable.Rows(iTableRow).Item("ID").ToString, Nothing)
                    bRestoExists = True
                    GoTo FoundExit
                Next
            End If
FoundExit:

        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "SalesExists", ex.Message, Erl())
        Finally
            If MyReader Is Nothing Then
            Else
                MyReader.Close()
                MyReader = Nothing
            End If
            cmdSales.Dispose()
            cmdSales = Nothing
        End Try
        Return bRestoExists
    End Function

    ''' <summary>
    ''' Sends the resto row to the REST service. When tblResto_ID is 0 it inserts and stores the
    ''' returned id in the struct; otherwise it updates that id. Returns the id when the update
    ''' answers 1, -1 when it does not or an error occurs, and on insert whatever MakeZeroIfNull
    ''' gave, which can be 0.
    ''' </summary>
    Public Function WebWriteRestoNumberToSQL(ByVal sTableName As String, ByRef MyModule As DailySales_Struc) As Long
        Dim lGetId As Long = -1
        Dim MyFields As Specialized.NameValueCollection

        Try
            MyFields = New Specialized.NameValueCollection

            ' Unlike RestoID, this keeps the user name's backslash and adds another, so
            ' "SHOP\clerk" on "pos01" gives "SHOP\\POS01"; the result is also written back into
            ' MyModule.ComputerName.
            MyModule.ComputerName = My.User.Name.ToString.Substring(0, InStr(My.User.Name.ToString, "\")).ToUpper & "\" & My.Computer.Name.ToString.ToUpper
            MyFields.Add("ComputerName", MyModule.ComputerName)
            MyFields.Add("LastUpdateFolder", MyModule.LatestUpdateFolder)
            MyFields.Add("LastUpdateFolderTime", MyModule.LatestUpdateFolderTime)
            ' Local time formatted as MySQL DATETIME text.
            MyFields.Add("LastWrite", Format(Now, "yyyy-MM-dd HH:mm:ss"))
            MyFields.Add("RestoNumber", MyModule.RestoNumber)
            MyFields.Add("RestoName", MyModule.RestoName)
            MyFields.Add("RunningVersion", MyModule.RunningVersion)

            If MyModule.tblResto_ID = 0 Then
                MyModule.tblResto_ID = MakeZeroIfNull(RESTInsert("tblresto", MyFields), Nothing)
                lGetId = MyModule.tblResto_ID
            Else
                If MakeZeroIfNull(RESTUpdate("tblresto", MyModule.tblResto_ID, MyFields), Nothing) = 1 Then
                    lGetId = MyModule.tblResto_ID
                End If
            End If
        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "WebRestoNumberToSQL", ex.Message, Erl())
        End Try
        Return lGetId
    End Function

    ''' <summary>
    ''' Writes the resto row through WebWriteRestoNumberToSQL or with a parameterised INSERT or
    ''' UPDATE. Returns True when a positive tblResto_ID results; after a direct insert, that id is
    ''' read back with GetIdFromCommand on the same command.
    ''' </summary>
    Public Function RestoNumberToSQL(ByRef oSQL As MySqlConnection, ByRef MyModule As DailySales_Struc) As Boolean
        Dim lResults As Long
        Dim sSQL As String
        Dim cmdResto As New MySqlCommand
        Dim bFuncAns As Boolean = False
        Dim bInsertOrUpdate As Boolean

        Try
            If gbWebService Then
                lResults = WebWriteRestoNumberToSQL("tblresto", MyModule)
                ' The web writer returns -1 or 0 on failure, so only a positive id counts as
                ' success.
                If lResults > 0 Then
                    bFuncAns = True
                End If
            Else
                cmdResto.Connection = oSQL
                sSQL = ""

                ' True means insert: a zero id means no row is known yet for this terminal.
                bInsertOrUpdate = (MyModule.tblResto_ID = 0)
100:            If bInsertOrUpdate Then
                    sSQL = sSQL + " INSERT INTO tblresto "
                    sSQL = sSQL + " (ComputerName, LastUpdateFolder, LastUpdateFolderTime, LastWrite, RestoName, RestoNumber, RunningVersion)  "
                    sSQL = sSQL + " VALUES(@ComputerName, @LastUpdateFolder, @LastUpdateFolderTime, @LastWrite, @RestoName, @RestoNumber, @RunningVersion)  "
                Else
                    sSQL = sSQL + " UPDATE `tblresto` SET  "
                    sSQL = sSQL + " `ComputerName` = @ComputerName, `LastUpdateFolder` = @LastUpdateFolder, `LastUpdateFolderTime` = @LastUpdateFolderTime, `LastWrite` = @LastWrite, " &
                              "`RestoName` = @RestoName, `RestoNumber` = @RestoNumber, `RunningVersion` = @RunningVersion "
                    ' The id is a number from the struct and is concatenated into the WHERE, while
                    ' the changed columns go through parameters.
                    sSQL = sSQL + " WHERE (`id` = " & MyModule.tblResto_ID & ")"
                End If

                cmdResto.CommandText = sSQL

                Dim sErrMessage As String
200:            sErrMessage = ""

                ' The parameters are named, so the order they are added in need not match the
                ' column list. ComputerName here is the domain part with its backslash plus the
                ' machine name, neither upper-cased, e.g. "SHOP\pos01".
                cmdResto.Parameters.AddWithValue("@ComputerName", My.User.Name.ToString.Substring(0, InStr(My.User.Name.ToString, "\")) + My.Computer.Name.ToString)
                cmdResto.Parameters.AddWithValue("@LastUpdateFolder", MyModule.LatestUpdateFolder.ToString)
210:            cmdResto.Parameters.AddWithValue("@LastUpdateFolderTime", MyModule.LatestUpdateFolderTime.ToString)
                cmdResto.Parameters.AddWithValue("@LastWrite", Format(Now, "yyyy-MM-dd HH:mm:ss"))
220:            cmdResto.Parameters.AddWithValue("@RestoNumber", MyModule.RestoNumber.ToString)
                cmdResto.Parameters.AddWithValue("@RestoName", MyModule.RestoName.ToString)
240:            cmdResto.Parameters.AddWithValue("@RunningVersion", MyModule.RunningVersion.ToString)

                cmdResto.ExecuteNonQuery()

300:            If bInsertOrUpdate Then
                    ' Must follow ExecuteNonQuery directly, because GetIdFromCommand reuses this
                    ' command and replaces its text.
                    MyModule.tblResto_ID = GetIdFromCommand(cmdResto)
                End If

400:            If MyModule.tblResto_ID > 0 Then
                    ' For an update, success rests only on the id already being positive; the
                    ' affected-row count is not checked.
                    bFuncAns = True
                End If
            End If
        Catch ex As Exception
            Dim ErrString As String = ""
            ErrString = ErrString & "Error: " & ex.Message & vbCrLf
            ' MySQLCommandToText inlines the parameter values so the log shows what was sent. If
            ' GetIdFromCommand has already run, the command text it sees is "Select @@Identity".
            ErrString = ErrString & "Command: " & MySQLCommandToText(cmdResto) & vbCrLf
            WriteToLog(ModuleNameForErrorReporting, "RestoNumberToSQL", ErrString, Erl())
            bFuncAns = False
        Finally
            cmdResto.Dispose()
            cmdResto = Nothing
        End Try
        Return bFuncAns
    End Function

    ''' <summary>
    ''' REST counterpart of the direct sales write. With DoInsert True it inserts and stores the new
    ''' tblRestoSales_ID; otherwise it updates the row whose id SalesExists put in the struct.
    ''' Success is judged only by that id being positive, so an update counts as done whenever an id
    ''' is known, whatever the service answers.
    ''' </summary>
    Public Function WebWriteDailySalesToSQL(ByRef MyModule As DailySales_Struc, ByVal DoInsert As Boolean) As Boolean
        Dim MyFields As Specialized.NameValueCollection
        Dim bFuncAns As Boolean = False

        Try
            MyFields = New Specialized.NameValueCollection

            MyFields.Add("Closing", MyModule.Close)
            MyFields.Add("Deposit", MyModule.Deposit)
            MyFields.Add("HS", MyModule.HourlySales)
            MyFields.Add("Labour", MyModule.Labour)
            MyFields.Add("MyDate", MyModule.MyDate)
            MyFields.Add("Opening", MyModule.Open)
            MyFields.Add("PS", MyModule.ProductMix)
            MyFields.Add("RestoClosed", MyModule.RestoClosed)
            MyFields.Add("tblResto_ID", MyModule.tblResto_ID)

            If DoInsert Then
                MyModule.tblRestoSales_ID = MakeZeroIfNull(RESTInsert("tblrestosales", MyFields), Nothing)
            Else
                If MakeZeroIfNull(RESTUpdate("tblrestosales", MyModule.tblRestoSales_ID, MyFields), Nothing) = 1 Then
                End If
            End If
            If MyModule.tblRestoSales_ID > 0 Then
                bFuncAns = True
            End If
        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "WebWriteDailySalesToSQL", ex.Message, Erl())
        End Try
        Return bFuncAns
    End Function

    ''' <summary>
    ''' Writes one day's figures. SalesExists chooses insert or update and, when a row exists,
    ''' leaves its id in the struct for the WHERE. The lookup runs in both modes, going through
    ''' RESTRead in web mode.
    ''' </summary>
    Public Function DailySalesToSQL(ByRef oSQL As MySqlConnection, ByRef MyModule As DailySales_Struc) As Boolean
        Dim sSQL As String
        Dim cmdSales As New MySqlCommand
        Dim bFuncAns As Boolean = False
        Dim bInsertOrUpdate As Boolean

        Try
            ' A failed lookup returns False, so an error there leads to an insert attempt rather
            ' than an update.
            bInsertOrUpdate = (SalesExists(oSQL, MyModule) = False)
            If gbWebService Then
                bFuncAns = WebWriteDailySalesToSQL(MyModule, bInsertOrUpdate)
            Else
                cmdSales.Connection = oSQL
                sSQL = ""

                If bInsertOrUpdate Then
                    sSQL = sSQL + " INSERT INTO tblrestosales "
                    sSQL = sSQL + " (Closing, Deposit, HS, Labour, MyDate, Opening, PS, RestoClosed, tblResto_ID)  "
                    sSQL = sSQL + " VALUES(@Closing, @Deposit, @HS, @Labour, @MyDate, @Opening, @PS, @RestoClosed, @tblResto_ID)  "
                Else
                    sSQL = sSQL + " UPDATE `tblrestosales` SET  "
                    sSQL = sSQL + " `Closing` = @Closing, `Deposit` = @Deposit, `HS` = @HS, `Labour` = @Labour, `MyDate` = @MyDate, `Opening` = @Opening, `PS` = @PS, " &
                    "`RestoClosed` = @RestoClosed, `tblResto_ID` = @tblResto_ID "
                    sSQL = sSQL + " WHERE (`id` = " & MyModule.tblRestoSales_ID & ")"
                End If

                cmdSales.CommandText = sSQL

                cmdSales.Parameters.AddWithValue("@Closing", MyModule.Close)
                cmdSales.Parameters.AddWithValue("@Deposit", MyModule.Deposit)
                cmdSales.Parameters.AddWithValue("@HS", MyModule.HourlySales)
                cmdSales.Parameters.AddWithValue("@Labour", MyModule.Labour)
                cmdSales.Parameters.AddWithValue("@MyDate", MyModule.MyDate)
                cmdSales.Parameters.AddWithValue("@Opening", MyModule.Open)
                cmdSales.Parameters.AddWithValue("@PS", MyModule.ProductMix)
                cmdSales.Parameters.AddWithValue("@RestoClosed", MyModule.RestoClosed)
                cmdSales.Parameters.AddWithValue("@tblResto_ID", MyModule.tblResto_ID)

                cmdSales.ExecuteNonQuery()

                If bInsertOrUpdate Then
                    MyModule.tblRestoSales_ID = GetIdFromCommand(cmdSales)
                End If

                ' After an update, this is the id SalesExists found, so it is already positive.
                If MyModule.tblRestoSales_ID > 0 Then
                    bFuncAns = True
                End If
            End If
        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "DailySalesToSQL", ex.Message, Erl())
            bFuncAns = False
        Finally
            cmdSales.Dispose()
            cmdSales = Nothing
        End Try
        Return bFuncAns
    End Function

    ''' <summary>
    ''' REST write of the day's four file descriptions: cash sheet, hourly, labour and product. A
    ''' tblFiles_ID of 0 selects insert, and the returned id is stored. Returns True on a positive
    ''' id, and on update also when the service answers 1.
    ''' </summary>
    Public Function WebDailyFilesToSQL(ByRef MyModule As DailySales_Struc, ByRef MyFiles As DailyFiles_Struc) As Boolean
        Dim MyFields As Specialized.NameValueCollection
        Dim bFuncAns As Boolean = False

        Try
            MyFields = New Specialized.NameValueCollection

            ' Each CreationDate goes through DateTimeFromAnything with the same flags for all four
            ' files, so the stored dates share one form.
            MyFields.Add("CashSheetDate", DateTimeFromAnything(MyFiles.CashSheetFile.CreationDate, True, False, False, False, False))
            MyFields.Add("CashSheetFileName", MyFiles.CashSheetFile.FileName)
            MyFields.Add("CashSheetSize", MyFiles.CashSheetFile.FileSize)
            MyFields.Add("HourlyDate", DateTimeFromAnything(MyFiles.HourlySalesFile.CreationDate, True, False, False, False, False))
            MyFields.Add("HourlyFileName", MyFiles.HourlySalesFile.FileName)
            MyFields.Add("HourlySize", MyFiles.HourlySalesFile.FileSize)
            MyFields.Add("LabourDate", DateTimeFromAnything(MyFiles.LabourFile.CreationDate, True, False, False, False, False))
            MyFields.Add("LabourFileName", MyFiles.LabourFile.FileName)
            MyFields.Add("LabourSize", MyFiles.LabourFile.FileSize)
            MyFields.Add("MyDate", MyModule.MyDate)
            MyFields.Add("ProductDate", DateTimeFromAnything(MyFiles.ProductSalesFile.CreationDate, True, False, False, False, False))
            MyFields.Add("ProductFileName", MyFiles.ProductSalesFile.FileName)
            MyFields.Add("ProductSize", MyFiles.ProductSalesFile.FileSize)
            MyFields.Add("tblresto_id", MyModule.tblResto_ID)

            ' No lookup is made here, unlike for the sales row; the caller must set tblFiles_ID,
            ' for instance to a value FilesID returns, to get an update instead of another insert.
            If MyModule.tblFiles_ID = 0 Then
                MyModule.tblFiles_ID = MakeZeroIfNull(RESTInsert("tblfiles", MyFields), Nothing)
            Else
                If MakeZeroIfNull(RESTUpdate("tblfiles", MyModule.tblFiles_ID, MyFields), Nothing) = 1 Then
                    bFuncAns = True
                End If
            End If
            If MyModule.tblFiles_ID > 0 Then
                bFuncAns = True
            End If
        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "WebDailyFilesToSQL", ex.Message, Erl())
        End Try
        Return bFuncAns
    End Function

    ''' <summary>
    ''' Direct counterpart of WebDailyFilesToSQL, with the same insert-or-update rule on
    ''' tblFiles_ID; after an insert, the new id comes from GetIdFromCommand.
    ''' </summary>
    Public Function DailyFileToSQL(ByRef oSQL As MySqlConnection, ByRef MyModule As DailySales_Struc, ByRef MyFiles As DailyFiles_Struc) As Boolean
        Dim sSQL As String
        Dim cmdFiles As New MySqlCommand
        Dim bFuncAns As Boolean = False
        Dim bInsertOrUpdate As Boolean

        Try
            If gbWebService Then
                bFuncAns = WebDailyFilesToSQL(MyModule, MyFiles)
            Else
                cmdFiles.Connection = oSQL
                sSQL = ""

                bInsertOrUpdate = (MyModule.tblFiles_ID = 0)
                If bInsertOrUpdate Then
                    sSQL = sSQL + " INSERT INTO tblfiles "
                    sSQL = sSQL + " (CashSheetDate, CashSheetFileName, CashSheetSize, HourlyDate, HourlyFileName, HourlySize, LabourDate, LabourFileName, LabourSize, " &
                              "MyDate, ProductDate, ProductFileName, ProductSize, tblresto_id)  "
                    sSQL = sSQL + " VALUES(@CashSheetDate, @CashSheetFileName, @CashSheetSize, @HourlyDate, @HourlyFileName, @HourlySize, @LabourDate, @LabourFileName, @LabourSize, " &
                              "@MyDate, @ProductDate, @ProductFileName, @ProductSize, @tblresto_id)  "
                Else
                    sSQL = sSQL + " UPDATE `tblfiles` SET  "
                    sSQL = sSQL + " `CashSheetDate` = @CashSheetDate, `CashSheetFileName` = @CashSheetFileName, `CashSheetSize` = @CashSheetSize, " &
                              "`HourlyDate` = @HourlyDate, `HourlyFileName` = @HourlyFileName, `HourlySize` = @HourlySize, `LabourDate` = @LabourDate, " &
                              "`LabourFileName` = @LabourFileName, `LabourSize` = @LabourSize, `MyDate` = @MyDate, `ProductDate` = @ProductDate, " &
                              "`ProductFileName` = @ProductFileName, `ProductSize` = @ProductSize, `tblresto_id` = @tblresto_id "
                    sSQL = sSQL + " WHERE (`id` = " & MyModule.tblFiles_ID & ")"
                End If

                cmdFiles.CommandText = sSQL

                ' Same values and conversions as WebDailyFilesToSQL, so both modes store the same
                ' data.
                cmdFiles.Parameters.AddWithValue("@CashSheetDate", DateTimeFromAnything(MyFiles.CashSheetFile.CreationDate, True, False, False, False, False))
                cmdFiles.Parameters.AddWithValue("@CashSheetFileName", MyFiles.CashSheetFile.FileName)
                cmdFiles.Parameters.AddWithValue("@CashSheetSize", MyFiles.CashSheetFile.FileSize)
                cmdFiles.Parameters.AddWithValue("@HourlyDate", DateTimeFromAnything(MyFiles.HourlySalesFile.CreationDate, True, False, False, False, False))
                cmdFiles.Parameters.AddWithValue("@HourlyFileName", MyFiles.HourlySalesFile.FileName)
                cmdFiles.Parameters.AddWithValue("@HourlySize", MyFiles.HourlySalesFile.FileSize)
                cmdFiles.Parameters.AddWithValue("@LabourDate", DateTimeFromAnything(MyFiles.LabourFile.CreationDate, True, False, False, False, False))
                cmdFiles.Parameters.AddWithValue("@LabourFileName", MyFiles.LabourFile.FileName)
                cmdFiles.Parameters.AddWithValue("@LabourSize", MyFiles.LabourFile.FileSize)
                cmdFiles.Parameters.AddWithValue("@MyDate", MyModule.MyDate)
                cmdFiles.Parameters.AddWithValue("@ProductDate", DateTimeFromAnything(MyFiles.ProductSalesFile.CreationDate, True, False, False, False, False))
                cmdFiles.Parameters.AddWithValue("@ProductFileName", MyFiles.ProductSalesFile.FileName)
                cmdFiles.Parameters.AddWithValue("@ProductSize", MyFiles.ProductSalesFile.FileSize)
                cmdFiles.Parameters.AddWithValue("@tblresto_id", MyModule.tblResto_ID)

                cmdFiles.ExecuteNonQuery()

                If bInsertOrUpdate Then
                    ' Read at once after the insert, since GetIdFromCommand replaces this
                    ' command's text.
                    MyModule.tblFiles_ID = GetIdFromCommand(cmdFiles)
                End If

                If MyModule.tblFiles_ID > 0 Then
                    bFuncAns = True
                End If
            End If
        Catch ex As Exception
            WriteToLog(ModuleNameForErrorReporting, "DailySalesToSQL", ex.Message, Erl())
            bFuncAns = False
        Finally
            cmdFiles.Dispose()
            cmdFiles = Nothing
        End Try
        Return bFuncAns
    End Function

    ''' <summary>
    ''' Builds a readable copy of a command's SQL with each parameter name replaced by its value,
    ''' for error logs; the result is never executed. Values are inlined as text without escaping,
    ''' so the output need not be valid SQL.
    ''' </summary>
    Public Function MySQLCommandToText(ByVal cmd As MySqlCommand) As String
        Dim sResults As String = ""
        Dim i As Integer

        Try
            sResults = cmd.CommandText
            ' Walking backwards replaces later-added names first. In RestoNumberToSQL,
            ' @LastUpdateFolderTime is added after @LastUpdateFolder, so it is replaced first; the
            ' other order would turn it into the folder value followed by "Time". Replace changes
            ' every occurrence of the name.
            For i = cmd.Parameters.Count - 1 To 0 Step -1
                Select Case cmd.Parameters(i).MySqlDbType
                    Case MySqlDbType.VarChar
                        ' Text values are quoted, except DBNull, written as NULL, and the literal
                        ' text "NULL", left bare so it reads as an SQL NULL.
                        If IsDBNull(cmd.Parameters(i).Value) Then
                            sResults = sResults.Replace(cmd.Parameters(i).ParameterName, "NULL")
                        Else
                            If cmd.Parameters(i).Value = "NULL" Then
                                sResults = sResults.Replace(cmd.Parameters(i).ParameterName, cmd.Parameters(i).Value.ToString)
                            Else
                                sResults = sResults.Replace(cmd.Parameters(i).ParameterName, "'" & cmd.Parameters(i).Value.ToString & "'")
                            End If
                        End If
                    Case MySqlDbType.Int64
                        sResults = sResults.Replace(cmd.Parameters(i).ParameterName, CStr(cmd.Parameters(i).Value))
                    Case MySqlDbType.Bit
                        sResults = sResults.Replace(cmd.Parameters(i).ParameterName, CStr(cmd.Parameters(i).Value))
                    Case MySqlDbType.Int32
                        sResults = sResults.Replace(cmd.Parameters(i).ParameterName, CStr(cmd.Parameters(i).Value))
                    ' Dates are quoted in their ToString form, which follows the current culture
                    ' rather than MySQL's format.
                    Case MySqlDbType.DateTime
                        sResults = sResults.Replace(cmd.Parameters(i).ParameterName, "'" & cmd.Parameters(i).Value.ToString & "'")
                    ' Numbers, Bit and any other type are inserted through CStr without quotes.
                    Case Else
                        sResults = sResults.Replace(cmd.Parameters(i).ParameterName, CStr(cmd.Parameters(i).Value))
                End Select
            Next
        Catch ex As Exception
            ' On an error, the text substituted so far is still returned.
            WriteToLog(ModuleNameForErrorReporting, "MySQLCommandToText", ex.Message, Erl())
        End Try
        Return sResults
    End Function

End Module
