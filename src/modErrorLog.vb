''' <summary>
''' Builds a multi-line error record with timestamp, module, routine, line number and message. It
''' prints the record to the debug output and appends it to Log.txt beside the executable, returning
''' True only when the write completes.
''' </summary>
Module modErrorLog
    ''' <summary>
    ''' Date/Time
    ''' Module name
    ''' Function name
    ''' ERL (exception line)
    ''' Message
    ''' </summary>
    ''' <param name="sModulemName"></param>
    ''' <param name="sRoutine"></param>
    ''' <param name="sText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WriteToLog(ByVal sModulemName As String, ByVal sRoutine As String, ByVal sText As String, Optional ByVal ERL As Long = 0) As Boolean
        Dim ret As Boolean = False
        Try
            Dim sMsg As String = ""
            sMsg = sMsg & "Date/Time: " & Format(Now, "yyyy-MM-dd HH:mm:ss") & vbCrLf
            sMsg = sMsg & "Module Name: " & sModulemName & vbCrLf
            sMsg = sMsg & "Routine: " & sRoutine & vbCrLf
            sMsg = sMsg & "Line Number: " & ERL & vbCrLf
            sMsg = sMsg & "Message: " & sText & vbCrLf
            sMsg = sMsg & "----------------------------------------------" & vbCrLf & vbCrLf
            Debug.Print(sMsg)
            ' The log always lives in the application folder; if that file cannot be opened or
            ' written, the exception is caught below and the function returns False instead of
            ' raising.
            Dim sPath As String = My.Application.Info.DirectoryPath & "\Log.txt"
            Dim file As New System.IO.FileInfo(sPath)
            Dim objWriter As System.IO.StreamWriter
            If file.Exists = True Then
                'file exists append
                objWriter = System.IO.File.AppendText(sPath)
            Else
                'file doesn't exist, create
                objWriter = System.IO.File.CreateText(sPath)
            End If
            ' The record already ends with two line breaks, so this extra one leaves two blank
            ' lines between consecutive entries.
            objWriter.Write(sMsg & vbCrLf)
            objWriter.Flush()
            objWriter.Close()
            objWriter = Nothing
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        Return ret


    End Function

End Module
