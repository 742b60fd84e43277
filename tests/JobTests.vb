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

    Private Shared _lastKey As Integer = 300000

    Private Shared Function NewKey() As String
        Return Threading.Interlocked.Increment(_lastKey).ToString()
    End Function

    ''' <summary>The main window on a key, as the start opens it.</summary>
    Private Shared Function OpenViewFiles(ByVal key As String, Optional ByVal docType As DocType = DocType.Requisition) As frmViewFiles
        CurrentKey = key
        CurrentDocType = docType
        Dim form As New frmViewFiles()
        form.Show()
        Ui.Pump()
        Return form
    End Function

    Private Shared Function Column(ByVal form As frmViewFiles, ByVal index As Integer) As List(Of String)
        Return form.grdMain.Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells(index).Value)).ToList()
    End Function

    ''' <summary>Attaches a file through the main window's Attach/Upload File, as a user does.</summary>
    Private Shared Sub AttachFile(ByVal ui As Ui, ByVal form As frmViewFiles, ByVal fileName As String)
        ui.FileToChoose = fileName
        ui.OnDialog = Sub(dialog) Ui.ClickWhenEnabled(CType(dialog, frmUploadFile).tsbSave)
        form.tsbImport.PerformClick()
        Ui.Pump()
    End Sub

    ''' <summary>Attaches a reference through the main window's Attach Reference.</summary>
    Private Shared Sub AttachReference(ByVal ui As Ui, ByVal form As frmViewFiles, ByVal reference As String, ByVal description As String)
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

    Private Shared Function TestFile(ByVal name As String, ByVal bytes() As Byte) As String
        Dim fileName As String = Path.Combine(ControlCenterFixture.WorkFolder, name)
        File.WriteAllBytes(fileName, bytes)
        Return fileName
    End Function

    ''' <summary>Every byte value, several times over, so that the upload goes in several batches.</summary>
    Private Shared Function AllBytes(ByVal length As Integer) As Byte()
        Return Enumerable.Range(0, length).Select(Function(i) CByte((i * 7) Mod 256)).ToArray()
    End Function

    <Fact>
    Public Sub StartOpensTheListOfTheKeyWithTheDistrictsNameInTheCaption()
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
                ' A second window on the same key lists what the first one attached.
                Assert.Equal({"Quote"}, Column(OpenViewFiles(key), 4))
            End Sub)
    End Sub

    <Fact>
    Public Sub UploadedFileComesBackByteForByteAndIsHandedToTheOpener()
        Ui.Run(
            Sub(ui)
                Dim form = OpenViewFiles(NewKey())
                Dim original() As Byte = AllBytes(20000)
                AttachFile(ui, form, TestFile("scan.jpg", original))
                Assert.StartsWith("Attachment was added. DOC ID: ", ui.Messages.Last())
                Dim docID As String = Column(form, 1).Single()
                Assert.Equal("JPG", Column(form, 5).Single())
                form.tsbDisplayFile.PerformClick()
                Ui.Pump(1000)
                Dim copy As String = Path.Combine(TELTANORGlobal.TELTANORPathDataQCCUser, "temp", docID & ".JPG")
                Assert.Equal(original, File.ReadAllBytes(copy))
                Assert.Contains(copy, File.ReadAllLines(ControlCenterFixture.OpenedList))
                ' Viewing again asks before overwriting; No opens the copy already there.
                ui.Answers.Enqueue(DialogResult.No)
                form.tsbDisplayFile.PerformClick()
                Assert.StartsWith("Overwrite aleady existing file?", ui.Messages.Last())
            End Sub)
    End Sub

End Class
