Imports MySql.Data.MySqlClient

''' <summary>
''' Test helpers: SQL on the test database over the program's own ConnectToMySQL, and the main
''' window started the way the program starts it, in the mode under test.
''' </summary>
Friend Module TestDatabase

    ''' <summary>
    ''' Runs sSQL with the values as its parameters @p0, @p1 and so on.
    ''' </summary>
    Friend Function Query(ByVal sSQL As String, ByVal ParamArray Values() As Object) As DataTable
        Dim db As MySqlConnection = Nothing
        Assert.True(ConnectToMySQL(db))
        Using db
            Dim cmd As New MySqlCommand(sSQL, db)
            For i As Integer = 0 To Values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Dim dt As New DataTable
            dt.Load(cmd.ExecuteReader())
            Return dt
        End Using
    End Function

    Friend Sub EmptyTables()
        Query("TRUNCATE tblresto; TRUNCATE tblrestosales; TRUNCATE tblfiles; TRUNCATE tblVersion;")
    End Sub

    ''' <summary>
    ''' Saves the mode to settings.ini and shows the main window, whose Load reads it back.
    ''' </summary>
    Friend Function ShowMainForm(ByVal bWebService As Boolean) As frmMain
        gbWebService = bWebService
        Assert.True(SaveProgramSettings())
        Dim form As New frmMain
        form.Show()
        System.Windows.Forms.Application.DoEvents()
        Return form
    End Function

    Friend Function LogText() As String
        Dim sLog As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log.txt")
        Return If(File.Exists(sLog), File.ReadAllText(sLog), "")
    End Function

End Module
