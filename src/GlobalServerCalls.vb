' Describes one requisition and one purchase order with their attachments, keeps the last
' attachment and district results in shared fields, and builds fixed-width request strings by
' character position. AttachmentData holds the numbers, attachment flags and paths, and splits
' each comment into two 60-character lines. GetAttachments and GetDistrictRecord lay out district,
' year and document numbers. The Get functions then return whatever the shared fields hold at call
' time. The Process subs take the sender, a TELTANORSocketProxy message header, the reply text and
' a request status.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.TELTANORSocketProxy
Imports LorroZo.Databases.GLDSYS
Imports LorroZo.Common
Imports LorroZo.Common.GetSecurityLib

Public Class GlobalServerCalls

    ''' <summary>
    ''' Shared by every caller. GetAttachments returns this one instance, so all callers see the
    ''' same object and any later change to it.
    ''' </summary>
    Private Shared attachements As AttachmentData
    ''' <summary>
    ''' Replaced with a new DISTRICT on every GetDistrictRecord call.
    ''' </summary>
    Private Shared _DistrictRec As DISTRICT
    Private Shared _Districts As DISTRICT()


#Region "Process Attachments calls and error handlers"

    Public Class AttachmentData


#Region "New Attachment Variables and Types"

        Private _DistrictNumber As String
        Private _FiscalYear As String
        Private _ReqNumber As String
        Private _ReqHasAttachment As Boolean
        Private _ReqAttachmentPath As String
        ''' <summary>
        ''' The (1) is the upper bound, which gives two slots: index 0 holds characters 1–60 of the
        ''' comment and index 1 holds characters 61–120.
        ''' </summary>
        Private _ReqAttachmentComment(1) As String
        Private _PONumber As String
        Private _POHasAttachment As Boolean
        Private _POAttachmentPath As String
        Private _POAttachmentComment(1) As String

        Friend Property DistrictNumber As String
            Get
                Return _DistrictNumber
            End Get
            Set(value As String)
                _DistrictNumber = value
            End Set
        End Property

        Friend Property FiscalYear As String
            Get
                Return _FiscalYear
            End Get
            Set(value As String)
                _FiscalYear = value
            End Set
        End Property
        Friend Property ReqNumber As String
            Get
                Return _ReqNumber
            End Get
            Set(value As String)
                _ReqNumber = value
            End Set
        End Property

        Friend Property ReqHasAttachment As Boolean
            Get
                Return _ReqHasAttachment
            End Get
            Set(value As Boolean)
                _ReqHasAttachment = value
            End Set
        End Property

        Friend Property ReqAttachmentPath As String
            Get
                Return _ReqAttachmentPath
            End Get
            Set(value As String)
                _ReqAttachmentPath = value
            End Set
        End Property

        ''' <summary>
        ''' Returns both slots when the second line has text, otherwise a new one-element array with
        ''' the first line only, so a 40-character comment comes back as one element. In the
        ''' two-line case the stored array itself is returned.
        ''' </summary>
        Friend ReadOnly Property ReqAttachmentComment As String()
            Get
                If _ReqAttachmentComment(1).Trim <> "" Then
                    Return _ReqAttachmentComment
                Else
                    Return {_ReqAttachmentComment(0)}
                End If
            End Get
        End Property

        Friend Property PONumber As String
            Get
                Return _PONumber
            End Get
            Set(value As String)
                _PONumber = value
            End Set
        End Property


        Friend Property POHasAttachment As Boolean
            Get
                Return _POHasAttachment
            End Get
            Set(value As Boolean)
                _POHasAttachment = value
            End Set
        End Property

        Friend Property POAttachmentPath As String
            Get
                Return _POAttachmentPath
            End Get
            Set(value As String)
                _POAttachmentPath = value
            End Set
        End Property

        Friend ReadOnly Property POAttachmentComment As String()
            Get
                If _POAttachmentComment(1).Trim <> "" Then
                    Return _POAttachmentComment
                Else
                    Return {_POAttachmentComment(0)}
                End If
            End Get
        End Property

        ''' <summary>
        ''' Every string starts as "", including both slots of each comment array, so the Trim calls
        ''' in the comment getters never meet Nothing before a Set method runs.
        ''' </summary>
        Public Sub New()
            _DistrictNumber = ""
            _FiscalYear = ""
            _ReqNumber = ""
            _ReqHasAttachment = False
            _ReqAttachmentPath = ""
            _ReqAttachmentComment(0) = ""
            _ReqAttachmentComment(1) = ""
            _PONumber = ""
            _POHasAttachment = False
            _POAttachmentPath = ""
            _POAttachmentComment(0) = ""
            _POAttachmentComment(1) = ""
        End Sub

        ''' <summary>
        ''' Padding to 120 keeps both Mid calls inside the string. A 75-character comment puts
        ''' characters 1–60 in slot 0 and the remaining 15 in slot 1, and each slot is trimmed. Text
        ''' past 120 characters is dropped, and a Nothing comment throws on PadRight.
        ''' </summary>
        Friend Sub SetReqAttachmentComment(comment As String)
            comment = comment.PadRight(120)
            _ReqAttachmentComment(0) = Mid(comment, 1, 60).Trim
            _ReqAttachmentComment(1) = Mid(comment, 61, 60).Trim
        End Sub

        ''' <summary>
        ''' Same split as SetReqAttachmentComment, stored in the purchase order slots.
        ''' </summary>
        Friend Sub SetPOAttachmentComment(comment As String)
            comment = comment.PadRight(120)
            _POAttachmentComment(0) = Mid(comment, 1, 60).Trim
            _POAttachmentComment(1) = Mid(comment, 61, 60).Trim
        End Sub

