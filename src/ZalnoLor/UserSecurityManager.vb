' Loads the current user's attachment and district permissions from text records fetched through
' GetUsersec and exposes them as shared flags and sizes. Each nested class fetches its records in
' its shared constructor, the first time any of its shared members is used, and keeps the parsed
' values in shared fields; nothing here reloads them. USERSEC_ATTACH and USERSEC_ATTFS build one
' key per two-letter code by prefixing ATTCH or ATTFS, pad each record to 72 characters and read
' fixed positions from it. USERSEC_ATCHSU reads one Y/N character, and USERSEC_CHGDIS merges two
' records into a 99-character map indexed by district number. Parse errors inside the parsers are
' swallowed, so a bad field leaves that field's default in place.
Imports System.Security
Imports LorroZo.WCFServices.Services.ServiceEnumerations

Namespace ZalnoLor
''' <summary>
''' Holds the permission classes as nested types. The outer class itself only forwards record
''' lookups, and every nested class calls GetUsersec from its shared constructor.
''' </summary>
Friend Class UserSecurityManager

    ''' <summary>
    ''' The key goes straight to ServiceProxy.GetUsersec and the string comes back unchanged.
    ''' Callers in this file pad the result before slicing it, and PadRight on a Nothing result
    ''' would throw in the caller, not here.
    ''' </summary>
    Friend Shared Function GetUsersec(ByVal usersecKey As String) As String
        Return ServiceProxy.GetUsersec(usersecKey)
    End Function

    ''' <summary>
    ''' For each two-letter code, holds the three one-character flags from that code's ATTCH record
    ''' and derives from the first one whether the area is viewable, whether it is view-only, and
    ''' whether attachments are enabled at all. Processing flag '1' means viewable and view-only.
    ''' '2' means viewable and not view-only. Any other value, including an unset field, means not
    ''' viewable and view-only.
    ''' </summary>
    Friend Class USERSEC_ATTACH

        ''' <summary>
        ''' Scratch holder reused for every record in turn. It is set to Nothing before each fetch,
        ''' so a failed fetch cannot leave the previous code's text to be parsed as the next code's.
        ''' </summary>
        Private Shared _theBuffer As String

        ''' <summary>
        ''' The three fields of a code come from characters 1, 2 and 3 of its padded record, in that
        ''' order. They stay Nothing when the record is blank or its fetch failed. The processing
        ''' flag is the one the properties below compare with '1' and '2'.
        ''' </summary>
        Private Shared _RQProcessingFlag As String
        Private Shared _RQTermEm As String
        Private Shared _RQDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHPO. Read by AttachmentsEnabled, POViewOnly and POVeiwable.
        ''' </summary>
        Private Shared _POProcessingFlag As String
        Private Shared _POTermEm As String
        Private Shared _PODeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHPM. Read by AttachmentsEnabled, PMViewOnly and PMVeiwable.
        ''' </summary>
        Private Shared _PMProcessingFlag As String
        Private Shared _PMTermEm As String
        Private Shared _PMDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHVN. The properties that read it are named VenViewOnly and VenVeiwable,
        ''' not VN, and AttachmentsEnabled also reads it.
        ''' </summary>
        Private Shared _VNProcessingFlag As String
        Private Shared _VNTermEm As String
        Private Shared _VNDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHPV. Read by AttachmentsEnabled, PVViewOnly and PVVeiwable.
        ''' </summary>
        Private Shared _PVProcessingFlag As String
        Private Shared _PVTermEm As String
        Private Shared _PVDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHTC. Read by AttachmentsEnabled, TCViewOnly and TCVeiwable.
        ''' </summary>
        Private Shared _TCProcessingFlag As String
        Private Shared _TCTermEm As String
        Private Shared _TCDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHCM. Read by AttachmentsEnabled, CMViewOnly and CMVeiwable.
        ''' </summary>
        Private Shared _CMProcessingFlag As String
        Private Shared _CMTermEm As String
        Private Shared _CMDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHRC. Read by AttachmentsEnabled, RCViewOnly and RCVeiwable.
        ''' </summary>
        Private Shared _RCProcessingFlag As String
        Private Shared _RCTermEm As String
        Private Shared _RCDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHEP. Read by AttachmentsEnabled, EPViewOnly and EPVeiwable.
        ''' </summary>
        Private Shared _EPProcessingFlag As String
        Private Shared _EPTermEm As String
        Private Shared _EPDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHCL. Read by AttachmentsEnabled, CLViewOnly and CLVeiwable.
        ''' </summary>
        Private Shared _CLProcessingFlag As String
        Private Shared _CLTermEm As String
        Private Shared _CLDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHLB. Read by AttachmentsEnabled, LBViewOnly and LBVeiwable.
        ''' </summary>
        Private Shared _LBProcessingFlag As String
        Private Shared _LBTermEm As String
        Private Shared _LBDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHBA. Read by AttachmentsEnabled, BAViewOnly and BAVeiwable.
        ''' </summary>
        Private Shared _BAProcessingFlag As String
        Private Shared _BATermEm As String
        Private Shared _BADeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHFA. Read by AttachmentsEnabled, FAViewOnly and FAVeiwable.
        ''' </summary>
        Private Shared _FAProcessingFlag As String
        Private Shared _FATermEm As String
        Private Shared _FADeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHSA. Read by SAViewOnly and SAVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _SAProcessingFlag As String
        Private Shared _SATermEm As String
        Private Shared _SADeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHBI. Read by BIViewOnly and BIVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _BIProcessingFlag As String
        Private Shared _BITermEm As String
        Private Shared _BIDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHBO. Read by BOViewOnly and BOVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _BOProcessingFlag As String
        Private Shared _BOTermEm As String
        Private Shared _BODeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHCI. Read by CIViewOnly and CIVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _CIProcessingFlag As String
        Private Shared _CITermEm As String
        Private Shared _CIDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHCR. Read by CRViewOnly and CRVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _CRProcessingFlag As String
        Private Shared _CRTermEm As String
        Private Shared _CRDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHIS. Read by ISViewOnly and ISVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _ISProcessingFlag As String
        Private Shared _ISTermEm As String
        Private Shared _ISDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHSO. Read by SOViewOnly and SOVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _SOProcessingFlag As String
        Private Shared _SOTermEm As String
        Private Shared _SODeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHSR. Read by SRViewOnly and SRVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _SRProcessingFlag As String
        Private Shared _SRTermEm As String
        Private Shared _SRDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHSK. Read by SKViewOnly and SKVeiwable, but not by AttachmentsEnabled.
        ''' </summary>
        Private Shared _SKProcessingFlag As String
        Private Shared _SKTermEm As String
        Private Shared _SKDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHDC. Read by AttachmentsEnabled, DCViewOnly and DCVeiwable.
        ''' </summary>
        Private Shared _DCProcessingFlag As String
        Private Shared _DCTermEm As String
        Private Shared _DCDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHJE. Read by AttachmentsEnabled, JEViewOnly and JEVeiwable.
        ''' </summary>
        Private Shared _JEProcessingFlag As String
        Private Shared _JETermEm As String
        Private Shared _JEDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHTF. Read by AttachmentsEnabled, TFViewOnly and TFVeiwable.
        ''' </summary>
        Private Shared _TFProcessingFlag As String
        Private Shared _TFTermEm As String
        Private Shared _TFDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHTV. Read by AttachmentsEnabled, TVViewOnly and TVVeiwable.
        ''' </summary>
        Private Shared _TVProcessingFlag As String
        Private Shared _TVTermEm As String
        Private Shared _TVDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHTP. Read by AttachmentsEnabled, TPViewOnly and TPVeiwable.
        ''' </summary>
        Private Shared _TPProcessingFlag As String
        Private Shared _TPTermEm As String
        Private Shared _TPDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHTQ. Read by AttachmentsEnabled, TQViewOnly and TQVeiwable.
        ''' </summary>
        Private Shared _TQProcessingFlag As String
        Private Shared _TQTermEm As String
        Private Shared _TQDeleteFlag As String

        ''' <summary>
        ''' Filled from ATTCHHR. Read by AttachmentsEnabled, HRViewOnly and HRVeiwable.
        ''' </summary>
        Private Shared _HRProcessingFlag As String
        Private Shared _HRTermEm As String
        Private Shared _HRDeleteFlag As String

        ''' <summary>
        ''' Private, so the class cannot be instantiated from outside and all access goes through
        ''' shared members.
        ''' </summary>
        Private Sub New()

        End Sub

        ''' <summary>
        ''' Runs once, before the first use of any shared member. The records are therefore fetched
        ''' lazily, once per process, and a permission changed at the source later is not seen by
        ''' this class.
        ''' </summary>
        Shared Sub New()
            Initialize()
        End Sub

        ''' <summary>
        ''' For each code in turn, fetches the ATTCH record, pads it and hands it to that code's
        ''' parser. Each parser writes only its own code's fields, so the order of the steps does
        ''' not change the result, and a failure in one step does not disturb the fields of any
        ''' other code.
        ''' </summary>
        Private Shared Sub Initialize()

            ' On Error Resume Next resumes at the statement after the one that failed. If a fetch
            ' or its PadRight throws, the assignment is skipped and the parser call after it still
            ' runs, so one missing record does not stop the rest from loading.
            On Error Resume Next
            ' SetDefaults has an empty body, so any field no parser sets keeps its Nothing
            ' default.
            SetDefaults()

            ' For the first code this only restates the initial value. The same reset before each
            ' later fetch is what keeps an earlier record from leaking forward.
            _theBuffer = Nothing
            ' Padding to 72 characters keeps the parser's three Substring reads in range. For
            ' example, a raw record "2" becomes "2" followed by 71 spaces, giving processing flag
            ' '2' and a space for the other two flags.
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHRQ").PadRight(72, " "c)
            RQFromString(_theBuffer)

            ' If this fetch throws, or returns Nothing so that PadRight throws, _theBuffer stays
            ' Nothing here. POFromString then takes its blank-input exit instead of parsing the
            ' ATTCHRQ text again.
            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHPO").PadRight(72, " "c)
            POFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHPM").PadRight(72, " "c)
            PMFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHVN").PadRight(72, " "c)
            VNFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHPV").PadRight(72, " "c)
            PVFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHTC").PadRight(72, " "c)
            TCFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHCM").PadRight(72, " "c)
            CMFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHRC").PadRight(72, " "c)
            RCFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHEP").PadRight(72, " "c)
            EPFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHCL").PadRight(72, " "c)
            CLFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHLB").PadRight(72, " "c)
            LBFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHBA").PadRight(72, " "c)
            BAFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHFA").PadRight(72, " "c)
            FAFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHSA").PadRight(72, " "c)
            SAFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHBI").PadRight(72, " "c)
            BIFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHBO").PadRight(72, " "c)
            BOFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHCI").PadRight(72, " "c)
            CIFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHCR").PadRight(72, " "c)
            CRFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHIS").PadRight(72, " "c)
            ISFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHSO").PadRight(72, " "c)
            SOFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHSR").PadRight(72, " "c)
            SRFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHSK").PadRight(72, " "c)
            SKFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHDC").PadRight(72, " "c)
            DCFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHJE").PadRight(72, " "c)
            JEFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHTF").PadRight(72, " "c)
            TFFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHTV").PadRight(72, " "c)
            TVFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHTP").PadRight(72, " "c)
            TPFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHTQ").PadRight(72, " "c)
            TQFromString(_theBuffer)

            _theBuffer = Nothing
            ' Last record in the sequence. A failure here is skipped like the others, and
            ' Initialize ends normally.
            _theBuffer = UserSecurityManager.GetUsersec("ATTCHHR").PadRight(72, " "c)
            HRFromString(_theBuffer)

        End Sub

        ''' <summary>
        ''' Empty, and called before any record is parsed. Any defaults placed here would be
        ''' overridden wherever a record loads.
        ''' </summary>
        Private Shared Sub SetDefaults()

        End Sub

        ''' <summary>
        ''' Splits the ATTCHTV record into its processing, TermEm and delete flags. A record that is
        ''' Nothing, empty or all spaces exits before any assignment, so the TV fields stay Nothing,
        ''' which the TV properties treat as not viewable and view-only. The Catch swallows any
        ''' exception, so a malformed record cannot break the caller's sequence.
        ''' </summary>
        Private Shared Sub TVFromString(ByVal theString As String)
            Try
                ' Trim returns an empty string for Nothing, so a failed fetch and an all-space
                ' record both take this exit.
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _TVProcessingFlag = theString.Substring(0, 1)
                _TVTermEm = theString.Substring(1, 1)
                _TVDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Same three-position split as TVFromString, applied to the ATTCHTF record and the TF
        ''' fields.
        ''' </summary>
        Private Shared Sub TFFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _TFProcessingFlag = theString.Substring(0, 1)
                _TFTermEm = theString.Substring(1, 1)
                _TFDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Reads characters 1, 2 and 3 of the ATTCHJE record into the JE processing, TermEm and
        ''' delete flags. A blank record leaves them Nothing.
        ''' </summary>
        Private Shared Sub JEFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _JEProcessingFlag = theString.Substring(0, 1)
                _JETermEm = theString.Substring(1, 1)
                _JEDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHDC record into the DC flags. Only the first character affects
        ''' DCViewOnly, DCVeiwable and AttachmentsEnabled.
        ''' </summary>
        Private Shared Sub DCFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _DCProcessingFlag = theString.Substring(0, 1)
                _DCTermEm = theString.Substring(1, 1)
                _DCDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHFA record into the FA flags. For example, "1  " sets the processing flag
        ''' to '1', so FA becomes viewable but view-only.
        ''' </summary>
        Private Shared Sub FAFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _FAProcessingFlag = theString.Substring(0, 1)
                _FATermEm = theString.Substring(1, 1)
                _FADeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHBA record into the BA flags. A blank record leaves BA not viewable.
        ''' </summary>
        Private Shared Sub BAFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _BAProcessingFlag = theString.Substring(0, 1)
                _BATermEm = theString.Substring(1, 1)
                _BADeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHRQ record into the RQ flags, which ReqViewOnly and ReqVeiwable read.
        ''' </summary>
        Private Shared Sub RQFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _RQProcessingFlag = theString.Substring(0, 1)
                _RQTermEm = theString.Substring(1, 1)
                _RQDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHRC record into the RC flags, using the same positions as the other
        ''' parsers.
        ''' </summary>
        Private Shared Sub RCFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _RCProcessingFlag = theString.Substring(0, 1)
                _RCTermEm = theString.Substring(1, 1)
                _RCDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHEP record into the EP flags. Any exception is swallowed and leaves
        ''' whatever was already assigned.
        ''' </summary>
        Private Shared Sub EPFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _EPProcessingFlag = theString.Substring(0, 1)
                _EPTermEm = theString.Substring(1, 1)
                _EPDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHCL record into the CL flags.
        ''' </summary>
        Private Shared Sub CLFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _CLProcessingFlag = theString.Substring(0, 1)
                _CLTermEm = theString.Substring(1, 1)
                _CLDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHLB record into the LB flags.
        ''' </summary>
        Private Shared Sub LBFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _LBProcessingFlag = theString.Substring(0, 1)
                _LBTermEm = theString.Substring(1, 1)
                _LBDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHTC record into the TC flags.
        ''' </summary>
        Private Shared Sub TCFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _TCProcessingFlag = theString.Substring(0, 1)
                _TCTermEm = theString.Substring(1, 1)
                _TCDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHCM record into the CM flags.
        ''' </summary>
        Private Shared Sub CMFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _CMProcessingFlag = theString.Substring(0, 1)
                _CMTermEm = theString.Substring(1, 1)
                _CMDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHPV record into the PV flags.
        ''' </summary>
        Private Shared Sub PVFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _PVProcessingFlag = theString.Substring(0, 1)
                _PVTermEm = theString.Substring(1, 1)
                _PVDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHPO record into the PO flags.
        ''' </summary>
        Private Shared Sub POFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _POProcessingFlag = theString.Substring(0, 1)
                _POTermEm = theString.Substring(1, 1)
                _PODeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHPM record into the PM flags.
        ''' </summary>
        Private Shared Sub PMFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _PMProcessingFlag = theString.Substring(0, 1)
                _PMTermEm = theString.Substring(1, 1)
                _PMDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHSA record into the SA flags. SA does not feed AttachmentsEnabled, so it
        ''' only affects SAViewOnly and SAVeiwable.
        ''' </summary>
        Private Shared Sub SAFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _SAProcessingFlag = theString.Substring(0, 1)
                _SATermEm = theString.Substring(1, 1)
                _SADeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHBI record into the BI flags, which only BIViewOnly and BIVeiwable read.
        ''' </summary>
        Private Shared Sub BIFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _BIProcessingFlag = theString.Substring(0, 1)
                _BITermEm = theString.Substring(1, 1)
                _BIDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHBO record into the BO flags, which only BOViewOnly and BOVeiwable read.
        ''' </summary>
        Private Shared Sub BOFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _BOProcessingFlag = theString.Substring(0, 1)
                _BOTermEm = theString.Substring(1, 1)
                _BODeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHCI record into the CI flags, which only CIViewOnly and CIVeiwable read.
        ''' </summary>
        Private Shared Sub CIFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _CIProcessingFlag = theString.Substring(0, 1)
                _CITermEm = theString.Substring(1, 1)
                _CIDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHCR record into the CR flags, which only CRViewOnly and CRVeiwable read.
        ''' </summary>
        Private Shared Sub CRFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _CRProcessingFlag = theString.Substring(0, 1)
                _CRTermEm = theString.Substring(1, 1)
                _CRDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHIS record into the IS flags, which only ISViewOnly and ISVeiwable read.
        ''' </summary>
        Private Shared Sub ISFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _ISProcessingFlag = theString.Substring(0, 1)
                _ISTermEm = theString.Substring(1, 1)
                _ISDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHSO record into the SO flags, which only SOViewOnly and SOVeiwable read.
        ''' </summary>
        Private Shared Sub SOFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _SOProcessingFlag = theString.Substring(0, 1)
                _SOTermEm = theString.Substring(1, 1)
                _SODeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHSR record into the SR flags, which only SRViewOnly and SRVeiwable read.
        ''' </summary>
        Private Shared Sub SRFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _SRProcessingFlag = theString.Substring(0, 1)
                _SRTermEm = theString.Substring(1, 1)
                _SRDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHSK record into the SK flags, which only SKViewOnly and SKVeiwable read.
        ''' </summary>
        Private Shared Sub SKFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _SKProcessingFlag = theString.Substring(0, 1)
                _SKTermEm = theString.Substring(1, 1)
                _SKDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHVN record into the VN flags, which VenViewOnly, VenVeiwable and
        ''' AttachmentsEnabled read.
        ''' </summary>
        Private Shared Sub VNFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _VNProcessingFlag = theString.Substring(0, 1)
                _VNTermEm = theString.Substring(1, 1)
                _VNDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHTP record into the TP flags.
        ''' </summary>
        Private Shared Sub TPFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _TPProcessingFlag = theString.Substring(0, 1)
                _TPTermEm = theString.Substring(1, 1)
                _TPDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHTQ record into the TQ flags.
        ''' </summary>
        Private Shared Sub TQFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _TQProcessingFlag = theString.Substring(0, 1)
                _TQTermEm = theString.Substring(1, 1)
                _TQDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Splits the ATTCHHR record into the HR flags. It is the last parser Initialize calls.
        ''' </summary>
        Private Shared Sub HRFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _HRProcessingFlag = theString.Substring(0, 1)
                _HRTermEm = theString.Substring(1, 1)
                _HRDeleteFlag = theString.Substring(2, 1)
            Catch e As Exception
                'NSF
            End Try
        End Sub

#Region "Security"
        ''' <summary>
        ''' True as soon as one listed code has processing flag '1' or '2'. The codes are checked in
        ''' order and the first match returns. SA, BI, BO, CI, CR, IS, SO, SR and SK are not in the
        ''' list, so a user whose only viewable areas are among those gets False. An unset flag
        ''' compares equal to an empty string in Visual Basic, so it matches neither value.
        ''' </summary>
        Friend Shared ReadOnly Property AttachmentsEnabled() As Boolean
            Get
                Try
                    ' Or does not short-circuit, but both operands are plain string comparisons,
                    ' so evaluating both has no side effect.
                    If _RQProcessingFlag = "1" Or _RQProcessingFlag = "2" Then Return True
                    If _POProcessingFlag = "1" Or _POProcessingFlag = "2" Then Return True
                    If _PMProcessingFlag = "1" Or _PMProcessingFlag = "2" Then Return True
                    If _VNProcessingFlag = "1" Or _VNProcessingFlag = "2" Then Return True
                    If _PVProcessingFlag = "1" Or _PVProcessingFlag = "2" Then Return True
                    If _TCProcessingFlag = "1" Or _TCProcessingFlag = "2" Then Return True
                    If _CMProcessingFlag = "1" Or _CMProcessingFlag = "2" Then Return True
                    If _RCProcessingFlag = "1" Or _RCProcessingFlag = "2" Then Return True
                    If _EPProcessingFlag = "1" Or _EPProcessingFlag = "2" Then Return True
                    If _CLProcessingFlag = "1" Or _CLProcessingFlag = "2" Then Return True
                    If _LBProcessingFlag = "1" Or _LBProcessingFlag = "2" Then Return True
                    If _BAProcessingFlag = "1" Or _BAProcessingFlag = "2" Then Return True
                    If _FAProcessingFlag = "1" Or _FAProcessingFlag = "2" Then Return True
                    If _DCProcessingFlag = "1" Or _DCProcessingFlag = "2" Then Return True
                    If _JEProcessingFlag = "1" Or _JEProcessingFlag = "2" Then Return True
                    If _TFProcessingFlag = "1" Or _TFProcessingFlag = "2" Then Return True
                    If _TVProcessingFlag = "1" Or _TVProcessingFlag = "2" Then Return True
                    If _TPProcessingFlag = "1" Or _TPProcessingFlag = "2" Then Return True
                    If _TQProcessingFlag = "1" Or _TQProcessingFlag = "2" Then Return True
                    If _HRProcessingFlag = "1" Or _HRProcessingFlag = "2" Then Return True

                    ' Reached when no listed flag is '1' or '2', for example when every ATTCH
                    ' record was blank or failed to load.
                    Return False
                Catch e As Exception
                    ' Any exception counts as attachments disabled, the same answer as no
                    ' permission.
                    Return False
                End Try
            End Get
        End Property

#Region "Processing Flag"
        ''' <summary>
        ''' True unless the DC processing flag is exactly '2'. For example, '1' gives True, '2'
        ''' gives False, and an unset flag gives True, so the default without a record is view-only.
        ''' This property and the next three test the flag directly. The later ones wrap the same
        ''' test in a Try that returns True on failure, which gives the same results.
        ''' </summary>
        Friend Shared ReadOnly Property DCViewOnly() As Boolean
            Get
                Return _DCProcessingFlag <> "2"
            End Get
        End Property

        ''' <summary>
        ''' View-only unless the JE processing flag is '2'.
        ''' </summary>
        Friend Shared ReadOnly Property JEViewOnly() As Boolean
            Get
                Return _JEProcessingFlag <> "2"
            End Get
        End Property

        ''' <summary>
        ''' View-only unless the TF processing flag is '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TFViewOnly() As Boolean
            Get
                Return _TFProcessingFlag <> "2"
            End Get
        End Property

        ''' <summary>
        ''' View-only unless the TV processing flag is '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TVViewOnly() As Boolean
            Get
                Return _TVProcessingFlag <> "2"
            End Get
        End Property

        ''' <summary>
        ''' False only for FA processing flag '2'. The Catch also answers True, so an error keeps
        ''' the area view-only.
        ''' </summary>
        Friend Shared ReadOnly Property FAViewOnly() As Boolean
            Get
                Try
                    If _FAProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for BA processing flag '2'. Any other value or an error gives True.
        ''' </summary>
        Friend Shared ReadOnly Property BAViewOnly() As Boolean
            Get
                Try
                    If _BAProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for EP processing flag '2'. Any other value or an error gives True.
        ''' </summary>
        Friend Shared ReadOnly Property EPViewOnly() As Boolean
            Get
                Try
                    If _EPProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for CL processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property CLViewOnly() As Boolean
            Get
                Try
                    If _CLProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for LB processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property LBViewOnly() As Boolean
            Get
                Try
                    If _LBProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for PV processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property PVViewOnly() As Boolean
            Get
                Try
                    If _PVProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for TC processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TCViewOnly() As Boolean
            Get
                Try
                    If _TCProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for CM processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property CMViewOnly() As Boolean
            Get
                Try
                    If _CMProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for RC processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property RCViewOnly() As Boolean
            Get
                Try
                    If _RCProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Reads the RQ flag even though the property is named Req. It is False only for '2'.
        ''' </summary>
        Friend Shared ReadOnly Property ReqViewOnly() As Boolean
            Get
                Try
                    If _RQProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for PO processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property POViewOnly() As Boolean
            Get
                Try
                    If _POProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for PM processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property PMViewOnly() As Boolean
            Get
                Try
                    If _PMProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for SA processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property SAViewOnly() As Boolean
            Get
                Try
                    If _SAProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for BI processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property BIViewOnly() As Boolean
            Get
                Try
                    If _BIProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for BO processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property BOViewOnly() As Boolean
            Get
                Try
                    If _BOProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for CI processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property CIViewOnly() As Boolean
            Get
                Try
                    If _CIProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for CR processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property CRViewOnly() As Boolean
            Get
                Try
                    If _CRProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for IS processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property ISViewOnly() As Boolean
            Get
                Try
                    If _ISProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for SO processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property SOViewOnly() As Boolean
            Get
                Try
                    If _SOProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for SR processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property SRViewOnly() As Boolean
            Get
                Try
                    If _SRProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for SK processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property SKViewOnly() As Boolean
            Get
                Try
                    If _SKProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Reads the VN flag under the name Ven. It is False only for '2'.
        ''' </summary>
        Friend Shared ReadOnly Property VenViewOnly() As Boolean
            Get
                Try
                    If _VNProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for TP processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TPViewOnly() As Boolean
            Get
                Try
                    If _TPProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for TQ processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TQViewOnly() As Boolean
            Get
                Try
                    If _TQProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' False only for HR processing flag '2'.
        ''' </summary>
        Friend Shared ReadOnly Property HRViewOnly() As Boolean
            Get
                Try
                    If _HRProcessingFlag = "2" Then
                        Return False
                    End If
                    Return True
                Catch e As Exception
                    Return True
                End Try
            End Get
        End Property
#End Region

#Region "Viewable Screen"
        ''' <summary>
        ''' True when the DC processing flag is '1' or '2'. Paired with DCViewOnly, '1' means
        ''' viewable but view-only and '2' means viewable and not view-only. A blank, '0', any other
        ''' character or an unset field gives False.
        ''' </summary>
        Friend Shared ReadOnly Property DCVeiwable() As Boolean
            Get
                If _DCProcessingFlag = "1" Or _DCProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the JE flag is '1' or '2'. The result matches the JE test in
        ''' AttachmentsEnabled.
        ''' </summary>
        Friend Shared ReadOnly Property JEVeiwable() As Boolean
            Get
                If _JEProcessingFlag = "1" Or _JEProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the TF flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TFVeiwable() As Boolean
            Get
                If _TFProcessingFlag = "1" Or _TFProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the TV flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TVVeiwable() As Boolean
            Get
                If _TVProcessingFlag = "1" Or _TVProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the FA flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property FAVeiwable() As Boolean
            Get
                If _FAProcessingFlag = "1" Or _FAProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Tests the RQ flag under the name Req. It is viewable for '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property ReqVeiwable() As Boolean
            Get
                If _RQProcessingFlag = "1" Or _RQProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the PV flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property PVVeiwable() As Boolean
            Get
                If _PVProcessingFlag = "1" Or _PVProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the TC flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TCVeiwable() As Boolean
            Get
                If _TCProcessingFlag = "1" Or _TCProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the CM flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property CMVeiwable() As Boolean
            Get
                If _CMProcessingFlag = "1" Or _CMProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the RC flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property RCVeiwable() As Boolean
            Get
                If _RCProcessingFlag = "1" Or _RCProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the EP flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property EPVeiwable() As Boolean
            Get
                If _EPProcessingFlag = "1" Or _EPProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the CL flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property CLVeiwable() As Boolean
            Get
                If _CLProcessingFlag = "1" Or _CLProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the LB flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property LBVeiwable() As Boolean
            Get
                If _LBProcessingFlag = "1" Or _LBProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the PO flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property POVeiwable() As Boolean
            Get
                If _POProcessingFlag = "1" Or _POProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the PM flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property PMVeiwable() As Boolean
            Get
                If _PMProcessingFlag = "1" Or _PMProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Tests the VN flag under the name Ven. It is viewable for '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property VenVeiwable() As Boolean
            Get
                If _VNProcessingFlag = "1" Or _VNProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the BA flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property BAVeiwable() As Boolean
            Get
                If _BAProcessingFlag = "1" Or _BAProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the SA flag is '1' or '2'. AttachmentsEnabled can still be False while
        ''' this is True, because SA is not in its list.
        ''' </summary>
        Friend Shared ReadOnly Property SAVeiwable() As Boolean
            Get
                If _SAProcessingFlag = "1" Or _SAProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the BI flag is '1' or '2'. This can be True while AttachmentsEnabled is
        ''' False.
        ''' </summary>
        Friend Shared ReadOnly Property BIVeiwable() As Boolean
            Get
                If _BIProcessingFlag = "1" Or _BIProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the BO flag is '1' or '2'. This can be True while AttachmentsEnabled is
        ''' False.
        ''' </summary>
        Friend Shared ReadOnly Property BOVeiwable() As Boolean
            Get
                If _BOProcessingFlag = "1" Or _BOProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the CI flag is '1' or '2'. This can be True while AttachmentsEnabled is
        ''' False.
        ''' </summary>
        Friend Shared ReadOnly Property CIVeiwable() As Boolean
            Get
                If _CIProcessingFlag = "1" Or _CIProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the CR flag is '1' or '2'. This can be True while AttachmentsEnabled is
        ''' False.
        ''' </summary>
        Friend Shared ReadOnly Property CRVeiwable() As Boolean
            Get
                If _CRProcessingFlag = "1" Or _CRProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the IS flag is '1' or '2'. This can be True while AttachmentsEnabled is
        ''' False.
        ''' </summary>
        Friend Shared ReadOnly Property ISVeiwable() As Boolean
            Get
                If _ISProcessingFlag = "1" Or _ISProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the SO flag is '1' or '2'. This can be True while AttachmentsEnabled is
        ''' False.
        ''' </summary>
        Friend Shared ReadOnly Property SOVeiwable() As Boolean
            Get
                If _SOProcessingFlag = "1" Or _SOProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the SR flag is '1' or '2'. This can be True while AttachmentsEnabled is
        ''' False.
        ''' </summary>
        Friend Shared ReadOnly Property SRVeiwable() As Boolean
            Get
                If _SRProcessingFlag = "1" Or _SRProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the SK flag is '1' or '2'. This can be True while AttachmentsEnabled is
        ''' False.
        ''' </summary>
        Friend Shared ReadOnly Property SKVeiwable() As Boolean
            Get
                If _SKProcessingFlag = "1" Or _SKProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the TP flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TPVeiwable() As Boolean
            Get
                If _TPProcessingFlag = "1" Or _TPProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the TQ flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property TQVeiwable() As Boolean
            Get
                If _TQProcessingFlag = "1" Or _TQProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Viewable when the HR flag is '1' or '2'.
        ''' </summary>
        Friend Shared ReadOnly Property HRVeiwable() As Boolean
            Get
                If _HRProcessingFlag = "1" Or _HRProcessingFlag = "2" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
#End Region

#End Region

    End Class

    ''' <summary>
    ''' Holds a maximum attachment size per code. The limit is first taken from the global ATTFS
    ''' record, then replaced by a code-specific ATTFS record whose value is positive. All members
    ''' are shared and load once, on first use. A code's Limited flag only ever moves from False to
    ''' True, and its size stays 0 exactly while Limited is False.
    ''' </summary>
    Friend Class USERSEC_ATTFS

        ''' <summary>
        ''' Reused for each record and reset to Nothing before every fetch, as in USERSEC_ATTACH.
        ''' </summary>
        Private Shared _theBuffer As String = ""

        ''' <summary>
        ''' One pair per code. The Limited flag says whether a size applies, and the size is the
        ''' configured six-digit number times 1024. The initializers mean no limit and size 0 until
        ''' a record supplies a positive value.
        ''' </summary>
        Private Shared _RQFileSizeLimited As Boolean = False
        Private Shared _RQFileSize As Integer = 0
        Private Shared _POFileSizeLimited As Boolean = False
        Private Shared _POFileSize As Integer = 0
        Private Shared _PMFileSizeLimited As Boolean = False
        Private Shared _PMFileSize As Integer = 0
        Private Shared _VNFileSizeLimited As Boolean = False
        Private Shared _VNFileSize As Integer = 0
        Private Shared _PVFileSizeLimited As Boolean = False
        Private Shared _PVFileSize As Integer = 0
        Private Shared _TCFileSizeLimited As Boolean = False
        Private Shared _TCFileSize As Integer = 0
        Private Shared _CMFileSizeLimited As Boolean = False
        Private Shared _CMFileSize As Integer = 0
        Private Shared _RCFileSizeLimited As Boolean = False
        Private Shared _RCFileSize As Integer = 0
        Private Shared _EPFileSizeLimited As Boolean = False
        Private Shared _EPFileSize As Integer = 0
        Private Shared _CLFileSizeLimited As Boolean = False
        Private Shared _CLFileSize As Integer = 0
        Private Shared _LBFileSizeLimited As Boolean = False
        Private Shared _LBFileSize As Integer = 0
        Private Shared _BAFileSizeLimited As Boolean = False
        Private Shared _BAFileSize As Integer = 0
        Private Shared _FAFileSizeLimited As Boolean = False
        Private Shared _FAFileSize As Integer = 0
        Private Shared _SAFileSizeLimited As Boolean = False
        Private Shared _SAFileSize As Integer = 0
        Private Shared _BIFileSizeLimited As Boolean = False
        Private Shared _BIFileSize As Integer = 0
        Private Shared _BOFileSizeLimited As Boolean = False
        Private Shared _BOFileSize As Integer = 0
        Private Shared _CIFileSizeLimited As Boolean = False
        Private Shared _CIFileSize As Integer = 0
        Private Shared _CRFileSizeLimited As Boolean = False
        Private Shared _CRFileSize As Integer = 0
        Private Shared _ISFileSizeLimited As Boolean = False
        Private Shared _ISFileSize As Integer = 0
        Private Shared _SOFileSizeLimited As Boolean = False
        Private Shared _SOFileSize As Integer = 0
        Private Shared _SRFileSizeLimited As Boolean = False
        Private Shared _SRFileSize As Integer = 0
        Private Shared _SKFileSizeLimited As Boolean = False
        Private Shared _SKFileSize As Integer = 0
        Private Shared _DCFileSizeLimited As Boolean = False
        Private Shared _DCFileSize As Integer = 0
        Private Shared _JEFileSizeLimited As Boolean = False
        Private Shared _JEFileSize As Integer = 0
        Private Shared _TFFileSizeLimited As Boolean = False
        Private Shared _TFFileSize As Integer = 0
        Private Shared _TVFileSizeLimited As Boolean = False
        Private Shared _TVFileSize As Integer = 0
        Private Shared _TPFileSizeLimited As Boolean = False
        Private Shared _TPFileSize As Integer = 0
        Private Shared _TQFileSizeLimited As Boolean = False
        Private Shared _TQFileSize As Integer = 0
        Private Shared _HRFileSizeLimited As Boolean = False
        Private Shared _HRFileSize As Integer = 0

        ''' <summary>
        ''' Order matters. The global ATTFS record is parsed first and copies its limit to every
        ''' code, then each code-specific record may replace its own code's limit. Reversing the
        ''' order would let the global value overwrite the specific ones. No On Error or Try guards
        ''' these fetches, so an exception from GetUsersec, or from PadRight on a Nothing result,
        ''' leaves the shared constructor. The runtime then reports a TypeInitializationException on
        ''' that use and on every later use of the class.
        ''' </summary>
        Shared Sub New()

            _theBuffer = Nothing
            ' The 72-character padding means Mid(theString, 1, 6) always yields six characters to
            ' convert.
            _theBuffer = UserSecurityManager.GetUsersec("ATTFS").PadRight(72, " "c)
            GlobalString(_theBuffer)

            _theBuffer = Nothing
            ' For example, ATTFS "000500" gives every code 512000, then ATTFSRQ "000100" sets RQ
            ' to 102400 while the other codes keep 512000. An ATTFSRQ of zeros or blanks would
            ' leave RQ at 512000.
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSRQ").PadRight(72, " "c)
            RQFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSPO").PadRight(72, " "c)
            POFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSPM").PadRight(72, " "c)
            PMFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSVN").PadRight(72, " "c)
            VNFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSPV").PadRight(72, " "c)
            PVFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSTC").PadRight(72, " "c)
            TCFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSCM").PadRight(72, " "c)
            CMFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSRC").PadRight(72, " "c)
            RCFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSEP").PadRight(72, " "c)
            EPFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSCL").PadRight(72, " "c)
            CLFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSLB").PadRight(72, " "c)
            LBFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSBA").PadRight(72, " "c)
            BAFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSFA").PadRight(72, " "c)
            FAFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSSA").PadRight(72, " "c)
            SAFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSBI").PadRight(72, " "c)
            BIFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSBO").PadRight(72, " "c)
            BOFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSCI").PadRight(72, " "c)
            CIFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSCR").PadRight(72, " "c)
            CRFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSIS").PadRight(72, " "c)
            ISFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSSO").PadRight(72, " "c)
            SOFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSSR").PadRight(72, " "c)
            SRFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSSK").PadRight(72, " "c)
            SKFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSDC").PadRight(72, " "c)
            DCFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSJE").PadRight(72, " "c)
            JEFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSTF").PadRight(72, " "c)
            TFFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSTV").PadRight(72, " "c)
            TVFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSTP").PadRight(72, " "c)
            TPFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSTQ").PadRight(72, " "c)
            TQFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = UserSecurityManager.GetUsersec("ATTFSHR").PadRight(72, " "c)
            ' Last override. Once it returns, every size and Limited flag is final for the life of
            ' the process.
            HRFromString(_theBuffer)

        End Sub

        ''' <summary>
        ''' Reads the first six characters of the ATTFS record as a whole number. When that number
        ''' times 1024 is positive, it sets the same size and a True Limited flag for every code. A
        ''' blank record exits at once and changes nothing.
        ''' </summary>
        Private Shared Sub GlobalString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                ' CInt runs before IsNumeric sees the value. Text that CInt cannot convert
                ' therefore throws, and the Catch exits with no field changed.
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    ' Six digits at most give 999999 * 1024 = 1023998976, which is below
                    ' Integer.MaxValue, so the product cannot overflow. For example, "000020"
                    ' becomes 20480.
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                ' A zero or negative result is ignored. For example, "-00001" gives -1024, and
                ' every code keeps its current limit.
                If temp > 0 Then
                    _RQFileSizeLimited = True
                    _RQFileSize = temp

                    _POFileSizeLimited = True
                    _POFileSize = temp

                    _PMFileSizeLimited = True
                    _PMFileSize = temp

                    _VNFileSizeLimited = True
                    _VNFileSize = temp

                    _BAFileSizeLimited = True
                    _BAFileSize = temp

                    _FAFileSizeLimited = True
                    _FAFileSize = temp

                    _PVFileSizeLimited = True
                    _PVFileSize = temp

                    _TCFileSizeLimited = True
                    _TCFileSize = temp

                    _CMFileSizeLimited = True
                    _CMFileSize = temp

                    _RCFileSizeLimited = True
                    _RCFileSize = temp

                    _EPFileSizeLimited = True
                    _EPFileSize = temp

                    _CLFileSizeLimited = True
                    _CLFileSize = temp

                    _LBFileSizeLimited = True
                    _LBFileSize = temp

                    _SAFileSizeLimited = True
                    _SAFileSize = temp

                    _BIFileSizeLimited = True
                    _BIFileSize = temp

                    _BOFileSizeLimited = True
                    _BOFileSize = temp

                    _CIFileSizeLimited = True
                    _CIFileSize = temp

                    _CRFileSizeLimited = True
                    _CRFileSize = temp

                    _ISFileSizeLimited = True
                    _ISFileSize = temp

                    _SOFileSizeLimited = True
                    _SOFileSize = temp

                    _SRFileSizeLimited = True
                    _SRFileSize = temp

                    _SKFileSizeLimited = True
                    _SKFileSize = temp

                    _DCFileSizeLimited = True
                    _DCFileSize = temp

                    _JEFileSizeLimited = True
                    _JEFileSize = temp

                    _TFFileSizeLimited = True
                    _TFFileSize = temp

                    _TVFileSizeLimited = True
                    _TVFileSize = temp

                    _TPFileSizeLimited = True
                    _TPFileSize = temp

                    _TQFileSizeLimited = True
                    _TQFileSize = temp

                    _HRFileSizeLimited = True
                    _HRFileSize = temp
                End If

            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Applies the ATTFSTV record. A positive six-digit value times 1024 replaces the TV limit
        ''' that GlobalString set. A zero, negative or blank value leaves the TV pair unchanged, and
        ''' text that CInt rejects is swallowed by the Catch.
        ''' </summary>
        Private Shared Sub TVFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                ' The same CInt-then-IsNumeric order as GlobalString, so the conversion is what
                ' rejects non-numeric text.
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _TVFileSizeLimited = True
                    _TVFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for TF from ATTFSTF. It only takes effect when the scaled value is
        ''' positive.
        ''' </summary>
        Private Shared Sub TFFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _TFFileSizeLimited = True
                    _TFFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for JE from ATTFSJE. For example, "000010" sets the JE size to 10240.
        ''' </summary>
        Private Shared Sub JEFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _JEFileSizeLimited = True
                    _JEFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for DC from ATTFSDC. A zero value keeps the global DC limit, or no
        ''' limit if none was set.
        ''' </summary>
        Private Shared Sub DCFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _DCFileSizeLimited = True
                    _DCFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for BA from ATTFSBA.
        ''' </summary>
        Private Shared Sub BAFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _BAFileSizeLimited = True
                    _BAFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for RQ from ATTFSRQ.
        ''' </summary>
        Private Shared Sub RQFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _RQFileSizeLimited = True
                    _RQFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for PO from ATTFSPO.
        ''' </summary>
        Private Shared Sub POFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _POFileSizeLimited = True
                    _POFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for PM from ATTFSPM.
        ''' </summary>
        Private Shared Sub PMFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _PMFileSizeLimited = True
                    _PMFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for VN from ATTFSVN.
        ''' </summary>
        Private Shared Sub VNFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _VNFileSizeLimited = True
                    _VNFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for PV from ATTFSPV.
        ''' </summary>
        Private Shared Sub PVFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _PVFileSizeLimited = True
                    _PVFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for TC from ATTFSTC.
        ''' </summary>
        Private Shared Sub TCFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _TCFileSizeLimited = True
                    _TCFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for CM from ATTFSCM.
        ''' </summary>
        Private Shared Sub CMFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _CMFileSizeLimited = True
                    _CMFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for RC from ATTFSRC.
        ''' </summary>
        Private Shared Sub RCFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _RCFileSizeLimited = True
                    _RCFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for EP from ATTFSEP.
        ''' </summary>
        Private Shared Sub EPFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _EPFileSizeLimited = True
                    _EPFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for CL from ATTFSCL.
        ''' </summary>
        Private Shared Sub CLFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _CLFileSizeLimited = True
                    _CLFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for LB from ATTFSLB.
        ''' </summary>
        Private Shared Sub LBFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _LBFileSizeLimited = True
                    _LBFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for FA from ATTFSFA.
        ''' </summary>
        Private Shared Sub FAFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _FAFileSizeLimited = True
                    _FAFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for SA from ATTFSSA.
        ''' </summary>
        Private Shared Sub SAFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _SAFileSizeLimited = True
                    _SAFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for BI from ATTFSBI.
        ''' </summary>
        Private Shared Sub BIFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _BIFileSizeLimited = True
                    _BIFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for BO from ATTFSBO.
        ''' </summary>
        Private Shared Sub BOFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _BOFileSizeLimited = True
                    _BOFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for CI from ATTFSCI.
        ''' </summary>
        Private Shared Sub CIFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _CIFileSizeLimited = True
                    _CIFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for CR from ATTFSCR.
        ''' </summary>
        Private Shared Sub CRFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _CRFileSizeLimited = True
                    _CRFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for IS from ATTFSIS.
        ''' </summary>
        Private Shared Sub ISFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _ISFileSizeLimited = True
                    _ISFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for SO from ATTFSSO.
        ''' </summary>
        Private Shared Sub SOFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _SOFileSizeLimited = True
                    _SOFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for SR from ATTFSSR.
        ''' </summary>
        Private Shared Sub SRFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _SRFileSizeLimited = True
                    _SRFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for SK from ATTFSSK.
        ''' </summary>
        Private Shared Sub SKFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _SKFileSizeLimited = True
                    _SKFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for TP from ATTFSTP.
        ''' </summary>
        Private Shared Sub TPFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _TPFileSizeLimited = True
                    _TPFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for TQ from ATTFSTQ.
        ''' </summary>
        Private Shared Sub TQFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _TQFileSizeLimited = True
                    _TQFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Per-code override for HR from ATTFSHR. It is the last record the shared constructor
        ''' applies.
        ''' </summary>
        Private Shared Sub HRFromString(ByVal theString As String)
            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim temp As Integer = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then
                    temp = CInt(Mid(theString, 1, 6)) * 1024
                End If

                If temp > 0 Then
                    _HRFileSizeLimited = True
                    _HRFileSize = temp
                End If
            Catch e As Exception
                'NSF
            End Try
        End Sub

