''' <summary>
''' Locates one restaurant's daily POS export files in a local archive folder and passes their
''' details to the database routines. CheckMyDailySalesFiles tags the four file slots by type,
''' GetAllDailyFiles derives each dated file name from MyModule.MyDate and its flags, and
''' GetMyDailyFiles fills in size and creation time from disk before modDatabases receives them.
''' MyModule travels ByRef through the whole chain, so the files ID assigned along the way stays on
''' the caller's record. Each step logs an exception and returns False.
''' </summary>
Module modLorrevexArchive
    Dim msModuleName As String = "modLorrevexArchive"
    ''' <summary>
    ''' Archive root; each restaurant has a subfolder named by RestoNumber without its first
    ''' character.
    ''' </summary>
    Dim LorrevexFolder As String = "C:\LORREVEX\RECEIVE\archive"
    ''' <summary>
    ''' Each export is named as a yyMMdd date followed by one of these extensions.
    ''' </summary>
    Public Const CashSheetExtension As String = ".225"
    Public Const HourlyExtension As String = ".220"
    Public Const ProductExtention As String = ".22D"
    Public Const LabourExtention As String = ".230"

    ''' <summary>
    ''' A FileSize of -1 marks a file that was not found, and its CreationDate is then left at the
    ''' default date.
    ''' </summary>
    Public Structure DailySalesFile_Struc
        Dim FileName As String
        Dim CreationDate As Date
        Dim FileSize As Double
        Dim FileType As DailSalesFileType_Enum
    End Structure

    Public Structure DailyFiles_Struc
        Dim CashSheetFile As DailySalesFile_Struc
        Dim HourlySalesFile As DailySalesFile_Struc
        Dim ProductSalesFile As DailySalesFile_Struc
        Dim LabourFile As DailySalesFile_Struc
    End Structure

    Public Enum DailSalesFileType_Enum
        CahSheet
        HourlySales
        ProductSales
        Labour
    End Enum

    ''' <summary>
    ''' Find last updae date and run the MoveLorrevexUpdates
    ''' Get daily files
    ''' </summary>
    ''' <param name="oSql"></param>
    ''' <param name="MyModule"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckMyDailySalesFiles(ByRef oSQL As MySql.Data.MySqlClient.MySqlConnection, ByRef MyModule As DailySales_Struc) As Boolean
        Dim ret As Boolean = False
        Try
            Dim MyFiles As New DailyFiles_Struc
            MyFiles.CashSheetFile.FileType = DailSalesFileType_Enum.CahSheet
            MyFiles.HourlySalesFile.FileType = DailSalesFileType_Enum.HourlySales
            MyFiles.LabourFile.FileType = DailSalesFileType_Enum.Labour
            MyFiles.ProductSalesFile.FileType = DailSalesFileType_Enum.ProductSales
            ' GetAllDailyFiles returns False only on an exception; missing files still count as
            ' success here.
            Dim boTest As Boolean = GetAllDailyFiles(MyFiles, MyModule)
            If boTest Then
                ' The files ID is stored on MyModule before DailyFileToSQL receives it, and True
                ' is returned only if DailyFileToSQL also returns True.
                MyModule.tblFiles_ID = modDatabases.FilesID(oSQL, MyModule)
                boTest = modDatabases.DailyFileToSQL(oSQL, MyModule, MyFiles)
                If boTest Then
                    ret = True
                Else
                End If
            Else
            End If
        Catch ex As Exception
            Call WriteToLog(msModuleName, "MyFolderExists", ex.Message, Erl())
        End Try
        Return ret
    End Function
    Private Function GetAllDailyFiles(ByRef MyFiles As DailyFiles_Struc,
                                      ByRef MyModule As DailySales_Struc) As Boolean
        Dim ret As Boolean = False
        Try
            'calculate dayBack
            Dim iDay As Integer = DateDiff(DateInterval.Day, Now.Date, CDate(MyModule.MyDate).Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            iDay = iDay + 2 ' add two days to get closing date
            ' The flags adjust the offset: EarlyClose moves the date one day earlier and
            ' DateAdvanced moves it one day later.
            If MyModule.EarlyClose Then
                iDay = iDay - 1
            End If
            If MyModule.DateAdvanced Then
                iDay = iDay + 1
            End If
            ' Example: a MyDate three days before today gives -3 + 2 = -1, so with neither flag
            ' set the cash-sheet name is yesterday's yyMMdd plus .225.
            Dim myDate As Date = DateAdd(DateInterval.Day, iDay, Now.Date)
            Dim sFileNameDate As String = Format(myDate, "yyMMdd")

            MyFiles.CashSheetFile.FileName = sFileNameDate & CashSheetExtension
            MyFiles.HourlySalesFile.FileName = sFileNameDate & HourlyExtension
            MyFiles.ProductSalesFile.FileName = sFileNameDate & ProductExtention
            ' For this POS version, unless the store closed early, the labour file is dated one
            ' day after the other three; iDay keeps the earlier flag adjustments.
            If MyModule.PosVersion = "18.1HF2" Then
                If MyModule.EarlyClose = False Then
                    iDay = iDay + 1
                End If
            End If
            myDate = DateAdd(DateInterval.Day, iDay, Now.Date)
            sFileNameDate = Format(myDate, "yyMMdd")
            MyFiles.LabourFile.FileName = sFileNameDate & LabourExtention
            Dim boTest As Boolean = GetMyDailyFiles(MyFiles, MyModule)
            If boTest Then
                ret = True
            End If
        Catch ex As Exception
            Call WriteToLog(msModuleName, "FileNameOfDailyFiles", ex.Message, Erl())
        End Try
        Return ret
    End Function
    Private Function GetMyDailyFiles(ByRef MyFiles As DailyFiles_Struc,
                                     ByRef MyModule As DailySales_Struc) As Boolean
        Dim ret As Boolean = False
        Dim fFile As System.IO.FileInfo
        Try
            Dim MyFolder As String
            Try
                ' An empty or Nothing RestoNumber makes Substring throw, which is logged and
                ' leaves ret False.
                MyFolder = LorrevexFolder & "\" & MyModule.RestoNumber.Substring(1)
                'get cashsheet
                fFile = New System.IO.FileInfo(MyFolder & "\" & MyFiles.CashSheetFile.FileName)
                ' A missing file is not an error: the slot keeps its name, gets size -1, and
                ' checking continues with the next file.
                If fFile.Exists Then
                    MyFiles.CashSheetFile.CreationDate = fFile.CreationTime
                    MyFiles.CashSheetFile.FileSize = fFile.Length
                Else
                    MyFiles.CashSheetFile.FileSize = -1
                End If

                'get hourly sales
                fFile = New System.IO.FileInfo(MyFolder & "\" & MyFiles.HourlySalesFile.FileName)
                If fFile.Exists Then
                    MyFiles.HourlySalesFile.CreationDate = fFile.CreationTime
                    MyFiles.HourlySalesFile.FileSize = fFile.Length
                Else
                    MyFiles.HourlySalesFile.FileSize = -1
                End If

                'get product mix
                fFile = New System.IO.FileInfo(MyFolder & "\" & MyFiles.ProductSalesFile.FileName)
                If fFile.Exists Then
                    MyFiles.ProductSalesFile.CreationDate = fFile.CreationTime
                    MyFiles.ProductSalesFile.FileSize = fFile.Length
                Else
                    MyFiles.ProductSalesFile.FileSize = -1
                End If
                'get labour file
                fFile = New System.IO.FileInfo(MyFolder & "\" & MyFiles.LabourFile.FileName)
                If fFile.Exists Then
                    MyFiles.LabourFile.CreationDate = fFile.CreationTime
                    MyFiles.LabourFile.FileSize = fFile.Length
                Else
                    MyFiles.LabourFile.FileSize = -1
                End If
                ' True means the lookups ran, even if none of the four files exists, so callers
                ' must check FileSize.
                ret = True
            Catch ex As Exception
                Call WriteToLog(msModuleName, "FileNameOfDailyFiles", ex.Message, Erl())
            End Try
        Finally
            fFile = Nothing
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Performs no lookup and returns True.
    ''' </summary>
    Private Function GetLabourFile(ByRef MyFiles As DailyFiles_Struc,
                                      ByRef MyModule As DailySales_Struc) As Boolean
        Dim ret As Boolean = False
        Try
            ret = True
        Catch ex As Exception
            Call WriteToLog(msModuleName, "GetLabourFile", ex.Message, Erl())
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the file in the restaurant's folder that matches the pattern and has the newest
    ''' CreationTime. It returns Nothing when the folder is missing, nothing matches, or an error
    ''' occurs; on equal times the first file listed is kept.
    ''' </summary>
    Private Function FindLatestFile(ByVal sFilePatern As String,
                                    ByRef MyModule As DailySales_Struc) As System.IO.FileInfo
        Dim ret As System.IO.FileInfo = Nothing

        Try
            Dim ffile As System.IO.FileInfo = Nothing
            Dim MyFolder As String

            MyFolder = LorrevexFolder & "\" & MyModule.RestoNumber.Substring(1)
            Dim dInfo As New System.IO.DirectoryInfo(MyFolder)
            If dInfo.Exists Then
                For Each fiL As System.IO.FileInfo In dInfo.GetFiles(sFilePatern)
                    If ffile Is Nothing Then
                        ffile = fiL
                    Else
                        If fiL.CreationTime > ffile.CreationTime Then
                            ffile = fiL
                        End If
                    End If
                Next fiL
                ret = ffile
            End If
        Catch ex As Exception
            Debug.Print(ex.Message)
            Call WriteToLog(msModuleName, "FindLatestFile", ex.Message)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' The result depends solely on whether the restaurant's archive subfolder exists.
    ''' </summary>
    Private Function CheckMyDailySalesFile(ByRef oSQL As MySql.Data.MySqlClient.MySqlConnection,
                                           ByRef MyModule As DailySales_Struc,
                                           ByRef myFile As DailySalesFile_Struc) As Boolean
        Dim ret As Boolean = False
        Try
            Dim Ext As String = ""
            Select Case myFile.FileType
                Case DailSalesFileType_Enum.CahSheet
                    Ext = CashSheetExtension
                Case DailSalesFileType_Enum.HourlySales
                    Ext = HourlyExtension
                Case DailSalesFileType_Enum.Labour
                    Ext = LabourExtention
                Case DailSalesFileType_Enum.ProductSales
                    Ext = ProductExtention
            End Select
            Dim DayBack As Integer
            ' Example: a MyDate of yesterday gives 1 + 1 = 2 and DayBack 0, while a MyDate of
            ' today gives 1 and DayBack 1.
            Dim iDay As Integer = DateDiff(DateInterval.Day, CDate(MyModule.MyDate).Date, Now.Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
            DayBack = 2 - iDay
            Dim myDate As Date = CDate(MyModule.MyDate)
            Dim sFileNameDate = Format(myDate, "yyMMdd")
            Dim ffile As New System.IO.FileInfo(LorrevexFolder & "\" & MyModule.RestoNumber.Substring(1) & "\")
            Dim dInfo As New System.IO.DirectoryInfo(LorrevexFolder & "\" & MyModule.RestoNumber.Substring(1))
            If dInfo.Exists Then
                ret = True
            End If
        Catch ex As Exception
            Call WriteToLog(msModuleName, "MyFolderExists", ex.Message, Erl())
        End Try
        Return ret
    End Function

End Module
