' Gathers app-wide state and helpers for the attachment screens: the current district, year,
' application and document type, plus formatting, date, splitting and logging routines.
' GetCurrentDocType and GetCurrentAppID turn the shared CurrentDocType and CurrentAppId into short
' codes through the two mapping functions, so those fields must be set first. Name lookups and
' GetFormCaption go through ServiceProxy and CoreRoutines. AddToLog writes numbered, timestamped
' lines to a per-run file under APPDATA, but only while a marker file exists there.
Imports LorroZo.Common
Imports LorroZo.Common.GetSecurityLib
Imports LorroZo.TELTANORNetBase
Imports LorroZo.GUI.Controls
Imports System.Threading

Public Module modGlobal

    Friend __globalSecurityFlag As String

    Friend __UseQSSPDFReader As Boolean
    ''' <summary>
    ''' Read by GetCurrentAppID and GetCurrentDocType, which map whatever these hold at call time.
    ''' </summary>
    Friend CurrentAppId As IAttachService.AttachmentAppID
    Friend CurrentDocType As IAttachService.AttachmentDocType

    Friend CurrentDistRecordName As String = "Test Dist"
    Friend CurrentDistRecord As Databases.GLDSYS.DISTRICT = Nothing
    Friend CallingAppName As String = String.Empty
    Friend CurrentKey As String = ""
    Friend CurrentDistrict As String = ""
    Friend CurrentYear As String = ""
    Friend CurrentAttachmentIndex As Integer = -1
    Friend pdfReader As New QSSPDFReader
    Friend Const teltanorPath As String = "C:\TELTANOR\QSSCONTROLCENTER\"
    Friend glngLogFile As Integer
    Friend glngloggingLevel As Integer

    ''' <summary>
    ''' Win32 show-window value for a normal window, passed as nShowCmd to ShellExecuteA.
    ''' </summary>
    Friend Const SW_SHOWNORMAL As Integer = 1
    ''' <summary>
    ''' Ansi makes the string arguments marshal as ANSI. ShellExecute reports success with a return
    ''' value above 32.
    ''' </summary>
    Friend Declare Ansi Function ShellExecuteA Lib "shell32.dll" (ByVal hWnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr

    ''' <summary>
    ''' Megabytes are bytes divided by 1024², and gigabytes take over once that reaches 1024. So
    ''' 1,572,864 bytes give "1.50 MB" and 2,147,483,648 bytes give "2.00 GB". Values under a
    ''' megabyte still show in MB, so 500 bytes read "0.00 MB".
    ''' </summary>
    Public Function GetFileSizeString(byteCount As Long) As String
        On Error Resume Next
        ' Fallback text that stays only if a later line raises an error, which On Error Resume
        ' Next skips past.
        GetFileSizeString = byteCount.ToString & " bytes"

        Dim MB As Decimal = byteCount / (1024 ^ 2)
        Dim GB As Decimal = Nothing
        If MB >= 1024 Then GB = MB / 1024

        If GB > 0 Then
            GetFileSizeString = GB.ToString("#0.00") & " GB"
        Else
            GetFileSizeString = MB.ToString("#0.00") & " MB"
        End If
    End Function

    ''' <summary>
    ''' Whole seconds and whole minutes, the remainders dropped. For example, 150000 ms is 150 s,
    ''' which gives "2 min(s) 30 sec(s)", and 90000 ms gives "1 min(s) 30 sec(s)". Minutes appear
    ''' only above 60 seconds, so 60000 ms shows "60 sec(s)".
    ''' </summary>
    Public Function GetTimeElapsedFromMilliSeconds(ms As Long) As String
        On Error Resume Next
        ' Same fallback pattern: the "ms" text survives only if an error stops the reassignment
        ' below.
        GetTimeElapsedFromMilliSeconds = ms.ToString() & " ms"

        Dim sec As Long = ms \ 1000
        Dim min As Integer = Nothing
        If sec > 60 Then
            min = sec \ 60
            sec = sec Mod 60
        End If

        If min > 0 Then
            GetTimeElapsedFromMilliSeconds = min.ToString & " min(s) " & sec.ToString & " sec(s)"
        Else
            GetTimeElapsedFromMilliSeconds = sec.ToString & " sec(s)"
        End If

    End Function

    Public Function CurrentPerpayDistRecordName(ByVal Dist As String) As String
        Return ServiceProxy.CurrentPerpayDistRecordName(Dist)
    End Function

    Public Function CurrentGLDSYSDistRecordName(ByVal Dist As String, ByVal Year As String) As String
        Return ServiceProxy.CurrentGLDSYSDistRecordName(Dist, Year)
    End Function

    ''' <summary>
    ''' Keeps the trailing backslash, and returns an empty string if building the path throws.
    ''' </summary>
    Private Function GetLogPath() As String
        Dim filePath As String = String.Empty
        Try
            Dim appPath As String
            appPath = Environment.GetEnvironmentVariable("APPDATA") + "\teltanor\log\"
            filePath = appPath
        Catch ex As Exception
        End Try
        Return filePath
    End Function

    ''' <summary>
    ''' One lock for every AddToLog call, so entries from different threads are written one at a
    ''' time and the static counter never skips or repeats a number.
    ''' </summary>
    Private _logFileLock As New Object

    ''' <summary>
    ''' strText is ByRef, so after the call the caller's variable holds the stamped line, not the
    ''' original text. The check for LOGGINGON.txt runs on each call, so creating or deleting that
    ''' file switches logging on or off while the program runs.
    ''' </summary>
    Friend Sub AddToLog(ByRef strText As String)

        Dim doLogging As Boolean = System.IO.File.Exists(Environment.GetEnvironmentVariable("APPDATA") + "\teltanor\log\LOGGINGON.txt")
        If doLogging = False Then Exit Sub

        Dim lockWasTaken As Boolean = False
        Try
            ' Passing lockWasTaken lets the Finally release the lock only when it was actually
            ' acquired, even if Enter is interrupted.
            Monitor.Enter(_logFileLock, lockWasTaken)

            ' Static locals keep their values for the whole process, so every entry in one run
            ' goes to the same file and numbering continues from the last entry.
            Static LogFile As String = ""
            Static LogCounter As Integer

            If LogFile.Length() < 1 Then
                ' The file name is fixed on the first logged call as the assembly name, the date
                ' as yyyyMMdd and the time as HHmmss, so each new run starts a new file.
                Dim dtString = DateTime.Today.Year & Format(DateTime.Today.Month, "00") & Format(DateTime.Today.Day, "00")
                Dim tmString = Format(DateTime.Now.Hour, "00") + Format(DateTime.Now.Minute, "00") + Format(DateTime.Now.Second, "00")
                LogFile = My.Application.Info.AssemblyName & "_" & dtString & "_" & tmString & ".log"
            End If
            Dim logFolder As String = GetLogPath()

            If Not System.IO.Directory.Exists(logFolder) Then
                System.IO.Directory.CreateDirectory(logFolder)
            End If

            ' Joins folder and file name with no separator, relying on the trailing backslash from
            ' GetLogPath.
            logFolder += LogFile
            LogCounter += 1
            ' Each line reads yyMMdd-HHmmss.fff, then <L> and the counter padded to eight digits,
            ' then <M> and the text. The 42nd entry therefore carries "<L>00000042<M>".
            strText = Format(Now(), "yyMMdd") & "-" & Format(Now(), "HHmmss.fff") & "<L>" & LogCounter.ToString("D8") & "<M>" & strText

            If Not System.IO.File.Exists(logFolder) Then
                ' Create a file to write to.
                Using sw As System.IO.StreamWriter = System.IO.File.CreateText(logFolder)
                    sw.WriteLine(strText)
                End Using
            Else
                ' This text is always added, making the file longer over time
                ' if it is not deleted.
                Using sw As System.IO.StreamWriter = System.IO.File.AppendText(logFolder)
                    sw.WriteLine(strText)
                End Using

            End If
        Catch e As Exception

        Finally
            If lockWasTaken Then
                Monitor.Exit(_logFileLock)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Treats three values as empty dates: the sentinel literal, Nothing (which for a Date is its
    ''' default value) and the date picker's ZERO_DATE.
    ''' </summary>
    Public Function isZeroDate(ByVal myDate As Date) As Boolean
        isZeroDate = False
        If myDate = #12/31/1899# Or myDate = Nothing Or myDate = TELTANORDateTimePicker2.ZERO_DATE Then
            isZeroDate = True
        Else
            isZeroDate = False
        End If
    End Function

    ''' <summary>
    ''' Any text that IsDate rejects, an empty string included, counts as a zero date. Parseable
    ''' text is checked by the Date overload.
    ''' </summary>
    Public Function isZeroDate(ByVal myString As String) As Boolean
        Dim myDate As Date

        Try
            If IsDate(myString) Then
                myDate = CDate(myString)
            Else
                Return True
            End If
        Catch ex As Exception
            Return True
        End Try

        Return isZeroDate(myDate)

    End Function

    ''' <summary>
    ''' Passes through to CoreRoutines.getFullYear, and returns Nothing instead of throwing when
    ''' that call fails.
    ''' </summary>
    Friend Function getFullYear(ByVal value As String) As String
        Try
            getFullYear = CoreRoutines.getFullYear(value)
        Catch ex As Exception
            getFullYear = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The same sentinel date that isZeroDate tests becomes ten spaces. That is the width of
    ''' "MM/dd/yyyy", so fixed-width output keeps its columns.
    ''' </summary>
    Friend Function getMMDDYYYYDateFromDate(ByVal theDate As Date) As String
        If theDate.CompareTo(#12/31/1899#) = 0 Then
            getMMDDYYYYDateFromDate = Space(10)
        Else
            getMMDDYYYYDateFromDate = theDate.ToString("MM/dd/yyyy")
        End If
    End Function

    ''' <summary>
    ''' Picks the century from the first digit of a two-digit year, so "23" gives "2023" and "87"
    ''' gives "1987". Val of a non-digit or empty start is 0, so such input gets "20" in front.
    ''' </summary>
    Friend Function GetFourDigitYear(ByVal Year As String) As String
        If Val(Mid(Year, 1, 1)) < 5 Then
            GetFourDigitYear = "20" & Year
        Else
            GetFourDigitYear = "19" & Year
        End If
    End Function

    ''' <summary>
    ''' Cuts each buffer into RecordLen slices and keeps those whose first character is not a space,
    ''' appending them in order across all buffers. When every slice begins with text, a
    ''' 300-character buffer with RecordLen 100 yields records starting at positions 1, 101 and 201.
    ''' Returns Nothing if no record is kept.
    ''' </summary>
    Public Function SplitRecords(ByVal RecordBuffers() As String, ByVal RecordLen As Integer) As String()
        Dim Index As Integer = 0
        Dim Records() As String = Nothing

        For RecordBufferIndex As Integer = LBound(RecordBuffers) To UBound(RecordBuffers)

            Dim ByteIndex As Integer = 1

            For RecordCount As Integer = 0 To CInt(RecordBuffers(RecordBufferIndex).Length / RecordLen) - 1
                If RecordBuffers(RecordBufferIndex).Substring(ByteIndex - 1, 1) <> Space(1) Then
                    Index += 1
                    ' ReDim Preserve grows the array by one slot for each kept record and copies
                    ' the existing elements each time.
                    ReDim Preserve Records(Index - 1)
                    Records(Index - 1) = Mid(RecordBuffers(RecordBufferIndex), ByteIndex, RecordLen)
                    ByteIndex += RecordLen
                End If
            Next

        Next

        Return Records

    End Function

    ''' <summary>
    ''' Splits text into pieces of theSize characters, with the last piece holding what remains:
    ''' "ABCDEFG" with size 3 gives "ABC", "DEF" and "G". Nothing returns Nothing. A size of 0, or
    ''' one at least as long as the text, returns the whole text as a single element.
    ''' </summary>
    Friend Function SplitStringIntoFixedSizeStringArray(ByVal theString As String, ByVal theSize As Integer) As String()

        If theString Is Nothing Then Return Nothing
        If theSize = 0 Then Return {theString}
        If theSize >= theString.Length Then Return {theString}

        Dim Records() As String = Nothing
        ' Ceiling counts a partial last piece, so 7 / 3 (about 2.33) becomes 3 pieces.
        Dim index As Integer = Math.Ceiling(theString.Length / theSize)

        Dim size As Integer = theString.Length
        ReDim Records(index - 1)

        Dim temp As Integer = 0
        For recordIndex As Integer = 0 To index - 1
            ' Only the final piece can be shorter, so it takes Substring from temp to the end
            ' instead of a fixed length.
            If (size - temp) >= theSize Then
                Records(recordIndex) = theString.Substring(temp, theSize)
            Else
                Records(recordIndex) = theString.Substring(temp)
            End If
            temp += theSize
        Next
        Return Records

    End Function

    Public Sub SetFormDisplayStatus(theForm As Form, theMessage As String)
        TELTANORStatusStripManager.setStatusMessage(theForm, theMessage)
    End Sub

    ''' <summary>
    ''' Maps each byte to one character with Chr, so bytes above 127 follow the system's ANSI code
    ''' page rather than UTF-8. A Nothing array gives an empty string, because the length used is 0.
    ''' </summary>
    Public Function ByteArrayToString(ByVal byteArray() As Byte) As String

        Try
            Dim bufferSize As Integer = If(byteArray Is Nothing, 0, byteArray.Length)
            If byteArray Is Nothing Then Return New String(Space(1), bufferSize)

            Dim bytesAsCharArray As New System.Text.StringBuilder()
            For Each currentByte As Byte In byteArray
                bytesAsCharArray.Append(Chr(currentByte))
            Next
            Return bytesAsCharArray.ToString()
        Catch ex As Exception
            ' Shows the error in a message box and then rethrows it as an ApplicationException, so
            ' callers still see the failure.
            MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

    End Function

    Public Function GetCurrentDocType() As String
        Return GetDocTypeCode(CurrentDocType)
    End Function

    ''' <summary>
    ''' NotSpecified and any value not listed return an empty string. Because of the Case Else, the
    ''' "Unspecified" starting value is never returned.
    ''' </summary>
    Public Function GetDocTypeCode(ByVal docType As IAttachService.AttachmentDocType) As String
        Dim x As String = "Unspecified"
        Select Case docType
            Case IAttachService.AttachmentDocType.ChangeOrder
                x = "CM"
            Case IAttachService.AttachmentDocType.LegalBid
                x = "LB"
            Case IAttachService.AttachmentDocType.Clearances
                x = "CL"
            Case IAttachService.AttachmentDocType.Payment
                x = "PM"
            Case IAttachService.AttachmentDocType.Voucher
                x = "PV"
            Case IAttachService.AttachmentDocType.PO
                x = "PO"
            Case IAttachService.AttachmentDocType.Requisition
                x = "REQ"
            Case IAttachService.AttachmentDocType.Receiving_Damage
                x = "RC"
            Case IAttachService.AttachmentDocType.Error_Payment
                x = "EP"
            Case IAttachService.AttachmentDocType.Time_Cards
                x = "TC"
            Case IAttachService.AttachmentDocType.NotSpecified
                x = ""
            Case IAttachService.AttachmentDocType.Contract
                x = "CNTRCT"
            Case IAttachService.AttachmentDocType.Other
                x = "OTHER"
            Case IAttachService.AttachmentDocType.W9
                x = "W9"
            Case IAttachService.AttachmentDocType.BudgetAmendment
                x = "BA"
            Case IAttachService.AttachmentDocType.Fees
                x = "FA"
            Case IAttachService.AttachmentDocType.SaleAmendment
                x = "SA"
            Case IAttachService.AttachmentDocType.BudgetInvoice
                x = "BI"
            Case IAttachService.AttachmentDocType.BudgetOrder
                x = "BO"
            Case IAttachService.AttachmentDocType.CashInvoice
                x = "CI"
            Case IAttachService.AttachmentDocType.CreditMemo
                x = "CR"
            Case IAttachService.AttachmentDocType.Invoice
                x = "IS"
            Case IAttachService.AttachmentDocType.SalesOrder
                x = "SO"
            Case IAttachService.AttachmentDocType.SalesReturn
                x = "SR"
            Case IAttachService.AttachmentDocType.Stock
                x = "SK"
            Case IAttachService.AttachmentDocType.Deposit
                x = "DC"
            Case IAttachService.AttachmentDocType.JournalEntry
                x = "JE"
            Case IAttachService.AttachmentDocType.FixedAssets
                x = "TF"
            Case IAttachService.AttachmentDocType.TimeCard
                x = "TV"
            Case IAttachService.AttachmentDocType.Paycheck
                x = "TP"
            Case IAttachService.AttachmentDocType.GLQuery
                x = "TQ"
            Case IAttachService.AttachmentDocType.ExpOfRev
                x = "001001"
            Case IAttachService.AttachmentDocType.CashFlow
                x = "001002"
            Case IAttachService.AttachmentDocType.BalanceSheet
                x = "001003"
            Case Else
                x = ""
        End Select
        Return x
    End Function

    Public Function GetCurrentAppID() As String
        Return GetAppIDCode(CurrentAppId)
    End Function

    ''' <summary>
    ''' There is no Case Else here, unlike in GetDocTypeCode, so Retirement, Benefits and any other
    ''' unlisted ID return "Unspecified".
    ''' </summary>
    Public Function GetAppIDCode(ByVal appID As IAttachService.AttachmentAppID) As String
        Dim x As String = "Unspecified"
        Select Case appID
            Case IAttachService.AttachmentAppID.Accounts_Payable
                x = "APY"
            Case IAttachService.AttachmentAppID.Vendors
                x = "VND"
            Case IAttachService.AttachmentAppID.G_LedgerFAA
                x = "FAS"
            Case IAttachService.AttachmentAppID.G_LedgerSTARS
                x = "STRS"
            Case IAttachService.AttachmentAppID.GeneralLedger
                x = "GL"
            Case IAttachService.AttachmentAppID.Payroll
                x = "PR"
        End Select
        Return x
    End Function

    ''' <summary>
    ''' Accounts_Payable uses the passed year, while Vendors and the ledger IDs use
    ''' TELTANORClass.UserYear. Payroll, Retirement and Benefits take their name from PERPAY without
    ''' a year. Unlisted IDs leave the caption unchanged.
    ''' </summary>
    Public Sub GetFormCaption(ByVal _AppId As IAttachService.AttachmentAppID, ByVal _Form As Form, ByVal _District As String, ByVal _Year As String)
        Try
            Select Case _AppId
                Case IAttachService.AttachmentAppID.Accounts_Payable
                    Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, _Year), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.Vendors
                    Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, TELTANORClass.UserYear), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.Payroll
                    Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.Retirement
                    Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.Benefits
                    Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.G_LedgerFAA
                    Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, TELTANORClass.UserYear), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.G_LedgerSTARS
                    Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, TELTANORClass.UserYear), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.GeneralLedger
                    Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, TELTANORClass.UserYear), "TELTANOR/OASIS")
            End Select
        Catch ex As Exception
            ' If a name lookup throws, a caption is still set, with "NO NAME" in place of the
            ' district name.
            Call CoreRoutines.SetupFormCaption(_Form, "Manage Attachments", _District & " - NO NAME", "TELTANOR/OASIS")
        End Try

    End Sub


End Module