#Region "SECURITY"

#Region "SIZE LIMITED"
        ''' <summary>
        ''' Read-only view of the value the shared constructor settled. When this is False,
        ''' TVFileSize is 0, so callers can test either one.
        ''' </summary>
        Friend Shared ReadOnly Property TVFileSizeLimited As Boolean
            Get
                Return _TVFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for TV, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property TVFileSize As Integer
            Get
                Return _TVFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property TFFileSizeLimited As Boolean
            Get
                Return _TFFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for TF, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property TFFileSize As Integer
            Get
                Return _TFFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property JEFileSizeLimited As Boolean
            Get
                Return _JEFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for JE, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property JEFileSize As Integer
            Get
                Return _JEFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property DCFileSizeLimited As Boolean
            Get
                Return _DCFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for DC, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property DCFileSize As Integer
            Get
                Return _DCFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property FAFileSizeLimited As Boolean
            Get
                Return _FAFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for FA, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property FAFileSize As Integer
            Get
                Return _FAFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property RQFileSizeLimited As Boolean
            Get
                Return _RQFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for RQ, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property RQFileSize As Integer
            Get
                Return _RQFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property POFileSizeLimited As Boolean
            Get
                Return _POFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for PO, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property POFileSize As Integer
            Get
                Return _POFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property PMFileSizeLimited As Boolean
            Get
                Return _PMFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for PM, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property PMFileSize As Integer
            Get
                Return _PMFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property BAFileSizeLimited As Boolean
            Get
                Return _BAFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for BA, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property BAFileSize As Integer
            Get
                Return _BAFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property VNFileSizeLimited As Boolean
            Get
                Return _VNFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for VN, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property VNFileSize As Integer
            Get
                Return _VNFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property PVFileSizeLimited As Boolean
            Get
                Return _PVFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for PV, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property PVFileSize As Integer
            Get
                Return _PVFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property TCFileSizeLimited As Boolean
            Get
                Return _TCFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for TC, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property TCFileSize As Integer
            Get
                Return _TCFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property CMFileSizeLimited As Boolean
            Get
                Return _CMFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for CM, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property CMFileSize As Integer
            Get
                Return _CMFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property RCFileSizeLimited As Boolean
            Get
                Return _RCFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for RC, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property RCFileSize As Integer
            Get
                Return _RCFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property EPFileSizeLimited As Boolean
            Get
                Return _EPFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for EP, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property EPFileSize As Integer
            Get
                Return _EPFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property CLFileSizeLimited As Boolean
            Get
                Return _CLFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for CL, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property CLFileSize As Integer
            Get
                Return _CLFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property LBFileSizeLimited As Boolean
            Get
                Return _LBFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for LB, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property LBFileSize As Integer
            Get
                Return _LBFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property SAFileSizeLimited As Boolean
            Get
                Return _SAFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for SA, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property SAFileSize As Integer
            Get
                Return _SAFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property BIFileSizeLimited As Boolean
            Get
                Return _BIFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for BI, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property BIFileSize As Integer
            Get
                Return _BIFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property BOFileSizeLimited As Boolean
            Get
                Return _BOFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for BO, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property BOFileSize As Integer
            Get
                Return _BOFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property CIFileSizeLimited As Boolean
            Get
                Return _CIFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for CI, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property CIFileSize As Integer
            Get
                Return _CIFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property CRFileSizeLimited As Boolean
            Get
                Return _CRFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for CR, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property CRFileSize As Integer
            Get
                Return _CRFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property ISFileSizeLimited As Boolean
            Get
                Return _ISFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for IS, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property ISFileSize As Integer
            Get
                Return _ISFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property SOFileSizeLimited As Boolean
            Get
                Return _SOFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for SO, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property SOFileSize As Integer
            Get
                Return _SOFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property SRFileSizeLimited As Boolean
            Get
                Return _SRFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for SR, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property SRFileSize As Integer
            Get
                Return _SRFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property SKFileSizeLimited As Boolean
            Get
                Return _SKFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for SK, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property SKFileSize As Integer
            Get
                Return _SKFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property TPFileSizeLimited As Boolean
            Get
                Return _TPFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for TP, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property TPFileSize As Integer
            Get
                Return _TPFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property TQFileSizeLimited As Boolean
            Get
                Return _TQFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for TQ, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property TQFileSize As Integer
            Get
                Return _TQFileSize
            End Get
        End Property

        Friend Shared ReadOnly Property HRFileSizeLimited As Boolean
            Get
                Return _HRFileSizeLimited
            End Get
        End Property

        ''' <summary>
        ''' Size for HR, already multiplied by 1024. It is 0 when no limit applies.
        ''' </summary>
        Friend Shared ReadOnly Property HRFileSize As Integer
            Get
                Return _HRFileSize
            End Get
        End Property

#End Region


#End Region
    End Class

    ''' <summary>
    ''' Exposes one super-user switch, read from the first character of the ATCHSU record. A public
    ''' setter lets code replace the loaded value at run time.
    ''' </summary>
    Public Class USERSEC_ATCHSU

        ''' <summary>
        ''' Key passed to GetUsersec. Its padded result is parsed only once, by the shared
        ''' constructor.
        ''' </summary>
        Private Const holdID As String = "ATCHSU"
        ''' <summary>
        ''' Keeps the padded ATCHSU record after loading. Nothing else in the class reads it back.
        ''' </summary>
        Private Shared holdBuffer As String = Nothing
        ''' <summary>
        ''' Stays False unless FromString finds a 'Y' or 'y', or the setter changes it.
        ''' </summary>
        Private Shared holdSuperUser As Boolean = False

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Resets both fields, then fetches and parses. Padding to 60 characters guarantees Mid has
        ''' a first character to read. No Try guards the fetch, so an exception there leaves the
        ''' shared constructor.
        ''' </summary>
        Shared Sub New()
            holdBuffer = Nothing
            holdSuperUser = False
            holdBuffer = UserSecurityManager.GetUsersec(holdID).PadRight(60, " "c)
            FromString(holdBuffer)
        End Sub

        ''' <summary>
        ''' Only the first character is tested, and case does not matter: "y..." and "Y..." both
        ''' grant super user, while any other character leaves it False. The blank check sits before
        ''' the Try and also covers Nothing, because Trim turns Nothing into an empty string.
        ''' </summary>
        Private Shared Sub FromString(ByVal str As String)
            If String.IsNullOrEmpty(Trim(str)) Then Exit Sub
            Try
                If Mid(str, 1, 1).ToUpper = "Y" Then holdSuperUser = True
            Catch e As Exception
                'NSF
            End Try
        End Sub

        ''' <summary>
        ''' Reading or writing this triggers the shared constructor first, so a value set here is
        ''' never overwritten by the load. Because the field is shared, a set value applies to every
        ''' reader in the process.
        ''' </summary>
        Public Shared Property SuperUser() As Boolean
            Get
                Return holdSuperUser
            End Get
            Set(ByVal value As Boolean)
                holdSuperUser = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Builds a 99-character map in which character N is 'Y' when district N is allowed. Districts
    ''' 1 to 50 come from CHGDIS0 and districts 51 to 99 from CHGDIS1. The current user's own
    ''' district is then forced to 'Y'.
    ''' </summary>
    Public Class USERSEC_CHGDIS

        ''' <summary>
        ''' Supplies map positions 1 to 50.
        ''' </summary>
        Private Const holdID0 As String = "CHGDIS0"
        ''' <summary>
        ''' Supplies map positions 51 to 99 from its own characters 1 to 49.
        ''' </summary>
        Private Const holdID1 As String = "CHGDIS1"
        ''' <summary>
        ''' After construction, holds the padded CHGDIS1 record, the last one fetched. It holds the
        ''' padded CHGDIS0 record if the second fetch failed, and Nothing if the first did. Buffer
        ''' returns it.
        ''' </summary>
        Private Shared holdBuffer As String = Nothing
        ''' <summary>
        ''' Starts empty and is padded to 99 spaces before anything is copied in, because the Mid
        ''' statement only replaces existing characters and cannot lengthen a string.
        ''' </summary>
        Private Shared holdAccess As String = ""

        Private Sub New()
        End Sub

        Shared Sub New()

            ' If either fetch fails, the positions not yet copied stay as spaces, which HasAccess
            ' reads as no access. The second Try still runs.
            Try
                holdAccess = holdAccess.PadRight(99, " "c)
                ' Padding to 60 characters guarantees at least 50 characters for the copy below,
                ' so short records contribute trailing spaces.
                holdBuffer = UserSecurityManager.GetUsersec(holdID0).PadRight(60, " "c)
                ' The Mid statement overwrites positions 1 to 50 in place. For example, a CHGDIS0
                ' starting "NY" allows district 2 but not district 1.
                Mid(holdAccess, 1, 50) = Mid(holdBuffer, 1, 50)
                holdBuffer = UserSecurityManager.GetUsersec(holdID1).PadRight(60, " "c)
                ' The second record is offset by 50. For example, district 53 reads character 3 of
                ' CHGDIS1.
                Mid(holdAccess, 51, 49) = Mid(holdBuffer, 1, 49)
            Catch e As Exception
                'NSF
            End Try

            ' A separate Try, so the user's own district is granted even when the records failed
            ' to load. If the Mid statement rejects UserDiNo, the Catch leaves the map as loaded.
            Try
                Mid(holdAccess, TELTANORNetBase.TELTANORClass.UserDiNo, 1) = "Y"
            Catch
                'NSF
            End Try

        End Sub

        ''' <summary>
        ''' Returns the last raw record fetched, not the merged map that HasAccess consults.
        ''' </summary>
        Public Shared Property Buffer() As String
            Get
                Return holdBuffer
            End Get
            Private Set(ByVal value As String)
                holdBuffer = value
            End Set
        End Property

        ''' <summary>
        ''' True only when character District of the map is an uppercase 'Y'. There is no ToUpper
        ''' here, unlike USERSEC_ATCHSU. A District of 0 or less makes Mid throw, and the Catch
        ''' turns that into False. Above 99, Mid reads past the end and returns an empty string, so
        ''' the answer is also False.
        ''' </summary>
        Public Shared ReadOnly Property HasAccess(ByVal District As Integer) As Boolean
            Get
                Try
                    If Mid(holdAccess, District, 1) = "Y" Then Return True
                    Return False
                Catch e As Exception
                    Return False
                End Try
            End Get
        End Property

    End Class

End Class
End Namespace
