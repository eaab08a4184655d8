''' <summary>
''' Moves data between the application and a remote web service over HTTP. Reads, inserts and
''' updates are sent as SQL text in a form field named sSelect to PHP endpoints under
''' gsWebServicePath. Read replies come back in a delimiter-based text format that TextToDataTable
''' turns into a DataTable, and RESTCheck probes whether the service is up. RESTRequest sends JSON
''' bodies with a verb chosen through MethodName, and RESTGetToDataTable parses a JSON array reply
''' by string splitting. Every public function catches its own exceptions, logs them and returns an
''' empty string, an empty table or False instead of throwing.
''' </summary>
Module modREST

    Enum RestModule_enum
        Version
    End Enum

    ''' <summary>
    ''' Verbs RESTRequest can send; MethodName maps each member to its HTTP method text.
    ''' </summary>
    Enum Method_enum
        GET_en
        POST_en
        PUT_e
        PATCH_e
        DELETE_e
        HEAD_e
        OPTION_e
    End Enum

    ''' <summary>
    ''' Selects how CheckNewVersion reads tblVersion: True goes through RESTRead, False queries the
    ''' MySQL connection directly.
    ''' </summary>
    Public gbWebService As Boolean = True
    ''' <summary>
    ''' Base address that every endpoint name (read.php, insert.php, update.php, check.php) is
    ''' appended to, so it must end with a slash.
    ''' </summary>
    Public gsWebServicePath As String = "http://sugarcrm.zaldatia.example/dailysales/rest/"

    ''' <summary>
    ''' Flattens the rows into one string, joining the fields of a row with ^%^% and the rows with
    ''' ^^%^, the same markers TextToDataTable splits on. Fields are taken from column index 1
    ''' onward, so column 0 is not written and no header row is emitted. For two rows whose columns
    ''' 1 and 2 hold a,b and c,d, the result is a^%^%b^^%^c^%^%d. An empty table gives an empty
    ''' string.
    ''' </summary>
    Public Function DataTableToText(ByRef dt As DataTable) As String
        Dim sOutput As String = ""
        Try
            If dt.Rows.Count > 0 Then
                Dim sData As String = ""
                For i As Integer = 0 To dt.Rows.Count - 1
                    sData = sData
                    For c As Integer = 1 To dt.Columns.Count - 1
                        sData = sData & dt.Rows(i).Item(c).ToString & "^%^%"
                    Next
                    ' Drops the trailing four-character field marker. With only one column nothing
                    ' was appended, so the length goes negative, the throw is caught and an empty
                    ' string is returned.
                    sData = sData.Substring(0, Len(sData) - 4)
                    sData = sData & "^^%^"
                Next
                sData = sData.Substring(0, Len(sData) - 4)
                sOutput = sData
            End If
        Catch ex As Exception
            WriteToLog("modREST", "DataTableToText", ex.Message, 0)
        End Try
        Return sOutput
    End Function

    ''' <summary>
    ''' Cuts the text into rows at ^^%^ and each row into fields at ^%^%. The first row supplies the
    ''' column names, and each later row becomes one data row whose fields fill the columns in
    ''' order, all as strings.
    ''' </summary>
    Private Function TextToDataTable(ByVal sText As String) As DataTable
        Dim oDT As New DataTable
        Dim sRowSplit() As String
        Dim sColumnSplit() As String
        Dim oDR As DataRow
        Try
            sRowSplit = sText.Split(New String() {"^^%^"}, StringSplitOptions.None)

            If sRowSplit.Length > 0 Then
                For i As Integer = 0 To sRowSplit.Length - 1
                    sColumnSplit = sRowSplit(i).Split(New String() {"^%^%"}, StringSplitOptions.None)

                    If i = 0 Then
                        For c As Integer = 0 To sColumnSplit.Length - 1
                            oDT.Columns.Add(sColumnSplit(c))
                        Next
                    Else
                        oDR = oDT.NewRow
                        ' The string array becomes the row's item values. A row with more fields
                        ' than there are columns throws, and the catch returns the table with the
                        ' rows added so far.
                        oDT.Rows.Add(sColumnSplit)
                    End If
                Next
            End If

        Catch ex As Exception
            WriteToLog("modREST", "TextToDataTable", ex.Message, Erl)
        End Try

        Return oDT
    End Function

    ''' <summary>
    ''' Posts the SQL text as the sSelect form field to read.php and parses the UTF-8 reply with
    ''' TextToDataTable, so the reply's first row must hold the column names. Any network or parsing
    ''' failure leaves the empty table created at the start.
    ''' </summary>
    Public Function RESTRead(ByVal sSQL As String) As DataTable
        Dim RestResult As String = ""
        RESTRead = New DataTable
        Try
            Dim CS_URL As String = gsWebServicePath & "read.php"
            Using MyWebClient As New System.Net.WebClient
                Dim MyNameValues As New System.Collections.Specialized.NameValueCollection
                MyNameValues.Add("sSelect", sSQL)

                ' UploadValues sends the pair as a URL-encoded form body and blocks until the
                ' whole reply has arrived.
                Dim responseBytes = MyWebClient.UploadValues(CS_URL, "POST", MyNameValues)
                RestResult = New System.Text.UTF8Encoding().GetString(responseBytes)
                RESTRead = TextToDataTable(RestResult)
            End Using
        Catch ex As Exception
            WriteToLog("modREST", "RESTRead", ex.Message, 0)
        End Try
    End Function

    ''' <summary>
    ''' Builds an INSERT statement from the name/value pairs, posts it to insert.php and returns the
    ''' endpoint's reply text unchanged. The table name and column names are placed as given. Each
    ''' value is turned to text and wrapped in single quotes with inner quotes doubled, so numbers
    ''' are sent as quoted strings too: Note=it's and Qty=5 give INSERT INTO t (Note, Qty) VALUES
    ''' ('it''s', '5').
    ''' </summary>
    Public Function RESTInsert(ByVal sTableName As String, ByVal NamesAndValues As Collections.Specialized.NameValueCollection) As String
        Dim MyResult As String = ""
        Try
            Dim CS_URL As String = gsWebServicePath & "insert.php"
            Dim MySQL As String
            Using MyWebClient As New System.Net.WebClient
                Dim sNames As String = ""
                Dim sValues As String = ""
                ' Keys are visited in the collection's order, so names and values stay aligned
                ' position by position.
                For Each sName In NamesAndValues.Keys
                    sNames = sNames & sName & ", "
                    sValues = sValues & "'" & NamesAndValues.Item(sName).ToString.Replace("'", "''") & "', "
                Next
                ' Strips the trailing comma and space. An empty collection makes the length
                ' negative, so the throw is caught and an empty string is returned; a value of
                ' Nothing fails the same way through ToString.
                sNames = sNames.Substring(0, Len(sNames) - 2)
                sValues = sValues.Substring(0, Len(sValues) - 2)

                MySQL = ""
                MySQL = MySQL & " INSERT INTO " & sTableName & " "
                MySQL = MySQL & " (" & sNames & ")  "
                MySQL = MySQL & " VALUES (" & sValues & ") "

                Dim post_values = New System.Collections.Specialized.NameValueCollection()
                post_values.Add("sSelect", MySQL)

                Dim response_data = MyWebClient.UploadValues(CS_URL, "POST", post_values)
                MyResult = New System.Text.UTF8Encoding().GetString(response_data)

            End Using
        Catch ex As Exception
            WriteToLog("modREST", "RESTPost", ex.Message, 0)
        End Try
        Return MyResult
    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets each pair as name = 'value' on the row whose ID column equals ID,
    ''' posts it to update.php and returns the reply text. Values are quoted as in RESTInsert: Qty=5
    ''' with ID 42 gives UPDATE t SET Qty = '5' WHERE ID = 42.
    ''' </summary>
    Public Function RESTUpdate(ByVal sTableName As String, ByVal ID As Long, ByVal NamesAndValues As Collections.Specialized.NameValueCollection) As String
        Dim MyResult As String = ""
        Try
            Dim CS_URL As String = gsWebServicePath & "update.php"
            Dim MySQL As String
            Using MyWebClient As New System.Net.WebClient
                Dim sNames As String = ""
                For Each sName In NamesAndValues.Keys
                    sNames = sNames & sName & " = " & "'" & NamesAndValues.Item(sName).ToString.Replace("'", "''") & "', "
                Next
                sNames = sNames.Substring(0, Len(sNames) - 2)

                MySQL = ""
                MySQL = MySQL & " UPDATE " & sTableName & " SET "
                MySQL = MySQL & " " & sNames & " "
                ' ID is a Long, so it is appended as bare digits without quotes.
                MySQL = MySQL & " WHERE ID = " & ID

                Dim post_values = New System.Collections.Specialized.NameValueCollection()
                post_values.Add("sSelect", MySQL)

                Dim response_data = MyWebClient.UploadValues(CS_URL, "POST", post_values)
                MyResult = New System.Text.UTF8Encoding().GetString(response_data)

            End Using
        Catch ex As Exception
            WriteToLog("modREST", "RESTPost", ex.Message, 0)
        End Try
        Return MyResult
    End Function

    ''' <summary>
    ''' Fetches check.php with a GET and returns True only when the body is exactly the text 2. Any
    ''' other reply, including one with surrounding whitespace, and any network error give False.
    ''' </summary>
    Public Function RESTCheck() As Boolean
        Dim bWebServiceRunning As Boolean = False
        Try
            Dim CS_URL As String = gsWebServicePath & "check.php"
            Using MyWebClient As New System.Net.WebClient
                Dim reply As String = MyWebClient.DownloadString(CS_URL)
                If reply = "2" Then
                    bWebServiceRunning = True
                End If
            End Using
        Catch ex As Exception
            WriteToLog("modREST", "RESTCheck", ex.Message, 0)
        End Try

        Return bWebServiceRunning
    End Function

    ''' <summary>
    ''' Maps a Method_enum member to the verb text WebRequest expects; OPTION_e becomes OPTIONS, and
    ''' a value outside the listed members leaves an empty string.
    ''' </summary>
    Public Function MethodName(ByVal MyMethod As Method_enum) As String
        Dim MyResult As String = ""
        Try
            Select Case MyMethod
                Case Method_enum.DELETE_e
                    MyResult = "DELETE"

                Case Method_enum.GET_en
                    MyResult = "GET"

                Case Method_enum.HEAD_e
                    MyResult = "HEAD"

                Case Method_enum.OPTION_e
                    MyResult = "OPTIONS"

                Case Method_enum.PATCH_e
                    MyResult = "PATCH"

                Case Method_enum.POST_en
                    MyResult = "POST"

                Case Method_enum.PUT_e
                    MyResult = "PUT"

            End Select
        Catch ex As Exception
            WriteToLog("modREST", "MethodName", ex.Message, 0)
        End Try

        Return MyResult
    End Function

    ''' <summary>
    ''' Sends one request with the chosen verb and a JSON content type and returns the response body
    ''' as text. For verbs other than GET and HEAD the bytes are written as the body, so they must
    ''' not be Nothing there. A failure, including an error status that makes GetResponse throw, is
    ''' logged and yields an empty string.
    ''' </summary>
    Public Function RESTRequest(ByVal uri As System.Uri, ByVal jsonDataBytes As Byte(), ByVal MyMethod As Method_enum) As String
        Dim MyResult As String = ""
        Dim httpResponseStream As System.IO.StreamReader
        Try
            Dim MyContentType As String = "application/json"
            ' Create the web request

            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(uri)

            request.ContentType = MyContentType
            request.Method = MethodName(MyMethod)

            ' add the post data to the web request; GET and HEAD carry no body
            If MyMethod <> Method_enum.GET_en AndAlso MyMethod <> Method_enum.HEAD_e Then
                ' ContentLength has to be set before GetRequestStream is called; it tells the
                ' server how many body bytes follow.
                request.ContentLength = jsonDataBytes.Length
                Using requestStream As System.IO.Stream = request.GetRequestStream()
                    requestStream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
                End Using
            End If

            Using response As System.Net.WebResponse = request.GetResponse()

                Dim responseStream As System.IO.Stream = response.GetResponseStream()

                httpResponseStream = New System.IO.StreamReader(responseStream)

                ' StreamReader decodes as UTF-8 unless a byte order mark says otherwise, whatever
                ' charset the server declares.
                MyResult = httpResponseStream.ReadToEnd
                httpResponseStream.Close()
                responseStream.Close()
            End Using

        Catch ex As Exception
            WriteToLog("modREST", "SendRequest", ex.Message, 0)

        End Try

        Return MyResult

    End Function

    ''' <summary>
    ''' Downloads the URL with a GET and parses the body as a JSON array of flat objects; any
    ''' failure returns the empty table created at the start.
    ''' </summary>
    Public Function RESTGetToDataTable(ByVal sURL As String) As DataTable
        RESTGetToDataTable = New DataTable

        Try
            Using MyWebClient As New System.Net.WebClient
                Dim MyReply As String = MyWebClient.DownloadString(sURL)
                RESTGetToDataTable = ConvertJSONToDataTable(MyReply)
            End Using
        Catch ex As Exception
            WriteToLog("modREST", "RESTGetToDataTable", ex.Message, 0)
        End Try

    End Function

    ''' <summary>
    ''' Parses a JSON array of flat objects by string splitting rather than a real JSON parser:
    ''' brackets are stripped, objects are cut at each closing brace and fields at each comma. This
    ''' works only when names and values contain none of [ ] { } or commas and names contain no
    ''' colon. Column names come from the first object, and every value is stored as text with its
    ''' quotes removed.
    ''' </summary>
    Private Function ConvertJSONToDataTable(ByVal jsonString As String) As DataTable
        Dim dt As New DataTable()

        'removing the starting and ending square brackets.
        Dim jsonDTOString As String = jsonString.Replace("[", "").Replace("]", "")

        'Spliting the objects {object1},{object2} - the object delmiter is "}"
        Dim objectList() As String = jsonDTOString.Split("}"c)
        Dim columnList As New List(Of String)
        Dim row As DataRow

        ' start building column names.
        For Each sColumn As String In objectList
            ' Example: [{"a":"1","b":"2"},{"a":"3"}] splits at } into {"a":"1","b":"2" then
            ' ,{"a":"3" then an empty tail; the first piece yields the fragments "a":"1" and
            ' "b":"2".
            Dim values() As String = sColumn.Replace("{", "").Replace("}", "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

            'Adding columns name by parsing the first object.
            For Each sCroppedString In values
                ' make sure that we dont add empty columns. fixes the case of trailing "," before "}"
                Try
                    'dont forget by default the string is seprated by ":" Colon in JSON.
                    Dim index As Integer = sCroppedString.IndexOf(":")
                    ' index - 1 stops one character short of the colon, which drops the closing
                    ' quote of the name: in "a":"1" the colon is at 3, so the name is "a until its
                    ' quote is removed. A fragment with no colon gives a negative length and is
                    ' reported by the catch below.
                    Dim sColumnName As String = sCroppedString.Substring(0, index - 1)
                    Dim sVal As String = sCroppedString.Substring(index + 1) ' beginIndex.


                    'there is a chance that the column name itself might contain the ":" in that case this logic fails. Hence check the list before adding column
                    If Not columnList.Contains(sColumnName) Then
                        'Add only uniques.
                        columnList.Add(sColumnName.Replace("\""", """").Replace("""", ""))
                    End If
                Catch ex As Exception
                    ' Unlike the row loop, a bad fragment here aborts the whole parse;
                    ' RESTGetToDataTable catches the exception and returns an empty table.
                    Throw New Exception(String.Format("Error Parsing Column Name : {0}", sCroppedString))
                End Try
            Next
            ' Only the first object is used for column names, so a name that first appears in a
            ' later object gets no column.
            Exit For
        Next

        For Each MyColumnName As String In columnList
            dt.Columns.Add(MyColumnName)
        Next

        ' end of creating colum names
        ' start of converting json to dt.
        For Each sObjectData In objectList
            ' The leading comma left on every piece after the first becomes an empty entry and is
            ' dropped by RemoveEmptyEntries.
            Dim sData() As String = sObjectData.Replace("{", "").Replace("}", "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            row = dt.NewRow()
            For Each sName_Value In sData
                'make sure that you are dealing with a name:value pair
                Try
                    Dim index As Integer = sName_Value.IndexOf(":")
                    Dim sColumnName = sName_Value.Substring(0, index - 1).Replace("\""", """").Replace("""", "")

                    Dim sValue = sName_Value.Substring(index + 1).Replace("\""", """").Replace("""", "").Replace("\/", "/")

                    ' A name that is not a column throws into the empty catch, so its value is
                    ' dropped silently; for "a":"3" the row gets a = 3 and b stays DBNull.
                    row(sColumnName) = sValue

                Catch ex As Exception

                    ' ignore invalid values
                    'its possible that the value is a "," in that case just ignore the value.
                End Try
            Next

            'only add rows that has column data
            If sData.Length > 0 Then
                ' The empty tail after the final } yields no fragments, so it adds no row.
                dt.Rows.Add(row)
            End If

        Next

        Return dt
    End Function
End Module
