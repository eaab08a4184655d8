' Stand-in for the Windows Script Host object model (IWshRuntimeLibrary, a COM library that is
' not to be had here). Only what CreateDesktopShortcut calls: a shortcut saved by it is a plain
' text file at its path that holds its target.

Public Class WshShellClass
    Public Function CreateShortcut(ByVal PathLink As String) As IWshShortcut
        Return New IWshShortcut(PathLink)
    End Function
End Class

Public Class IWshShortcut
    Private ReadOnly msFullName As String
    Public Property TargetPath As String

    Friend Sub New(ByVal FullName As String)
        msFullName = FullName
    End Sub

    Public Sub Save()
        IO.File.WriteAllText(msFullName, TargetPath)
    End Sub
End Class
