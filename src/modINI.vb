''' <summary>
''' Reads and writes key/value settings through the Windows private-profile API, by default against
''' settings.ini in the application folder.
''' </summary>
Module modINI

    ''' <summary>
    ''' Resolved once when the module is first used, so every ReadIni and writeIni call targets the
    ''' same file.
    ''' </summary>
    Private IniFileName As String = My.Application.Info.DirectoryPath & "\settings.ini"
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" _
Alias "GetPrivateProfileStringW" _
(ByVal lpApplicationName As String, _
ByVal lpKeyName As String, ByVal lpDefault As String, _
ByVal lpReturnedString As String, ByVal nSize As Int32, _
ByVal lpFileName As String) As Int32

    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" _
Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, _
ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32

    Public Sub writeIni(ByVal Section As String, ByVal ParamName As String, ByVal ParamVal As String)
        Dim Result As Integer
        Result = WritePrivateProfileString(Section, ParamName, ParamVal, IniFileName)
    End Sub

    Public Function ReadIni(ByVal Section As String, ByVal ParamName As String, ByVal ParamDefault As String) As String
        ' The API fills this 1024-character buffer, so longer stored values come back cut to fit.
        Dim Temp As String = Space$(1024)
        Dim Length As Long
        ' The return value is the number of characters copied, so Left$ strips the space padding;
        ' a missing key or file yields ParamDefault instead.
        Length = GetPrivateProfileString(Section, ParamName, ParamDefault, Temp, Len(Temp), IniFileName)
        ReadIni = Left$(Temp, Length)
    End Function

    Public Function ReadIniWithFileName(ByVal IniFileName As String, ByVal Section As String, ByVal ParamName As String, ByVal ParamDefault As String) As String
        Dim Temp As String = Space$(1024)
        Dim Length As Long
        Length = GetPrivateProfileString(Section, ParamName, ParamDefault, Temp, Len(Temp), IniFileName)
        ReadIniWithFileName = Left$(Temp, Length)
    End Function

End Module