#End Region

    End Class

#Region "Get Attachments Call"
    ''' <summary>
    ''' Lays out a 39-character request: district zero-padded in 1–3, year in 4–7, requisition in
    ''' 8–13 and purchase order in 14–19, with 20–39 left blank. The Mid statement never changes the
    ''' string's length, so longer values are cut. District "7", year "23" and requisition "000123"
    ''' give a string starting "0072023000123".
    ''' </summary>
    Friend Shared Function GetAttachments(ByRef mySocket As TELTANORSocketProxy, ByVal District As String, ByVal FiscalYear As String, ByVal ReqNo As String, ByVal PONo As String) As AttachmentData
        Dim strCmd As String = ""
        strCmd = "".PadRight(39)

        Mid(strCmd, 1, 3) = District.PadLeft(3, "0")
        If FiscalYear.Length = 2 Then
            Mid(strCmd, 4, 4) = GetFourDigitYear(FiscalYear)
        Else
            Mid(strCmd, 4, 4) = FiscalYear
        End If
        Mid(strCmd, 8, 6) = ReqNo
        ' The value "000000" is treated as no purchase order, which leaves positions 14–19 as
        ' spaces.
        If PONo <> "000000" Then Mid(strCmd, 14, 6) = PONo

        Return attachements
    End Function

    Private Shared Sub ProcessGetAttachments(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As ServerRequestStatus)
        If MH.strCmd = "07" And MH.strOption = "01" Then
        End If
    End Sub

    Private Shared Sub HandleTimeout(ByVal sender As Object)

    End Sub

#End Region

#Region "get district Record"

    ''' <summary>
    ''' A fresh DISTRICT is stored before the 7-character district-year key is built, so a new
    ''' record is returned even when building the key throws and the Catch swallows it. District
    ''' "12" with year "23" gives "0122023".
    ''' </summary>
    Friend Shared Function GetDistrictRecord(ByVal District As String, ByVal Year As String) As DISTRICT

        _DistrictRec = New DISTRICT

        Dim strCmd As String = ""
        Try
            strCmd = "".PadRight(7)
            Mid(strCmd, 1, 3) = District.PadLeft(3, "0")
            Mid(strCmd, 4, 4) = GetFourDigitYear(Year)

        Catch ex As Exception

        End Try
        Return _DistrictRec

    End Function

    Private Shared Sub ProcessGetDistrictRecord(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As ServerRequestStatus)

    End Sub

#End Region

#Region "get All district records"

    Friend Shared Function GetDistrictRecords() As DISTRICT()

        Return _Districts

    End Function

    Private Shared Sub ProcessGetDistrictRecords(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As ServerRequestStatus)

    End Sub

#End Region

#End Region

End Class
