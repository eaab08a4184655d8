''' <summary>
''' Runs each test against the program's own settings.ini beside the exe, and puts back the file
''' that was there before.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Private ReadOnly msIniPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.ini")
    Private ReadOnly msSaved As String

    Public Sub New()
        ' msSaved stays Nothing when there was no file, which tells Dispose to delete the file
        ' instead of writing one back.
        If File.Exists(msIniPath) Then msSaved = File.ReadAllText(msIniPath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If msSaved Is Nothing Then File.Delete(msIniPath) Else File.WriteAllText(msIniPath, msSaved)
        ' Reloading puts the globals back in step with the restored file.
        LoadProgramSettings()
    End Sub

    <Fact>
    Public Sub SavedSettingsLoadBackAndOtherKeysStay()
        ' A second section holds an invalid gbWebService. Saving must keep it, and loading must
        ' ignore it, since the load here succeeds.
        File.WriteAllText(msIniPath, "[Settings]" & vbLf & "gsMySQLDatabasePath=db.test" & vbLf & "[Other]" & vbLf & "gbWebService=Maybe" & vbLf)
        gbWebService = False
        gsWebServicePath = "http://127.0.0.1:1/rest/"
        Assert.True(SaveProgramSettings())
        gbWebService = True
        gsWebServicePath = ""

        Assert.True(LoadProgramSettings())

        Assert.False(gbWebService)
        Assert.Equal("http://127.0.0.1:1/rest/", gsWebServicePath)
        Assert.Equal("db.test", gsMySQLDatabasePath)
        Assert.Contains("gbWebService=Maybe", File.ReadAllText(msIniPath))
    End Sub

    <Fact>
    Public Sub HandWrittenFileIsReadAndMissingKeysKeepTheirDefaults()
        ' Section and key names are matched regardless of case and surrounding spaces, with CRLF
        ' line endings.
        File.WriteAllText(msIniPath, "[settings]" & vbCrLf & "  GBWEBSERVICE = false " & vbCrLf & "gsMySQLDatabaseUser=dailysales" & vbCrLf)

        Assert.True(LoadProgramSettings())

        Assert.False(gbWebService)
        Assert.Equal("dailysales", gsMySQLDatabaseUser)
        ' Keys missing from the file keep the values the globals already held, and the asserts
        ' expect the built-in defaults.
        Assert.Equal("sales-db.example", gsMySQLDatabasePath)
        Assert.Equal("http://sugarcrm.vendor.example/dailysales/rest/", gsWebServicePath)
    End Sub

    <Fact>
    Public Sub WebServiceSettingThatIsNotABooleanIsLoggedAndFails()
        Dim sLog As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log.txt")
        File.Delete(sLog)
        File.WriteAllText(msIniPath, "[Settings]" & vbLf & "gbWebService=Maybe" & vbLf)

        ' A value that is not a Boolean makes the load fail and writes a log entry naming the
        ' routine.
        Assert.False(LoadProgramSettings())

        Assert.Contains("Routine: LoadProgramSettings", File.ReadAllText(sLog))
    End Sub

End Class
