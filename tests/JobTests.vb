Imports System.Diagnostics
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.WCFServices.Services
Imports LorroZo.WCFServices.Services.ZalnoLor
Imports AppID = LorroZo.WCFServices.Services.IAttachService.AttachmentAppID
Imports DocType = LorroZo.WCFServices.Services.IAttachService.AttachmentDocType

''' <summary>
''' The program's jobs, through its own forms and ServiceProxy, against the control center stand-in.
''' </summary>
<Collection("Control center")>
Public Class JobTests

    ''' <summary>
    ''' Keys start above 300000 and only grow, so each test lists attachments under a key of its
    ''' own.
    ''' </summary>
    Private Shared _lastKey As Integer = 300000

    ''' <summary>
    ''' Interlocked.Increment returns the new value, so the first call gives "300001" and no two
    ''' calls share a key, even from different threads.
    ''' </summary>
    Private Shared Function NewKey() As String
        Return Threading.Interlocked.Increment(_lastKey).ToString()
    End Function

    ''' <summary>The main window on a key, as the start opens it.</summary>
    Private Shared Function OpenViewFiles(ByVal key As String, Optional ByVal docType As DocType = DocType.Requisition) As frmViewFiles
        ' The shared key and document type are set before the window is built and shown, so it
        ' opens on them; Pump lets its start-up run before the form is returned.
        CurrentKey = key
        CurrentDocType = docType
        Dim form As New frmViewFiles()
        form.Show()
        Ui.Pump()
        Return form
    End Function

    ''' <summary>
    ''' Cells are read by position. From the asserts below, 0 is the doc type, 1 the DocID, 4 the
    ''' description, 5 the file type and 12 the Deleted flag. Convert.ToString turns an empty cell
    ''' into "" rather than failing.
    ''' </summary>
    Private Shared Function Column(ByVal form As frmViewFiles, ByVal index As Integer) As List(Of String)
        Return form.grdMain.Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells(index).Value)).ToList()
    End Function

    ''' <summary>Attaches a file through the main window's Attach/Upload File, as a user does.</summary>
    Private Shared Sub AttachFile(ByVal ui As Ui, ByVal form As frmViewFiles, ByVal fileName As String)
        ' Both the file to choose and the dialog action are set before the click, because the
        ' click itself opens the dialogs that use them.
        ui.FileToChoose = fileName
        ui.OnDialog = Sub(dialog) Ui.ClickWhenEnabled(CType(dialog, frmUploadFile).tsbSave)
        form.tsbImport.PerformClick()
        Ui.Pump()
    End Sub

    ''' <summary>Attaches a reference through the main window's Attach Reference.</summary>
    Private Shared Sub AttachReference(ByVal ui As Ui, ByVal form As frmViewFiles, ByVal reference As String, ByVal description As String)
        ' Unlike AttachFile, the reference and description are typed into the dialog and Save is
        ' clicked directly; no file is chosen.
        ui.OnDialog =
            Sub(dialog)
                Dim upload = CType(dialog, frmUploadFile)
                upload.txtURL.Text = reference
                upload.txtDesc.Text = description
                upload.tsbSave.PerformClick()
            End Sub
        form.tsbURL.PerformClick()
        Ui.Pump()
    End Sub

    ''' <summary>
    ''' Files go into the fixture's work folder, and the full path is returned so that it can be
    ''' given to the file chooser.
    ''' </summary>
    Private Shared Function TestFile(ByVal name As String, ByVal bytes() As Byte) As String
        Dim fileName As String = Path.Combine(ControlCenterFixture.WorkFolder, name)
        File.WriteAllBytes(fileName, bytes)
        Return fileName
    End Function

    ''' <summary>Every byte value, several times over, so that the upload goes in several batches.</summary>
    Private Shared Function AllBytes(ByVal length As Integer) As Byte()
        ' 7 is odd, so i * 7 Mod 256 runs through all 256 byte values in each block of 256. The
        ' 20000 bytes used below are 78 full cycles plus 32 bytes.
        Return Enumerable.Range(0, length).Select(Function(i) CByte((i * 7) Mod 256)).ToArray()
    End Function

    <Fact>
    Public Sub StartOpensTheListOfTheKeyWithTheDistrictsNameInTheCaption()
        ' A fresh key has nothing attached, so the grid starts empty. One reference then shows up
        ' as description "Quote", file type "URL" and doc type "REQ".
        Ui.Run(
            Sub(ui)
                Dim key As String = NewKey()
                Dim form = OpenViewFiles(key)
                Assert.Equal("Manage Attachments - 001 - North Valley Unified School District - TELTANOR/OASIS", form.Text)
                Assert.Equal(0, form.grdMain.RowCount)
                AttachReference(ui, form, "https://example.com/quote", "Quote")
                Assert.Equal({"Quote"}, Column(form, 4))
                Assert.Equal({"URL"}, Column(form, 5))
                Assert.Equal({"REQ"}, Column(form, 0))
                ' View Attachment hands the address to the desktop's opener, with no message.
                Dim messages As Integer = ui.Messages.Count
                ' The message count taken just before is compared after the click, proving that
                ' viewing raised no message box. Pump(1000) gives the opener time to record the
                ' address in the fixture's list.
                form.tsbDisplayFile.PerformClick()
                Ui.Pump(1000)
                Assert.Contains("https://example.com/quote", File.ReadAllLines(ControlCenterFixture.OpenedList))
                Assert.Equal(messages, ui.Messages.Count)
                ' A second window on the same key lists what the first one attached.
                Assert.Equal({"Quote"}, Column(OpenViewFiles(key), 4))
            End Sub)
    End Sub

    <Fact>
    Public Sub UploadedFileComesBackByteForByteAndIsHandedToTheOpener()
        Ui.Run(
            Sub(ui)
                Dim form = OpenViewFiles(NewKey())
                ' The content is large enough to span several upload batches, and every byte value
                ' is in it. The download compared byte for byte therefore shows that nothing was
                ' lost or changed in transit.
                Dim original() As Byte = AllBytes(20000)
                AttachFile(ui, form, TestFile("scan.jpg", original))
                Assert.StartsWith("Attachment was added. DOC ID: ", ui.Messages.Last())
                ' Single fails unless exactly one row was added; the .jpg extension comes back
                ' upper-cased as "JPG".
                Dim docID As String = Column(form, 1).Single()
                Assert.Equal("JPG", Column(form, 5).Single())
                form.tsbDisplayFile.PerformClick()
                Ui.Pump(1000)
                ' The copy is looked for in the user data folder's temp folder, named by DocID and
                ' file type, e.g. "10001.JPG".
                Dim copy As String = Path.Combine(TELTANORGlobal.TELTANORPathDataQCCUser, "temp", docID & ".JPG")
                Assert.Equal(original, File.ReadAllBytes(copy))
                Assert.Contains(copy, File.ReadAllLines(ControlCenterFixture.OpenedList))
                ' Viewing again asks before overwriting; No opens the copy already there.
                ui.Answers.Enqueue(DialogResult.No)
                form.tsbDisplayFile.PerformClick()
                Ui.Pump()
                Assert.StartsWith("Overwrite aleady existing file?", ui.Messages.Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub AReferenceThatIsNotAWebAddressIsReportedInsteadOfOpened()
        Ui.Run(
            Sub(ui)
                Dim form = OpenViewFiles(NewKey())
                AttachReference(ui, form, "\\server\share\memo.doc", "Memo")
                ' NextMessage runs the click and returns the message it raised; a UNC path is
                ' reported with the reference in parentheses.
                Assert.Equal("The attachment reference is not a web address (\\server\share\memo.doc)", ui.NextMessage(AddressOf form.tsbDisplayFile.PerformClick))
            End Sub)
    End Sub

    <Fact>
    Public Sub UploadRefusesAFileOverItsModulesLimitAndABlankDescription()
        Ui.Run(
            Sub(ui)
                ' Payments (PM) may take 1 KB in the tests' security records.
                Dim form = OpenViewFiles(NewKey(), DocType.mAcctsPayable_OnlyVendors)
                ' 2000 bytes is over the 1 KB (1024-byte) limit. OnDialog closes any upload dialog
                ' that opens, so the click ends whichever place refuses the file.
                ui.FileToChoose = TestFile("big.pdf", AllBytes(2000))
                ui.OnDialog = Sub(dialog) dialog.Close()
                form.tsbImport.PerformClick()
                Ui.Pump()
                Assert.Equal("The file length exceeds the maximum allowed size.", ui.Messages.Last())
                ' New positions (HR) may take 1 KB too.
                CurrentAppId = AppID.mHR
                Try
                    Dim positions = OpenViewFiles(NewKey(), DocType.mHR_NewPosition)
                    ui.FileToChoose = TestFile("big.pdf", AllBytes(2000))
                    Assert.Equal("The file length exceeds the maximum allowed size.", ui.NextMessage(Sub() positions.tsbImport.PerformClick()))
                Finally
                    CurrentAppId = AppID.Accounts_Payable
                End Try
                ' A refused save leaves the dialog open, so the handler closes it itself after
                ' Save. Row count 0 then shows that nothing was stored.
                ui.OnDialog =
                    Sub(dialog)
                        Dim upload = CType(dialog, frmUploadFile)
                        upload.txtURL.Text = "https://example.com/"
                        upload.txtDesc.Text = ""
                        upload.tsbSave.PerformClick()
                        upload.Close()
                    End Sub
                form.tsbURL.PerformClick()
                Ui.Pump()
                Assert.Equal("A description must be entered.", ui.Messages.Last())
                Assert.Equal(0, form.grdMain.RowCount)
            End Sub)
    End Sub

    <Fact>
    Public Sub ChangeReferenceAndChangeDescriptionAskForWhatIsMissingAndShowTheChange()
        Ui.Run(
            Sub(ui)
                Dim form = OpenViewFiles(NewKey())
                AttachReference(ui, form, "https://example.com/old", "Old")
                ' Three saves in one dialog: a blank description is refused first, then a URL of
                ' one space counts as missing, and only the third save goes through.
                ui.OnDialog =
                    Sub(dialog)
                        Dim change = CType(dialog, frmUploadFileChange)
                        Assert.Equal("https://example.com/old", change.txtURL.Text)
                        change.txtDesc.Text = ""
                        change.tsbSave.PerformClick()
                        change.txtDesc.Text = "New"
                        change.txtURL.Text = " "
                        change.tsbSave.PerformClick()
                        change.txtURL.Text = "https://example.com/new"
                        change.tsbSave.PerformClick()
                    End Sub
                form.tsbChangeURL.PerformClick()
                Ui.Pump()
                ' Skip keeps only the last two messages, the two refusals, in the order they were
                ' raised.
                Assert.Equal({"A description must be entered.", "A reference must be entered."}, ui.Messages.Skip(ui.Messages.Count - 2))
                Assert.Equal({"New"}, Column(form, 4))
                ' The grid shows only the description, so the stored reference is read straight
                ' from the service to prove that it changed too.
                Dim stored = ServiceProxy.RetrieveFileCommand(New AttachmentObjects.AttachmentsRetrieveFileData With {.DocID = Column(form, 1).Single()})
                Assert.Equal("https://example.com/new", stored.FileAsString)

                ui.OnDialog =
                    Sub(dialog)
                        Dim change = CType(dialog, frmUploadChgDesc)
                        change.txtDesc.Text = " "
                        change.tsbSave.PerformClick()
                        change.txtDesc.Text = "Renamed"
                        change.tsbSave.PerformClick()
                    End Sub
                form.tsbChangeDesc.PerformClick()
                Ui.Pump()
                Assert.Equal("A description must be entered.", ui.Messages.Last())
                Assert.Equal({"Renamed"}, Column(form, 4))
                ' Refresh reads the list from the service again, so "Renamed" is shown there
                ' because it was saved, not only edited in the grid.
                form.tsbRefresh.PerformClick()
                Assert.Equal({"Renamed"}, Column(form, 4))

                ' A save that cannot reach the service says so, and the dialog stays open.
                Dim count As Integer = ui.Messages.Count
                ui.OnDialog =
                    Sub(dialog)
                        Dim change = CType(dialog, frmUploadChgDesc)
                        change.txtDesc.Text = "Unsaved"
                        ' The save runs while the service is stopped. Exactly one message must
                        ' follow, the dialog must still be visible, and the grid must keep the
                        ' last saved description.
                        ControlCenterFixture.WhileStopped(Sub() change.tsbSave.PerformClick())
                        Assert.True(change.Visible)
                        change.Close()
                    End Sub
                form.tsbChangeDesc.PerformClick()
                Ui.Pump()
                Assert.Equal(count + 1, ui.Messages.Count)
                Assert.Equal({"Renamed"}, Column(form, 4))
            End Sub)
    End Sub

    <Fact>
    Public Sub SuperUserDeletesUndeletesAndPermanentlyDeletes()
        Ui.Run(
            Sub(ui)
                Dim form = OpenViewFiles(NewKey())
                AttachReference(ui, form, "https://example.com/a", "A")
                ' A visible Deleted column is what this test relies on for the user to be a super
                ' user in the test records.
                Assert.True(form.grdMain.Columns("Deleted").Visible)
                ' A delete that cannot reach the service leaves the window usable.
                ControlCenterFixture.WhileStopped(Sub() Assert.ThrowsAny(Of Exception)(Sub() form.tsbDelete.PerformClick()))
                Assert.True(form.Enabled)
                ' The first delete only marks the row "Y" and UnDelete clears it. Deleting a row
                ' already marked asks about permanent deletion: No leaves it marked, and Yes
                ' removes the row from the list.
                form.tsbDelete.PerformClick()
                Assert.Equal({"Y"}, Column(form, 12))
                form.tsbUnDelete.PerformClick()
                Assert.Equal({""}, Column(form, 12))
                form.tsbDelete.PerformClick()
                ui.Answers.Enqueue(DialogResult.No)
                form.tsbDelete.PerformClick()
                Ui.Pump()
                Assert.Equal("Are you sure you want to permanently delete this attachment?", ui.Messages.Last())
                Assert.Equal({"Y"}, Column(form, 12))
                ui.Answers.Enqueue(DialogResult.Yes)
                form.tsbDelete.PerformClick()
                Assert.Equal(0, form.grdMain.RowCount)
            End Sub)
    End Sub

    <Fact>
    Public Sub ViewOnlyRecordsTurnOffUploadsAndRowActions()
        Ui.Run(
            Sub(ui)
                Dim key As String = NewKey()
                ' Both windows use the same key; only the document type differs, and with it the
                ' rights from the security records.
                Dim requisitions = OpenViewFiles(key)
                Assert.True(requisitions.tsbImport.Enabled AndAlso requisitions.tsbURL.Enabled)
                ' Purchase orders are only viewed in the tests' security records.
                Dim orders = OpenViewFiles(key, DocType.mAcctsPayable_OnlyVouchers)
                Assert.False(orders.tsbImport.Enabled OrElse orders.tsbURL.Enabled OrElse orders.mnuImport.Enabled)
                Assert.False(orders.tsbDelete.Enabled OrElse orders.tsbChangeDesc.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub AnUnknownDocIDIsAnsweredWithAnError()
        Dim retrieved = ServiceProxy.RetrieveFileCommand(New AttachmentObjects.AttachmentsRetrieveFileData With {.DocID = "999999"})
        Assert.True(retrieved.HadDBError)
        Assert.Contains("999999", retrieved.DBErrorMessage)
        Assert.True(ServiceProxy.DeleteFileCommand(New AttachmentObjects.AttachmentsDeleteFileData With {.DocID = "999999"}).HadDBError)
        Assert.True(ServiceProxy.UpdateDescCommand(New AttachmentObjects.AttachmentsUpdateDescData With {.DocID = "999999", .Description = "x"}).HadDBError)
    End Sub

    <Fact>
    Public Sub GridOutputWritesTheRowsUnderTheirHeaders()
        Ui.Run(
            Sub(ui)
                Dim form = OpenViewFiles(NewKey())
                For Each name In {"One", "Two", "Three"}
                    AttachReference(ui, form, "https://example.com/" & name, name)
                Next
                ' The click reports the saved file's path in its last message, which is read back
                ' here. A header line plus three rows gives 4 lines, and field 3 of each row is
                ' the description, in upload order.
                form.tsbPrintGrid.PerformClick()
                Ui.Pump()
                Dim saved As String = ui.Messages.Last().Replace("The grid was saved to ", "")
                Dim lines() As String = File.ReadAllLines(saved)
                Assert.Equal(4, lines.Length)
                Assert.StartsWith("Doc Type" & vbTab & "Doc ID" & vbTab & "Doc Date" & vbTab & "Description", lines(0))
                Assert.Equal({"One", "Two", "Three"}, lines.Skip(1).Select(Function(l) l.Split(ControlChars.Tab)(3)))
            End Sub)
    End Sub

    <Fact>
    Public Sub UploadDialogOpensAtTheSizeItWasClosedAtInAnEarlierRun()
        Ui.Run(
            Sub(ui)
                ' The dialog is resized and closed, then a main window is opened and closed,
                ' before the settings are read again.
                Dim first As New frmUploadFile("001", "24", AppID.Accounts_Payable, DocType.Requisition, NewKey(), True)
                first.Show()
                first.Size = New Drawing.Size(800, 400)
                first.Close()
                Dim main = OpenViewFiles(NewKey())
                main.Close()
                ' A new run reads the settings file again.
                GetType(LorroZo.TELTANORNetBase.QSSXDSProxy).GetField("_settings", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
                Dim second As New frmUploadFile("001", "24", AppID.Accounts_Payable, DocType.Requisition, NewKey(), True)
                second.Show()
                Assert.Equal(New Drawing.Size(800, 400), second.Size)
            End Sub)
    End Sub

    <Fact>
    Public Sub StartWithAnIndexOpensThatAttachmentWithoutTheWindow()
        ' The key is made outside Ui.Run because the lookup and the started programs below need it
        ' after the windows are gone.
        Dim key As String = NewKey()
        Ui.Run(
            Sub(ui)
                Dim form = OpenViewFiles(key)
                AttachFile(ui, form, TestFile("first.txt", Encoding.ASCII.GetBytes("first")))
                AttachFile(ui, form, TestFile("second.txt", Encoding.ASCII.GetBytes("second")))
                AttachReference(ui, form, "https://example.com/third", "Third")
            End Sub)
        Dim docID As String = ServiceProxy.SendLookupCommand(New AttachmentObjects.AttachmentLookupData With {.District = "001", .Key = key, .AppID = "APY", .DocumentType = "REQ"}).Attachment_DataSet.Tables(0).Rows(1)("gDocID").ToString()
        ' The last argument picks by position from 0: index 1 opens "second.txt" and index 2 the
        ' reference "Third". The asserts below check both.
        For Each index As Integer In {1, 2}
            Dim program As Process = Process.Start(New ProcessStartInfo("mono", "LorroZoWCFServicesServices.exe " & CInt(AppID.Accounts_Payable) & "." & CInt(DocType.Requisition) & "." & key & ".001.24.APPAY." & index) With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
            ' Each run must end within 60 seconds, so starting with an index must open the
            ' attachment and exit without waiting on a window.
            Assert.True(program.WaitForExit(60000))
        Next
        Dim copy As String = Path.Combine(TELTANORGlobal.TELTANORPathDataQCCUser, "temp", docID & ".TXT")
        Assert.Equal("second", File.ReadAllText(copy))
        Assert.Contains(copy, File.ReadAllLines(ControlCenterFixture.OpenedList))
        Assert.Contains("https://example.com/third", File.ReadAllLines(ControlCenterFixture.OpenedList))
    End Sub

    <Fact>
    Public Sub PrintThisFormPrintsAnImageOfTheWindow()
        ' The printout is expected as a new PDF file in the user's PDF folder. The files already
        ' there are listed first, so that only a new one counts.
        Dim printed As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim before = If(Directory.Exists(printed), Directory.GetFiles(printed), {})
        Ui.Run(
            Sub(ui)
                Dim form = OpenViewFiles(NewKey())
                form.tsbPrintForm.PerformClick()
            End Sub)
        Dim until As Date = Now.AddSeconds(30)
        ' The folder is polled every half second for up to 30 seconds. Single then requires
        ' exactly one new file, and it must begin with the PDF header "%PDF".
        Do While Not (Directory.Exists(printed) AndAlso Directory.GetFiles(printed).Except(before).Any()) AndAlso Now < until
            Threading.Thread.Sleep(500)
        Loop
        Dim page As String = Directory.GetFiles(printed).Except(before).Single()
        Assert.StartsWith("%PDF", File.ReadAllText(page).Substring(0, 4))
    End Sub

End Class
