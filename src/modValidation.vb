''' <summary>
''' Normalizes loosely typed values for building SQL text and command lines. DateTimeFromAnything
''' turns a date-like value into a formatted string or the word NULL, MakeZeroIfNull yields a Double
''' with a fallback, and the path helpers escape backslashes or add quotes. Each function handles
''' its own failures and returns a fallback result instead of throwing.
''' </summary>
Module modValidation

    Private msModuleName As String = "modValidation"

    ''' <summary>
    ''' Formats the value as yyyy-MM-dd HH:mm:ss, or as yyyy-MM-dd when IncludeTime is False,
    ''' optionally shifting it to UTC or local time and wrapping it in # marks. DBNull, Nothing,
    ''' blank text, the text NULL and the reserved sentinel time all leave the default time in use,
    ''' and in that case the result is the text NULL.
    ''' </summary>
    Public Function DateTimeFromAnything(ByVal oValue As Object, ByVal IncludeTime As Boolean, ByVal ReturnNULLonNull As Boolean, Optional ByVal AdjustForTimeZone As Boolean = False, Optional ByVal GoingToUtcTime As Boolean = False, Optional ByVal bPreAndPostHash As Boolean = False) As String
        Dim DefaultTime As DateTime = CDate("2001-01-01 01:01:01")
        Dim bUseDefaultTime As Boolean = True
        Dim sFormat As String
        Dim MyDateTime As DateTime = DefaultTime

        DateTimeFromAnything = "NULL"
        sFormat = ""

        Try

            If IncludeTime Then
                'NORMAL FORMAT
                sFormat = "yyyy-MM-dd HH:mm:ss"
            Else
                'ONLY DATE
                sFormat = "yyyy-MM-dd"
            End If

            If IsDBNull(oValue) Then

            Else
                If IsNothing(oValue) Then

                Else
                    ' A value that formats to the sentinel time is treated like a missing one.
                    If Format(oValue, "yyyy-MM-dd HH:mm:ss") = "2001-01-01 01:01:01" Then 'RESERVED AS MILLENIUM BUG TIME

                    Else
                        If oValue.ToString.Trim = "" Or oValue.ToString.Trim = "NULL" Then

                        Else
                            'USE SUPPLIED VALUE
                            bUseDefaultTime = False
                            ' CDate accepts DateTime values and date text in the current culture.
                            ' Text it cannot convert throws, and the result stays the NULL set at
                            ' the start.
                            MyDateTime = CDate(oValue)
                        End If
                    End If
                End If
            End If

            ' A DateTime of unspecified kind, which CDate gives from text, is treated as local by
            ' ToUniversalTime and as UTC by ToLocalTime.
            If AdjustForTimeZone Then
                If GoingToUtcTime Then
                    MyDateTime = MyDateTime.ToUniversalTime
                Else
                    MyDateTime = MyDateTime.ToLocalTime
                End If
            End If

            DateTimeFromAnything = Format(MyDateTime, sFormat)
            If bUseDefaultTime And ReturnNULLonNull Then
                DateTimeFromAnything = "NULL"
            Else
                If bUseDefaultTime And Not ReturnNULLonNull Then
                    DateTimeFromAnything = "NULL"
                End If
            End If
            ' NULL is left bare so it can still be used as the NULL keyword; only real dates get
            ' the # date-literal form.
            If bPreAndPostHash Then
                If DateTimeFromAnything = "NULL" Then

                Else
                    DateTimeFromAnything = "#" & DateTimeFromAnything & "#"
                End If

            End If

        Catch ex As Exception
            WriteToLog(msModuleName, "DateTimeFromAnything", ex.Message, Erl)
        End Try
    End Function

    ''' <summary>
    ''' Returns the value as a Double when IsNumeric accepts it, otherwise ValueIfNull converted to
    ''' Double, otherwise 0. A fallback that cannot convert also gives 0. For example, "12.5" gives
    ''' 12.5, DBNull with ValueIfNull 3 gives 3, and "abc" with no fallback gives 0.
    ''' </summary>
    Public Function MakeZeroIfNull(ByVal oValue As Object, Optional ByVal ValueIfNull As Object = Nothing) As Double
        Try
            If IsNumeric(oValue) Then
                MakeZeroIfNull = CDbl(oValue)
                Exit Function
            End If
            If ValueIfNull Is Nothing Then
                MakeZeroIfNull = 0
                Exit Function
            End If
            MakeZeroIfNull = CDbl(ValueIfNull)
        Catch ex As Exception
            MakeZeroIfNull = 0
        End Try
    End Function

    ''' <summary>
    ''' Doubles each backslash, so a\b becomes a\\b, for text where backslash acts as an escape.
    ''' Nothing makes ToString throw, and an empty string is returned.
    ''' </summary>
    Public Function DoubleBackSlashMyPath(ByVal sPath As Object) As String
        Dim sNewPath As String
        Try
            sNewPath = ""
            sNewPath = sPath.ToString.Replace("\", "\\")
            DoubleBackSlashMyPath = sNewPath
        Catch ex As Exception
            Debug.Print(ex.Message)
            DoubleBackSlashMyPath = ""
        End Try
    End Function

    ''' <summary>
    ''' Wraps the path in double quotes when a space remains after trimming, so a command line reads
    ''' it as one argument. A path whose only spaces are leading or trailing is returned unchanged.
    ''' Nothing throws inside the Try and yields an empty string.
    ''' </summary>
    Public Function DoubleQuoteMyPath(ByVal sPath As String) As String
        DoubleQuoteMyPath = sPath
        Try
            If sPath.Trim.Contains(" ") Then
                DoubleQuoteMyPath = """" & sPath & """"
            End If
        Catch ex As Exception
            WriteToLog(msModuleName, "DoubleQuoteMyPath", ex.Message, Erl)
            Return ""
        End Try
    End Function

End Module
