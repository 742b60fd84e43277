Imports AttachmentObjects
Imports LorroZo.GUI.Controls
Imports LorroZo.WCFServices.Services
Imports AppID = LorroZo.WCFServices.Services.IAttachService.AttachmentAppID
Imports DocType = LorroZo.WCFServices.Services.IAttachService.AttachmentDocType

''' <summary>
''' The rules the jobs rest on: the names of applications and document types, the upload's record
''' pieces, the file name of a download, and the grid's row and cell access.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' Each alias member must give the same code as the member it stands for, so the vouchers alias
    ''' gives "PO" and the vendors alias gives "PM", not codes of their own.
    ''' </summary>
    <Fact>
    Public Sub EveryAliasGivesTheCodeOfTheMemberItStandsFor()
        Assert.Equal("REQ", GetDocTypeCode(DocType.mAcctsPayable_OnlyRequisitions))
        Assert.Equal("PO", GetDocTypeCode(DocType.mAcctsPayable_OnlyVouchers))
        Assert.Equal("PM", GetDocTypeCode(DocType.mAcctsPayable_OnlyVendors))
        Assert.Equal("CM", GetDocTypeCode(DocType.mAcctsPayable_OnlyCreditMemo))
        Assert.Equal("CR", GetDocTypeCode(DocType.mInv_OnlyCredit))
        Assert.Equal("SK", GetDocTypeCode(DocType.mInv_OnlyStockItem))
        Assert.Equal("TV", GetDocTypeCode(DocType.mGL_OnlyCashXFers_TV))
        Assert.Equal("TQ", GetDocTypeCode(DocType.mPayroll_OnlyTransfersXFund))
        Assert.Equal("001002", GetDocTypeCode(DocType.mHR_Replacement))
        ' NotSpecified has no code, so its code is the empty string.
        Assert.Equal("", GetDocTypeCode(DocType.NotSpecified))
        Assert.Equal("APY", GetAppIDCode(AppID.mAcctsPayable))
        Assert.Equal("VND", GetAppIDCode(AppID.mAcctsRec))
        Assert.Equal("FAS", GetAppIDCode(AppID.mFA))
        Assert.Equal("GL", GetAppIDCode(AppID.mGL))
        Assert.Equal("PR", GetAppIDCode(AppID.mPayroll))
        ' mHR is expected to give the word Unspecified in place of a code.
        Assert.Equal("Unspecified", GetAppIDCode(AppID.mHR))
    End Sub

    <Fact>
    Public Sub UploadContentIsCutInto128CharacterRecordsAndADownloadIsNamedByDocIDAndType()
        ' The content is 128 + 128 + 4 = 260 characters, so it is cut into two full 128-character
        ' records and a last record of the 4 leftover characters, with no padding.
        Dim upload As New AttachmentsUploadFileData With {.FileAsString = New String("a"c, 128) & New String("b"c, 128) & "tail"}
        Assert.Equal({New String("a"c, 128), New String("b"c, 128), "tail"}, upload.RecordAsArray)
        ' Content shorter than 128 characters stays a single record of its own length.
        Assert.Equal({"short"}, New AttachmentsUploadFileData With {.FileAsString = "short"}.RecordAsArray)
        ' The file name is DocID, a dot, then FileType as given, so "10234" and "PDF" give
        ' "10234.PDF".
        Assert.Equal("10234.PDF", New AttachmentsRetrieveFileData With {.DocID = "10234", .FileType = "PDF"}.GetFileName())
        ' HadDBError follows DBErrorMessage: it is false when no message is set and true once one
        ' is.
        Assert.False(New AttachmentsRetrieveFileData().HadDBError)
        Assert.True(New AttachmentsRetrieveFileData With {.DBErrorMessage = "failed"}.HadDBError)
    End Sub

    <Fact>
    Public Sub YearsDatesAndElapsedTimesAreWrittenTheSameWayInEveryCulture()
        ' A two-digit year is widened to four digits, "24" to 2024 and "87" to 1987, while a
        ' four-digit year passes through unchanged.
        Assert.Equal("2024", getFullYear("24"))
        Assert.Equal("1987", getFullYear("87"))
        Assert.Equal("2024", getFullYear("2024"))
        ' 90000 ms is 90 seconds, which is written as 1 minute and 30 seconds.
        Assert.Equal("1 min(s) 30 sec(s)", GetTimeElapsedFromMilliSeconds(90000))
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' en-GB puts the day first, so getting 12/30/2024 here shows that the month-first order
        ' does not depend on the culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Assert.Equal("12/30/2024", getMMDDYYYYDateFromDate(#12/30/2024#))
            ' The date 12/31/1899 gives ten spaces, the width of a blank MM/DD/YYYY field.
            Assert.Equal(Space(10), getMMDDYYYYDateFromDate(#12/31/1899#))
        Finally
            ' The culture is restored even when an assert fails, so later tests on this thread
            ' keep theirs.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub GridGivesNoCurrentRowWhenEmptyAndReadsAndWritesCellsOfTheCurrentRow()
        Ui.Run(
            Sub(ui)
                Using form As New Form, grid As New TELTANORGridNET With {.Dock = DockStyle.Fill}
                    form.Controls.Add(grid)
                    Dim table As New DataTable
                    table.Columns.Add("DocType") : table.Columns.Add("DocID")
                    grid.DataSource = table
                    ' With the form shown and the table still empty, there is no current row and
                    ' GetCurrentRow gives -1.
                    form.Show()
                    Assert.Equal(-1, grid.GetCurrentRow())
                    table.Rows.Add("REQ", "10001") : table.Rows.Add("PO", "10002")
                    grid.CurrentCell = grid.Rows(1).Cells(0)
                    Assert.Equal(1, grid.GetCurrentRow())
                    ' GetCellValue takes the column first and then the row, so column 1 (DocID) of
                    ' row 1 is "10002".
                    Assert.Equal("10002", grid.GetCellValue(1, grid.GetCurrentRow()))
                    ' SetCellValue uses the same column-then-row order and writes through to the
                    ' bound DataTable, here DocType of the second row.
                    grid.SetCellValue(0, 1, "PM")
                    Assert.Equal("PM", table.Rows(1)("DocType"))
                End Using
            End Sub)
    End Sub

End Class
