Imports System.Runtime.Serialization

''' <summary>
''' The data that the program and the AttachService exchange. Each call sends one of these and gets
''' the service's copy back; HadDBError tells whether the service put an error in DBErrorMessage.
''' </summary>
Namespace Global.AttachmentObjects

    <DataContract>
    Public MustInherit Class AttachmentServiceData
        <DataMember> Public Property DBErrorMessage As String = ""

        Public ReadOnly Property HadDBError As Boolean
            Get
                Return Not String.IsNullOrEmpty(DBErrorMessage)
            End Get
        End Property
    End Class

    <DataContract>
    Public Class AttachmentLookupData
        Inherits AttachmentServiceData
        <DataMember> Public Property District As String = ""
        <DataMember> Public Property Year As String = ""
        <DataMember> Public Property AppID As String = ""
        <DataMember> Public Property DocumentType As String = ""
        <DataMember> Public Property Key As String = ""
        <DataMember> Public Property HasFiles As Boolean
        <DataMember> Public Property Attachment_DataSet As DataSet = NewAttachmentDataSet()

        ''' <summary>
        ''' The list of attachments: table "Table1" with the columns that the grid binds.
        ''' </summary>
        Private Shared Function NewAttachmentDataSet() As DataSet
            Dim table As New DataTable("Table1")
            For Each name In {"gDocType", "gDocID", "gDocDate", "gKey", "gDescription", "gFileType", "gUploadDate", "gTimesViewed", "gLastUser", "gLastUserDate", "gLastUserTime", "gDistrict", "gDeleted"}
                table.Columns.Add(name, If(name = "gDocID" OrElse name = "gTimesViewed", GetType(Integer), GetType(String)))
            Next
            Dim dataSet As New DataSet
            dataSet.Tables.Add(table)
            Return dataSet
        End Function
    End Class

    <DataContract>
    Public Class AttachmentsRetrieveFileData
        Inherits AttachmentServiceData
        <DataMember> Public Property District As String = ""
        <DataMember> Public Property DocID As String = ""
        <DataMember> Public Property ShowProgress As Boolean
        <DataMember> Public Property FileType As String = ""
        <DataMember> Public Property FileAsString As String = ""

        ''' <summary>
        ''' The name the file is saved under: DocID and file type, for example "10234.PDF".
        ''' </summary>
        Public Function GetFileName() As String
            Return DocID.Trim & "." & FileType.Trim
        End Function
    End Class

    ''' <summary>
    ''' An upload goes in three kinds of call: mModeClear starts it, mModeUpdate sends RecordCount
    ''' records of 132 characters in RecordValue, and mModeClose stores the attachment, the reply
    ''' holding its DocID in FileNumber. Each reply replaces the sender's copy, so the held content
    ''' travels with every call.
    ''' </summary>
    <DataContract>
    Public Class AttachmentsUploadFileData
        Inherits AttachmentServiceData

        Public Enum UpdateMode
            mModeClear
            mModeUpdate
            mModeClose
        End Enum

        <DataMember> Public Property Mode As UpdateMode
        <DataMember> Public Property District As String = ""
        <DataMember> Public Property Year As String = ""
        <DataMember> Public Property AppID As String = ""
        <DataMember> Public Property DocumentType As String = ""
        <DataMember> Public Property Key As String = ""
        <DataMember> Public Property Description As String = ""
        <DataMember> Public Property FileType As String = ""
        <DataMember> Public Property RecordCount As Integer
        <DataMember> Public Property RecordValue As String = ""
        <DataMember> Public Property FileNumber As String = ""

        <DataMember> Public Property FileAsString As String = ""

        ''' <summary>
        ''' The held content in pieces of 128 characters, the last one shorter.
        ''' </summary>
        Public ReadOnly Property RecordAsArray As String()
            Get
                Return LorroZo.WCFServices.Services.SplitStringIntoFixedSizeStringArray(FileAsString, 128)
            End Get
        End Property
    End Class

    <DataContract>
    Public Class AttachmentsDeleteFileData
        Inherits AttachmentServiceData
        <DataMember> Public Property DocID As String = ""
        <DataMember> Public Property PermanentlyDelete As Boolean
        <DataMember> Public Property UnDelete As Boolean
    End Class

    <DataContract>
    Public Class AttachmentsUpdateURLData
        Inherits AttachmentServiceData
        <DataMember> Public Property DocID As String = ""
        <DataMember> Public Property Desc As String = ""
        <DataMember> Public Property Path As String = ""
    End Class

    <DataContract>
    Public Class AttachmentsUpdateDescData
        Inherits AttachmentServiceData
        <DataMember> Public Property DocID As String = ""
        <DataMember> Public Property Description As String = ""
    End Class

End Namespace
