#Region "Imports"
Imports System.Xml
Imports System.IO
Imports System.Globalization
Imports System.Collections.Generic
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTDeveloper
#End Region

Namespace Global.OM_STINSTRN
    '-----------------------------------------------------------------------------------------------------
    'Class		: OM_SITskSettings
    'Purpose		: Business logic of the standing-instruction (SI) screens. An SI is kept in SI_tTskSIHdr
    '                 and SI_tTskSIDetl (one row a credit leg) as copies by RecState: D draft, U unauthorised,
    '                 A authorised, H history (HistNo 1, 2, ... for each replaced authorised copy).
    '                 Every call reads the screen's XML message and returns (0) "-1" on success and (1) the reply.
    '-----------------------------------------------------------------------------------------------------
    Public Class OM_SITskSettings
        Public ScrXmlCaption As String
        ''' <summary>
        ''' This schema goes with every request to the XML message reader, so it must be set before
        ''' any screen call.
        ''' </summary>
        Public ScrXmlSchema As String

        ''' <summary>
        ''' FnSetToDB and FnDeleteFrmDB open a transaction on this object. Every query made in
        ''' between, including the reads in FnCopyExists and ProcSetStatus, runs inside it and sees
        ''' its uncommitted writes.
        ''' </summary>
        Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
        Private objXmlMsg As New clsXMLMessage
        Private objTdll As New StrManip
        Private objEncoder As New Encoder
        ''' <summary>
        ''' ColnEntVar, dsFlds, LstMsgs and the key fields hold the state of one request.
        ''' ProcReadRequest resets them at the start of each screen call, so calls on one instance
        ''' must not overlap.
        ''' </summary>
        Private ColnEntVar() As Collection
        Private dsFlds As DataSet
        Private StrRtnErrMsg As String
        Private StrLang As String
        Private LstMsgs As List(Of String())
        Private StrOprBrID As String
        Private StrSIID As String
        ''' <summary>
        ''' These are the columns of a credit leg. FnGridLegs reads them from the grid XML,
        ''' ProcLoadGrid writes them from SI_tTskSIDetl, and ProcPrint prints them, so each name
        ''' must exist in that table.
        ''' </summary>
        Private Shared ReadOnly StrLegCols() As String = {"SeqNo", "Cr_BrID", "Cr_OprtnID", "Cr_AcctID", "Cr_Amt", "StartDt", "EndDt", "LstExecDt", "NxtExecDt", "Freeze", "FreezeUpto", "CarryForward", "MaxTimes", "ResetFailure"}

#Region "Screen Calls"
        Public Function FnInitPage(ByVal StrXml As String, ByVal blnAllowOverride As Boolean) As String()
            Try
                ProcReadRequest(StrXml)
                ' FnRow adds an empty row when TBLCONTROL has none, so these assignments always
                ' have a row to write to.
                FnRow("TBLCONTROL")("BusnDt") = FnEnt("evBusnsDt")
                FnRow("TBLCONTROL")("OpBrid") = FnEnt("evBrId")
                Return FnReply()
            Catch
                Throw
            End Try
        End Function

        '//List items (text, value) for a combo, as XML <LIST><ITEM><TEXT/><VALUE/></ITEM></LIST>
        Public Function FnRtnListItem(ByVal StrPurpose As String, ByVal StrXml As String) As String
            Dim dsList As DataSet
            Try
                ' Only the purpose CurrID has items; any other purpose gets an empty LIST.
                If StrPurpose <> "CurrID" Then Return "<LIST />"
                dsList = ObjWELNONO.FnGetDataSet("SELECT CyId || ' - ' || CyName AS ""TEXT"", CyId AS ""VALUE"" FROM tblCurrency ORDER BY CyId")
                ' Renaming the dataset and its table makes GetXml emit the LIST and ITEM elements,
                ' with TEXT and VALUE taken from the column aliases.
                dsList.DataSetName = "LIST"
                dsList.Tables(0).TableName = "ITEM"
                Return dsList.GetXml()
            Catch
                Throw
            End Try
        End Function

        '//N add, M modify, V open, G draft, U unauthorised, H history
        Public Function FnFetchFrmDB(ByVal StrXml As String, ByVal blnAllowOverride As Boolean) As String()
            Try
                ProcReadRequest(StrXml)
                ' A blank key adds SI003 messages and replies with nothing loaded.
                If Not FnKeyGiven() Then Return FnReply()
                ' The mode is the last letter of evOprtnTag, while FnNewKeyTaken reads its first
                ' letter to tell a new SI.
                Select Case Right(FnEnt("evOprtnTag"), 1)
                    Case "N"
                        ' Adding fails when a draft, unauthorised or authorised copy already holds
                        ' the key; history copies do not count.
                        If FnCopyExists("DUA") Then ProcAddMsg("Validations", "SI001", StrSIID)
                    Case "M"
                        ' The pending unauthorised copy is tried first, so a modification resumes
                        ' an unapproved change before falling back to the authorised copy.
                        If Not FnLoadCopy("U") AndAlso Not FnLoadCopy("A") Then ProcAddMsg("Validations", "SI002", StrSIID)
                    Case "V"
                        If Not FnLoadCopy("A") Then ProcAddMsg("Validations", "SI002", StrSIID)
                    Case "G", "U", "H"
                        ' G becomes the state letter D, while U and H are state letters already.
                        ' For H, FnLoadCopy takes the highest history number.
                        If Not FnLoadCopy(Right(FnEnt("evOprtnTag"), 1).Replace("G", "D")) Then ProcAddMsg("Validations", "SI002", StrSIID)
                End Select
                Return FnReply()
            Catch
                Throw
            End Try
        End Function

        '//F draft, C confirm, A approve, R reject, E execute, P print
        Public Function FnSetToDB(ByVal StrXml As String, ByVal blnAllowOverride As Boolean) As String()
            Dim StrTag, StrMaker As String
            Try
                ProcReadRequest(StrXml)
                StrTag = FnEnt("evOprtnTag")
                ' The key is checked before the transaction is opened, so a blank key never opens
                ' a connection.
                If Not FnKeyGiven() Then Return FnReply()
                ' One transaction covers the action and the following ProcSetStatus. ProcEndTrans
                ' commits only when no Validations or BRExceptions message was raised, so a failed
                ' check rolls back anything already written.
                ObjWELNONO.ProcBeginTrans()
                Try
                    Select Case Right(StrTag, 1)
                        Case "F"
                            If FnNewKeyTaken(StrTag) Then Exit Select
                            ' A draft is saved without validation and replaces any earlier draft
                            ' of the key.
                            ProcWriteCopy("D")
                            ProcAddMsg("Process", "SI020", StrSIID)
                        Case "C"
                            If FnNewKeyTaken(StrTag) Then Exit Select
                            ' ProcValidate only collects messages; FnFailed then stops the confirm
                            ' before anything is written.
                            ProcValidate(blnAllowOverride)
                            If FnFailed() Then Exit Select
                            ' The unauthorised copy replaces any earlier one. The draft is removed
                            ' only after it, so both changes commit or roll back together.
                            ProcWriteCopy("U")
                            ProcDeleteCopy("D")
                            ProcAddMsg("Process", "SI021", StrSIID)
                        Case "A"
                            ' The maker of the pending unauthorised copy is read here; the result
                            ' is "" when there is no such copy.
                            StrMaker = ObjWELNONO.FnGetValue("SELECT MakerId FROM SI_tTskSIHdr WHERE OprBrID = @Br AND SIID = @Id AND RecState = 'U'", "Br", StrOprBrID, "Id", StrSIID)
                            If StrMaker = "" Then
                                ProcAddMsg("Validations", "SI002", StrSIID)
                            ElseIf StrMaker = FnEnt("evUsrId") Then
                                ProcAddMsg("Validations", "SI012")
                            Else
                                ' The order matters. The current authorised copy first goes into
                                ' history with the next HistNo, which frees state A at HistNo 0.
                                ' Only then does the unauthorised copy become authorised.
                                ' Reversed, both copies would be in state A, and the move into
                                ' history would take both.
                                ProcMoveCopy("A", "H")
                                ProcMoveCopy("U", "A")
                                ProcAddMsg("Process", "SI022", StrSIID)
                            End If
                        Case "R"
                            ' Rejecting drops only the pending unauthorised copy; the authorised
                            ' copy stays as it was.
                            If FnCopyExists("U") Then
                                ProcDeleteCopy("U")
                                ProcAddMsg("Process", "SI023", StrSIID)
                            Else
                                ProcAddMsg("Validations", "SI002", StrSIID)
                            End If
                        Case "E"
                            ProcExecute()
                        Case "P"
                            ProcPrint()
                    End Select
                    ' After a successful F, C, A or R, the letter's position in "FCAR" picks a
                    ' state from "DUA ". F gives D, C gives U, A gives A, and R gives " ", which
                    ' blanks the status. E and P leave the status as it is.
                    If Not FnFailed() And InStr("FCAR", Right(StrTag, 1)) > 0 Then ProcSetStatus(Mid("DUA ", InStr("FCAR", Right(StrTag, 1)), 1))
                    ObjWELNONO.ProcEndTrans(Not FnFailed())
                Catch
                    ' Any exception rolls back every write of the action before it is rethrown.
                    ObjWELNONO.ProcEndTrans(False)
                    Throw
                End Try
                Return FnReply()
            Catch
                Throw
            End Try
        End Function

        '//D: the SI goes, its authorised copy into history
        Public Function FnDeleteFrmDB(ByVal StrXml As String, ByVal blnAllowOverride As Boolean) As String()
            Try
                ProcReadRequest(StrXml)
                If Not FnKeyGiven() Then Return FnReply()
                ' Only draft, unauthorised or authorised copies count; an SI with only history
                ' copies cannot be deleted again.
                If Not FnCopyExists("DUA") Then
                    ProcAddMsg("Validations", "SI002", StrSIID)
                    Return FnReply()
                End If
                ObjWELNONO.ProcBeginTrans()
                Try
                    ' In one transaction the authorised copy is kept as history under the next
                    ' HistNo, while the pending and draft copies are deleted outright.
                    ProcMoveCopy("A", "H")
                    ProcDeleteCopy("U")
                    ProcDeleteCopy("D")
                    ObjWELNONO.ProcEndTrans(True)
                Catch
                    ObjWELNONO.ProcEndTrans(False)
                    Throw
                End Try
                ' This runs after the commit. No copy has state " ", so ModifiedBy and
                ' ModifiedDate are blanked, and evRecModifiedStatus becomes N because no
                ' authorised copy remains.
                ProcSetStatus(" ")
                ProcAddMsg("Process", "SI024", StrSIID)
                Return FnReply()
            Catch
                Throw
            End Try
        End Function

        '//BTNFrequency: frequency description and next date of the staged leg; btnHidden: code descriptions
        Public Function FnCallFrmUIEvent(ByVal StrXml As String, ByVal StrCtlName As String, ByVal StrEventName As String, ByVal blnAllowOverride As Boolean) As String()
            Dim drLeg As DataRow
            Dim StrKind As String
            Dim IntEvery As Integer
            Dim objNext As Object
            Try
                ProcReadRequest(StrXml)
                ' This is the staged leg row of the screen's entry fields, not a row of the grid
                ' XML.
                drLeg = FnRow("SI_tTskSIDetl")
                Select Case StrCtlName
                    Case "BTNFrequency"
                        ' FreqDet must give a kind of D, W, M or Y and an interval of at least 1,
                        ' or the reply carries SI013.
                        If Not FnReadFreq(FnStr(FnRow("TBLCONTROL"), "FreqDet"), StrKind, IntEvery) Then
                            ProcAddMsg("Validations", "SI013")
                            Exit Select
                        End If
                        ' The reply carries a script that calls FnShowFrequency with the
                        ' description that ProcReadRequest rebuilt.
                        ProcSetEnt("evOMSplValue", "<SCRIPT language='javascript'>FnShowFrequency('" & FnStr(FnRow("TBLCONTROL"), "Frequency") & "');</SCRIPT>")
                        ' The next date starts at the leg's start date, or at the business date
                        ' when the start is blank. It then moves one period at a time until it is
                        ' no longer before the business date. For a monthly leg starting on the
                        ' last day of January with a business date mid-March, the dates run end of
                        ' February, then end of March.
                        objNext = FnToDate(FnStr(drLeg, "StartDt"), "")
                        If IsDBNull(objNext) Then objNext = FnBusDate()
                        Do While objNext < FnBusDate()
                            objNext = FnNextDate(objNext, StrKind, IntEvery)
                        Loop
                        ' A next date past the leg's end date is left blank, the same way
                        ' ProcExecute stores it.
                        If Not IsDBNull(FnToDate(FnStr(drLeg, "EndDt"), "")) AndAlso objNext > FnToDate(FnStr(drLeg, "EndDt"), "") Then
                            drLeg("NxtExecDt") = ""
                        Else
                            drLeg("NxtExecDt") = FnDateStr(objNext)
                        End If
                    Case "btnHidden"
                        ' Header codes are checked here with messages. Each code of the staged leg
                        ' is then looked up, and an unknown one gives SI004.
                        ProcFillHdrDescr(True)
                        ProcFillDescr(drLeg, "Cr_BrID", "DCr_BrID", "SELECT BrName FROM tblBranch WHERE BrId = @Code", "Branch ID")
                        ProcFillDescr(drLeg, "Cr_OprtnID", "DCr_OprtnID", "SELECT OprtnName FROM tblOperation WHERE OprtnId = @Code", "Operation ID")
                        ProcFillDescr(drLeg, "Cr_AcctID", "DCr_AcctID", "SELECT AcctName FROM tblAccount WHERE AcctId = @Code", "Account ID")
                End Select
                Return FnReply()
            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Request and Reply"
        '//The page never sends TBLCONTROL.Frequency: its description comes from the frequency XML
        Private Sub ProcReadRequest(ByVal StrXml As String)
            Dim StrKind As String
            Dim IntEvery As Integer
            Try
                ' Every later step reads ColnEntVar and dsFlds as this call leaves them, so it
                ' must come first in every screen call.
                objXmlMsg.FuncGetXMLString(StrXml, ColnEntVar, dsFlds, StrRtnErrMsg, ScrXmlSchema)
                ' The description is rebuilt from FreqDet. For example, kind M with interval 3
                ' gives "Every 3 month(s)". An unreadable FreqDet leaves Frequency as it came in.
                If FnReadFreq(FnStr(FnRow("TBLCONTROL"), "FreqDet"), StrKind, IntEvery) Then FnRow("TBLCONTROL")("Frequency") = FnFreqDescr(StrKind, IntEvery)
                ' Message texts use the browser language, or the branch default language when the
                ' browser sends none.
                StrLang = If(FnEnt("evUsrBrwLang") <> "", FnEnt("evUsrBrwLang"), FnEnt("evBrDefLangId"))
                ' Messages are reset per request, so FnFailed and FnReply see only this request's
                ' messages.
                LstMsgs = New List(Of String())
                ' The script slot is cleared, so the BTNFrequency script goes out only with its
                ' own reply.
                ProcSetEnt("evOMSplValue", "")
                ' The key is read and trimmed once; every copy query filters on these two fields.
                StrOprBrID = FnStr(FnRow("SI_tTskSIHdr"), "OprBrID")
                StrSIID = FnStr(FnRow("SI_tTskSIHdr"), "SIID")
            Catch
                Throw
            End Try
        End Sub

        '//(0) "-1" unless a Validations or BRExceptions message was raised; (1) the reply message
        Private Function FnReply() As String()
            Dim XDoc As New XmlDocument
            Dim XRoot As XmlElement
            Dim ArrMsg() As String
            Dim StrValue As String = ""
            Try
                ' The root holds one element per message type, in order of first use, each with
                ' one MSG per message. It then holds MSGVALUE, which joins all the texts with
                ' spaces. For two Validations messages and one Process message this gives a
                ' Validations element with two MSG children and a Process element with one.
                XRoot = XDoc.AppendChild(XDoc.CreateElement("ERRMSG"))
                For Each ArrMsg In LstMsgs
                    ' The XmlNode indexer returns the first child element of that name, or
                    ' Nothing, so each type's element is created once.
                    If IsNothing(XRoot(ArrMsg(0))) Then XRoot.AppendChild(XDoc.CreateElement(ArrMsg(0)))
                    XRoot(ArrMsg(0)).AppendChild(XDoc.CreateElement("MSG")).InnerText = ArrMsg(1)
                    StrValue = StrValue & If(StrValue = "", "", " ") & ArrMsg(1)
                Next
                XRoot.AppendChild(XDoc.CreateElement("MSGVALUE")).InnerText = StrValue
                Return New String() {If(FnFailed(), "0", "-1"), objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, XDoc.OuterXml)}
            Catch
                Throw
            End Try
        End Function

        Private Function FnFailed() As Boolean
            Try
                ' Any message type other than Process counts as a failure, which here means
                ' Validations or BRExceptions.
                Return LstMsgs.Exists(Function(ArrMsg) ArrMsg(0) <> "Process")
            Catch
                Throw
            End Try
        End Function

        '//Message text from the resource store (the key itself when there is none)
        Private Sub ProcAddMsg(ByVal StrType As String, ByVal StrKey As String, ByVal ParamArray ArrArgs() As Object)
            Dim StrText As String
            Try
                StrText = objTdll.FNReadResource(StrKey, StrLang, "MSG")
                If IsNothing(StrText) Then StrText = StrKey
                ' The text is used as a format string, so {0}, {1} in it take ArrArgs in order. A
                ' bare key without placeholders ignores the arguments.
                LstMsgs.Add(New String() {StrType, String.Format(StrText, ArrArgs)})
            Catch
                Throw
            End Try
        End Sub

        Private Function FnEnt(ByVal StrName As String) As String
            Dim i As Integer
            Try
                ' This is a linear search of the entities by NAME; the first match wins and an
                ' unknown name gives "".
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = StrName Then Return CStr(ColnEntVar(i)("INNERTEXT"))
                Next
                Return ""
            Catch
                Throw
            End Try
        End Function

        Private Sub ProcSetEnt(ByVal StrName As String, ByVal StrValue As String)
            Dim i As Integer
            Try
                ' Collection items cannot be changed in place, so INNERTEXT is removed and added
                ' again under the same key. Every entity with the name is updated, and an unknown
                ' name changes nothing.
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = StrName Then
                        ColnEntVar(i).Remove("INNERTEXT")
                        ColnEntVar(i).Add(StrValue, "INNERTEXT")
                    End If
                Next
            Catch
                Throw
            End Try
        End Sub

        Private Function FnRow(ByVal StrTable As String) As DataRow
            Try
                ' The first row of a screen table is returned, with an empty row added when the
                ' table has none, so callers can always read and write it.
                If dsFlds.Tables(StrTable).Rows.Count = 0 Then dsFlds.Tables(StrTable).Rows.Add(dsFlds.Tables(StrTable).NewRow)
                Return dsFlds.Tables(StrTable).Rows(0)
            Catch
                Throw
            End Try
        End Function

        Private Function FnStr(ByVal drRow As DataRow, ByVal StrCol As String) As String
            Try
                ' A missing column and a null value both read as "", and text is trimmed, so
                ' callers compare against "" only.
                If Not drRow.Table.Columns.Contains(StrCol) OrElse IsDBNull(drRow(StrCol)) Then Return ""
                Return Trim(CStr(drRow(StrCol)))
            Catch
                Throw
            End Try
        End Function

        '//Puts a value in a column of any type: "" as DBNull, numbers read invariant
        Private Sub ProcSetCol(ByVal drRow As DataRow, ByVal StrCol As String, ByVal StrValue As String)
            Try
                If Not drRow.Table.Columns.Contains(StrCol) Then Exit Sub
                If StrValue = "" Then
                    drRow(StrCol) = DBNull.Value
                ElseIf drRow.Table.Columns(StrCol).DataType Is GetType(String) Then
                    drRow(StrCol) = StrValue
                Else
                    ' Non-string columns get the text parsed with a "." decimal point and
                    ' converted to the column type. For example, "1234.50" into a Decimal column
                    ' stores 1234.5, while "1,5" fails to parse and throws.
                    drRow(StrCol) = Convert.ChangeType(Double.Parse(StrValue, CultureInfo.InvariantCulture), drRow.Table.Columns(StrCol).DataType)
                End If
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Dates and Frequency"
        '//Date of a text in the date format: DBNull when blank, Nothing when it is no date
        Private Function FnToDate(ByVal StrDate As String, ByVal StrField As String) As Object
            Dim DtVal As DateTime
            Try
                ' There are three results: a DateTime, DBNull for blank text, or Nothing for text
                ' that is not an exact date, such as a day the month lacks. Callers tell them
                ' apart with TypeOf ... Is DateTime.
                If StrDate = "" Then Return DBNull.Value
                If DateTime.TryParseExact(StrDate, WELNONO.Global_asax.DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, DtVal) Then Return DtVal
                ' With an empty StrField the conversion is quiet, which is how writes use it. A
                ' named field adds SI011 with its name and text.
                If StrField <> "" Then ProcAddMsg("Validations", "SI011", StrField & " " & StrDate)
                Return Nothing
            Catch
                Throw
            End Try
        End Function

        Private Function FnDateStr(ByVal objDate As Object) As String
            Try
                ' Nothing and DBNull both give "", so a blank or invalid date prints as empty.
                If IsNothing(objDate) OrElse IsDBNull(objDate) Then Return ""
                Return CDate(objDate).ToString(WELNONO.Global_asax.DateFormat, CultureInfo.InvariantCulture)
            Catch
                Throw
            End Try
        End Function

        Private Function FnBusDate() As DateTime
            Try
                ' This throws when evBusnsDt is blank or not in the date format; each caller
                ' relies on the session sending it.
                Return DateTime.ParseExact(FnEnt("evBusnsDt"), WELNONO.Global_asax.DateFormat, CultureInfo.InvariantCulture)
            Catch
                Throw
            End Try
        End Function

        '//Kind (D, W, M, Y) and interval from the frequency XML, as attributes or as elements
        Private Function FnReadFreq(ByVal StrFreqDet As String, ByRef StrKind As String, ByRef IntEvery As Integer) As Boolean
            Dim XDoc As New XmlDocument
            Dim XKind, XEvery As XmlNode
            Try
                If StrFreqDet = "" Then Return False
                XDoc.LoadXml(StrFreqDet)
                ' The XPath unions take the first KIND and INTERVAL found anywhere, as an
                ' attribute or an element. A root with KIND="M" INTERVAL="3" reads the same as
                ' child elements KIND and INTERVAL holding M and 3.
                XKind = XDoc.SelectSingleNode("//@KIND | //KIND")
                XEvery = XDoc.SelectSingleNode("//@INTERVAL | //INTERVAL")
                If IsNothing(XKind) Or IsNothing(XEvery) Then Return False
                StrKind = UCase(Trim(XKind.InnerText))
                If Not Integer.TryParse(XEvery.InnerText, IntEvery) Then Return False
                ' The length check is needed because InStr finds an empty kind at position 1. The
                ' interval must be at least 1, so every next-date loop moves forward and ends.
                Return InStr("DWMY", StrKind) > 0 And Len(StrKind) = 1 And IntEvery >= 1
            Catch ex As XmlException
                Return False
            End Try
        End Function

        Private Function FnFreqDescr(ByVal StrKind As String, ByVal IntEvery As Integer) As String
            Try
                ' The kind's position in DWMY picks the unit, so kind W with interval 2 gives
                ' "Every 2 week(s)".
                Return "Every " & IntEvery & " " & Choose(InStr("DWMY", StrKind), "day(s)", "week(s)", "month(s)", "year(s)")
            Catch
                Throw
            End Try
        End Function

        '//The date one period on; a month end stays a month end
        Private Function FnNextDate(ByVal DtFrom As DateTime, ByVal StrKind As String, ByVal IntEvery As Integer) As DateTime
            Dim DtNext As DateTime
            Try
                Select Case StrKind
                    Case "D"
                        Return DtFrom.AddDays(IntEvery)
                    Case "W"
                        Return DtFrom.AddDays(7 * IntEvery)
                    Case Else
                        DtNext = DtFrom.AddMonths(If(StrKind = "Y", 12, 1) * IntEvery)
                        ' A start on the last day of its month is moved to the last day of the
                        ' target month. From the end of January, monthly steps give the end of
                        ' February and then the end of March, not the 28th or 29th. A day that
                        ' AddMonths clamps to a month end counts as a month end on the next step,
                        ' so the 30th of January also moves on to the end of February and then the
                        ' end of March.
                        If DtFrom.Day = DateTime.DaysInMonth(DtFrom.Year, DtFrom.Month) Then DtNext = New DateTime(DtNext.Year, DtNext.Month, DateTime.DaysInMonth(DtNext.Year, DtNext.Month))
                        Return DtNext
                End Select
            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Copies of the SI"
        Private Function FnKeyGiven() As Boolean
            Try
                ' Both checks run, so a request with neither key part gets both messages.
                If StrOprBrID = "" Then ProcAddMsg("Validations", "SI003", "Branch ID")
                If StrSIID = "" Then ProcAddMsg("Validations", "SI003", "Standing Instruction ID")
                Return Not FnFailed()
            Catch
                Throw
            End Try
        End Function

        '//A new SI (mode N) may not take a key that is already in use
        Private Function FnNewKeyTaken(ByVal StrTag As String) As Boolean
            Try
                ' Only a tag starting with N is checked, and only against unauthorised and
                ' authorised copies, so the maker of a new SI can keep saving its draft. Returning
                ' FnFailed also stops on any earlier failure message.
                If Left(StrTag, 1) = "N" AndAlso FnCopyExists("UA") Then ProcAddMsg("Validations", "SI001", StrSIID)
                Return FnFailed()
            Catch
                Throw
            End Try
        End Function

        '//Whether a copy in one of the states (letters of StrStates) exists
        Private Function FnCopyExists(ByVal StrStates As String) As Boolean
            Try
                ' STRPOS keeps a copy whose state letter appears in @St, so "DUA" matches D, U and
                ' A but not H. The count spans every history number.
                Return ObjWELNONO.FnGetValue("SELECT COUNT(*) FROM SI_tTskSIHdr WHERE OprBrID = @Br AND SIID = @Id AND STRPOS(@St, RecState) > 0", "Br", StrOprBrID, "Id", StrSIID, "St", StrStates) <> "0"
            Catch
                Throw
            End Try
        End Function

        '//Loads the copy (the newest history copy for H) into the screen dataset
        Private Function FnLoadCopy(ByVal StrState As String) As Boolean
            Dim dsCopy As DataSet
            Dim drHdr, drCopy As DataRow
            Try
                ' Only history copies have HistNo above 0, so the descending order with LIMIT 1
                ' picks the newest history copy for H and the single copy for D, U or A.
                dsCopy = ObjWELNONO.FnGetDataSet("SELECT * FROM SI_tTskSIHdr WHERE OprBrID = @Br AND SIID = @Id AND RecState = @St ORDER BY HistNo DESC LIMIT 1", "Br", StrOprBrID, "Id", StrSIID, "St", StrState)
                If dsCopy.Tables(0).Rows.Count = 0 Then Return False
                drCopy = dsCopy.Tables(0).Rows(0)
                drHdr = FnRow("SI_tTskSIHdr")
                ' Only these header columns are copied; the key stays as the screen sent it.
                For Each StrCol As String In New String() {"CyID", "SIDescr", "Dr_OprtnID", "Dr_AcctID", "InActive"}
                    drHdr(StrCol) = drCopy(StrCol)
                Next
                FnRow("TBLCONTROL")("FreqDet") = drCopy("FreqDet")
                FnRow("TBLCONTROL")("Frequency") = drCopy("Frequency")
                ' The legs are read with the header's own state and history number, so a history
                ' view shows that copy's legs.
                ProcLoadGrid(StrState, drCopy("HistNo"))
                ' The staged leg row is cleared, so its entry fields do not keep values from a
                ' previous leg.
                For Each dcCol As DataColumn In FnRow("SI_tTskSIDetl").Table.Columns
                    FnRow("SI_tTskSIDetl")(dcCol) = DBNull.Value
                Next
                ' Stored codes are described without checks, so a code that no longer exists does
                ' not make the fetch fail.
                ProcFillHdrDescr(False)
                ' The history number is passed, so a history copy shows its own ModifiedBy and
                ' ModifiedDate.
                ProcSetStatus(StrState, drCopy("HistNo"))
                Return True
            Catch
                Throw
            End Try
        End Function

        '//The copy's credit legs into the grid XML, its total and its row count
        Private Sub ProcLoadGrid(ByVal StrState As String, ByVal IntHistNo As Integer)
            Dim dsLegs As DataSet
            Dim XDoc As New XmlDocument
            Dim XRow As XmlElement
            Dim DecTot As Decimal
            Try
                dsLegs = ObjWELNONO.FnGetDataSet("SELECT * FROM SI_tTskSIDetl WHERE OprBrID = @Br AND SIID = @Id AND RecState = @St AND HistNo = @Hist ORDER BY SeqNo", "Br", StrOprBrID, "Id", StrSIID, "St", StrState, "Hist", IntHistNo)
                XDoc.AppendChild(XDoc.CreateElement("GRID"))
                For Each drLeg As DataRow In dsLegs.Tables(0).Rows
                    XRow = XDoc.DocumentElement.AppendChild(XDoc.CreateElement("ROW"))
                    For Each StrCol As String In StrLegCols
                        ' A null value gives an empty element. Dates use the screen date format,
                        ' and other values use invariant text, so amounts carry a "." decimal
                        ' point that FnGridLegs and ProcWriteCopy read back.
                        If IsDBNull(drLeg(StrCol)) Then
                            XRow.AppendChild(XDoc.CreateElement(StrCol))
                        ElseIf TypeOf drLeg(StrCol) Is DateTime Then
                            XRow.AppendChild(XDoc.CreateElement(StrCol)).InnerText = FnDateStr(drLeg(StrCol))
                        Else
                            XRow.AppendChild(XDoc.CreateElement(StrCol)).InnerText = Convert.ToString(drLeg(StrCol), CultureInfo.InvariantCulture)
                        End If
                    Next
                    ' The total adds only non-null amounts; a copy with no legs gives 0.
                    If Not IsDBNull(drLeg("Cr_Amt")) Then DecTot += drLeg("Cr_Amt")
                Next
                With FnRow("TBLCONTROL")
                    ' With no legs the grid XML is "", which FnGridLegs reads as no legs. Pending
                    ' deletions are cleared and the row count matches the loaded legs.
                    .Item("CRDTDET_GrdXml") = If(dsLegs.Tables(0).Rows.Count = 0, "", XDoc.OuterXml)
                    .Item("CRDTDET_TotXml") = "<TOT><Cr_Amt>" & DecTot.ToString(CultureInfo.InvariantCulture) & "</Cr_Amt></TOT>"
                    .Item("CRDTDET_DelRows") = ""
                    .Item("CRDTDET_GridRecCnt") = dsLegs.Tables(0).Rows.Count
                End With
            Catch
                Throw
            End Try
        End Sub

        '//Status bar values of the copy: state, pending change of an authorised SI, last change
        Private Sub ProcSetStatus(ByVal StrState As String, Optional ByVal IntHistNo As Integer = 0)
            Dim dsCopy As DataSet
            Try
                ' The state's position in "DUAH " picks the label, so " " gives the fifth one, "".
                ProcSetEnt("evRecStatus", Choose(InStr("DUAH ", StrState), "Draft", "Unauthorised", "Authorised", "History", ""))
                ' Y means an authorised SI has a pending unauthorised change; both queries always
                ' run.
                ProcSetEnt("evRecModifiedStatus", If(FnCopyExists("A") And FnCopyExists("U"), "Y", "N"))
                ' The modifier is taken from exactly this copy. The HistNo defaults to 0, which
                ' every draft, unauthorised and authorised copy has.
                dsCopy = ObjWELNONO.FnGetDataSet("SELECT ModifiedBy, ModifiedDate FROM SI_tTskSIHdr WHERE OprBrID = @Br AND SIID = @Id AND RecState = @St AND HistNo = @Hist", "Br", StrOprBrID, "Id", StrSIID, "St", StrState, "Hist", IntHistNo)
                If dsCopy.Tables(0).Rows.Count = 0 Then
                    ProcSetEnt("evModifiedBy", "")
                    ProcSetEnt("evModifiedDate", "")
                Else
                    ProcSetEnt("evModifiedBy", CStr(dsCopy.Tables(0).Rows(0)(0)))
                    ProcSetEnt("evModifiedDate", CStr(dsCopy.Tables(0).Rows(0)(1)))
                End If
            Catch
                Throw
            End Try
        End Sub

        '//Credit legs of the grid XML, one dictionary of column texts a leg
        Private Function FnGridLegs() As List(Of Dictionary(Of String, String))
            Dim LstLegs As New List(Of Dictionary(Of String, String))
            Dim DicLeg As Dictionary(Of String, String)
            Dim XDoc As New XmlDocument
            Try
                If FnStr(FnRow("TBLCONTROL"), "CRDTDET_GrdXml") = "" Then Return LstLegs
                XDoc.LoadXml(FnStr(FnRow("TBLCONTROL"), "CRDTDET_GrdXml"))
                ' The ROW children of the root are read whatever the root is called. A column
                ' element that is missing reads as "".
                For Each XRow As XmlNode In XDoc.SelectNodes("/*/ROW")
                    DicLeg = New Dictionary(Of String, String)
                    For Each StrCol As String In StrLegCols
                        DicLeg(StrCol) = If(IsNothing(XRow(StrCol)), "", Trim(XRow(StrCol).InnerText))
                    Next
                    ' A leg without SeqNo takes its position, so a third row with a blank SeqNo
                    ' gets "3".
                    If DicLeg("SeqNo") = "" Then DicLeg("SeqNo") = CStr(LstLegs.Count + 1)
                    LstLegs.Add(DicLeg)
                Next
                Return LstLegs
            Catch
                Throw
            End Try
        End Function

        Private Sub ProcDeleteCopy(ByVal StrState As String)
            Try
                ' Only HistNo 0 rows are deleted, so history copies are never touched. The legs go
                ' before their header.
                ObjWELNONO.FnExecute("DELETE FROM SI_tTskSIDetl WHERE OprBrID = @Br AND SIID = @Id AND RecState = @St AND HistNo = 0", "Br", StrOprBrID, "Id", StrSIID, "St", StrState)
                ObjWELNONO.FnExecute("DELETE FROM SI_tTskSIHdr WHERE OprBrID = @Br AND SIID = @Id AND RecState = @St AND HistNo = 0", "Br", StrOprBrID, "Id", StrSIID, "St", StrState)
            Catch
                Throw
            End Try
        End Sub

        '//The screen's SI (header and grid legs) as the copy of the state, the user as its maker
        Private Sub ProcWriteCopy(ByVal StrState As String)
            Dim drHdr As DataRow = FnRow("SI_tTskSIHdr")
            Dim DicLeg As Dictionary(Of String, String)
            Dim objAmt As Object
            Try
                ' Deleting first makes a second save of the same state replace the copy instead of
                ' adding a duplicate.
                ProcDeleteCopy(StrState)
                ' MakerId and ModifiedBy are both the current user. ModifiedDate is stored as text
                ' in the date format followed by a 24-hour time.
                ObjWELNONO.FnExecute("INSERT INTO SI_tTskSIHdr (OprBrID, SIID, RecState, HistNo, CyID, SIDescr, Dr_OprtnID, Dr_AcctID, InActive, FreqDet, Frequency, MakerId, ModifiedBy, ModifiedDate) VALUES (@Br, @Id, @St, 0, @Cy, @Descr, @DrOp, @DrAc, @InAct, @FreqDet, @Freq, @Usr, @Usr, @ModDt)", _
                    "Br", StrOprBrID, "Id", StrSIID, "St", StrState, "Cy", FnStr(drHdr, "CyID"), "Descr", FnStr(drHdr, "SIDescr"), "DrOp", FnStr(drHdr, "Dr_OprtnID"), "DrAc", FnStr(drHdr, "Dr_AcctID"), "InAct", FnStr(drHdr, "InActive"), _
                    "FreqDet", FnStr(FnRow("TBLCONTROL"), "FreqDet"), "Freq", FnStr(FnRow("TBLCONTROL"), "Frequency"), "Usr", FnEnt("evUsrId"), "ModDt", Now.ToString(WELNONO.Global_asax.DateFormat & " HH:mm:ss", CultureInfo.InvariantCulture))
                For Each DicLeg In FnGridLegs()
                    objAmt = DBNull.Value
                    ' Val reads "." as the decimal point; an amount that is not numeric is stored
                    ' as null.
                    If IsNumeric(DicLeg("Cr_Amt")) Then objAmt = CDec(Val(DicLeg("Cr_Amt")))
                    ' Dates go through FnToDate quietly, so a date that does not parse comes back
                    ' Nothing and FnCommand stores it as null. A SeqNo that is not a number
                    ' becomes 0 through Val, and a MaxTimes that is not numeric is stored as null.
                    ObjWELNONO.FnExecute("INSERT INTO SI_tTskSIDetl (OprBrID, SIID, RecState, HistNo, SeqNo, Cr_BrID, Cr_OprtnID, Cr_AcctID, Cr_Amt, StartDt, EndDt, LstExecDt, NxtExecDt, ""freeze"", FreezeUpto, CarryForward, MaxTimes, ResetFailure) VALUES (@Br, @Id, @St, 0, @Seq, @CrBr, @CrOp, @CrAc, @Amt, @Start, @End, @Lst, @Nxt, @Frz, @FrzUpto, @Carry, @Max, @Reset)", _
                        "Br", StrOprBrID, "Id", StrSIID, "St", StrState, "Seq", CInt(Val(DicLeg("SeqNo"))), "CrBr", DicLeg("Cr_BrID"), "CrOp", DicLeg("Cr_OprtnID"), "CrAc", DicLeg("Cr_AcctID"), "Amt", objAmt, _
                        "Start", FnToDate(DicLeg("StartDt"), ""), "End", FnToDate(DicLeg("EndDt"), ""), "Lst", FnToDate(DicLeg("LstExecDt"), ""), "Nxt", FnToDate(DicLeg("NxtExecDt"), ""), _
                        "Frz", DicLeg("Freeze"), "FrzUpto", FnToDate(DicLeg("FreezeUpto"), ""), "Carry", DicLeg("CarryForward"), "Max", If(IsNumeric(DicLeg("MaxTimes")), CInt(Val(DicLeg("MaxTimes"))), DBNull.Value), "Reset", DicLeg("ResetFailure"))
                Next
            Catch
                Throw
            End Try
        End Sub

        '//Moves the copy to another state; into history it takes the next history number
        Private Sub ProcMoveCopy(ByVal StrFrom As String, ByVal StrTo As String)
            Dim IntHistNo As Integer
            Try
                ' The next history number is the highest one plus 1, so with history copies 1 and
                ' 2 the moved copy becomes 3, and the first one becomes 1. Other targets keep
                ' HistNo 0 because IntHistNo stays 0.
                If StrTo = "H" Then IntHistNo = CInt(ObjWELNONO.FnGetValue("SELECT COALESCE(MAX(HistNo), 0) + 1 FROM SI_tTskSIHdr WHERE OprBrID = @Br AND SIID = @Id AND RecState = 'H'", "Br", StrOprBrID, "Id", StrSIID))
                For Each StrTable As String In New String() {"SI_tTskSIDetl", "SI_tTskSIHdr"}
                    ' Legs and header move with the same filter, so they keep matching state and
                    ' history number.
                    ObjWELNONO.FnExecute("UPDATE " & StrTable & " SET RecState = @To, HistNo = @Hist WHERE OprBrID = @Br AND SIID = @Id AND RecState = @From AND HistNo = 0", "To", StrTo, "Hist", IntHistNo, "Br", StrOprBrID, "Id", StrSIID, "From", StrFrom)
                Next
                ' The approver is recorded as ModifiedBy with the current time; MakerId keeps the
                ' maker of the change.
                If StrTo = "A" Then ObjWELNONO.FnExecute("UPDATE SI_tTskSIHdr SET ModifiedBy = @Usr, ModifiedDate = @ModDt WHERE OprBrID = @Br AND SIID = @Id AND RecState = 'A'", "Usr", FnEnt("evUsrId"), "ModDt", Now.ToString(WELNONO.Global_asax.DateFormat & " HH:mm:ss", CultureInfo.InvariantCulture), "Br", StrOprBrID, "Id", StrSIID)
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Validations"
        '//Fills the description column from the code; a code that does not exist gives a message (when named)
        Private Sub ProcFillDescr(ByVal drRow As DataRow, ByVal StrCodeCol As String, ByVal StrDescrCol As String, ByVal StrSql As String, ByVal StrField As String)
            Dim StrDescr As String = ""
            Try
                ' A blank code gives a blank description without a query.
                If FnStr(drRow, StrCodeCol) <> "" Then
                    StrDescr = ObjWELNONO.FnGetValue(StrSql, "Code", FnStr(drRow, StrCodeCol))
                    ' An unknown code also blanks the description, and it raises SI004 only when a
                    ' field name is given.
                    If StrDescr = "" And StrField <> "" Then ProcAddMsg("Validations", "SI004", StrField, FnStr(drRow, StrCodeCol))
                End If
                drRow(StrDescrCol) = StrDescr
            Catch
                Throw
            End Try
        End Sub

        '//Descriptions of the header codes; with blnCheck an unknown code gives a message
        Private Sub ProcFillHdrDescr(ByVal blnCheck As Boolean)
            Dim drHdr As DataRow = FnRow("SI_tTskSIHdr")
            Try
                ' blnCheck is false when a copy is loaded, so stored codes are described without
                ' adding failure messages to a fetch.
                ProcFillDescr(drHdr, "OprBrID", "DOprBrID", "SELECT BrName FROM tblBranch WHERE BrId = @Code", If(blnCheck, "Branch ID", ""))
                ProcFillDescr(drHdr, "Dr_OprtnID", "DDr_OprtnID", "SELECT OprtnName FROM tblOperation WHERE OprtnId = @Code", If(blnCheck, "Operation ID", ""))
                ProcFillDescr(drHdr, "Dr_AcctID", "DDr_AcctID", "SELECT AcctName FROM tblAccount WHERE AcctId = @Code", If(blnCheck, "Account ID", ""))
            Catch
                Throw
            End Try
        End Sub

        Private Function FnExists(ByVal StrSql As String, ByVal StrField As String, ByVal StrCode As String, ByVal ParamArray ArrParams() As Object) As Boolean
            Try
                ' A blank code gives SI003 and a code that is not found gives SI004. Both return
                ' False, so callers can skip checks that depend on the code.
                If StrCode = "" Then
                    ProcAddMsg("Validations", "SI003", StrField)
                    Return False
                End If
                ' ArrParams is passed on as the array that FnGetValue's ParamArray takes.
                If ObjWELNONO.FnGetValue(StrSql, ArrParams) = "" Then
                    ProcAddMsg("Validations", "SI004", StrField, StrCode)
                    Return False
                End If
                Return True
            Catch
                Throw
            End Try
        End Function

        '//Account of the branch and operation, in the SI currency
        Private Sub ProcValidateAcct(ByVal StrBr As String, ByVal StrOp As String, ByVal StrAcct As String)
            Try
                ' The account must exist for both the given branch and the given operation.
                If FnExists("SELECT AcctId FROM tblAccount WHERE AcctId = @Ac AND BrId = @Br AND OprtnId = @Op", "Account ID", StrAcct, "Ac", StrAcct, "Br", StrBr, "Op", StrOp) Then
                    ' The currency is compared only when the SI has one and the account exists; a
                    ' mismatch gives SI005.
                    If FnStr(FnRow("SI_tTskSIHdr"), "CyID") <> "" AndAlso ObjWELNONO.FnGetValue("SELECT CyId FROM tblAccount WHERE AcctId = @Ac", "Ac", StrAcct) <> FnStr(FnRow("SI_tTskSIHdr"), "CyID") Then ProcAddMsg("Validations", "SI005", StrAcct, FnStr(FnRow("SI_tTskSIHdr"), "CyID"))
                End If
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Every check runs and adds its own message instead of stopping at the first, so the user
        ''' sees all the problems at once.
        ''' </summary>
        Private Sub ProcValidate(ByVal blnAllowOverride As Boolean)
            Dim drHdr As DataRow = FnRow("SI_tTskSIHdr")
            Dim LstLegs As List(Of Dictionary(Of String, String)) = FnGridLegs()
            Dim objStart, objEnd As Object
            Try
                FnExists("SELECT BrId FROM tblBranch WHERE BrId = @Br", "Branch ID", StrOprBrID, "Br", StrOprBrID)
                FnExists("SELECT CyId FROM tblCurrency WHERE CyId = @Cy", "Currency ID", FnStr(drHdr, "CyID"), "Cy", FnStr(drHdr, "CyID"))
                FnExists("SELECT OprtnId FROM tblOperation WHERE OprtnId = @Op", "Operation ID", FnStr(drHdr, "Dr_OprtnID"), "Op", FnStr(drHdr, "Dr_OprtnID"))
                ProcValidateAcct(StrOprBrID, FnStr(drHdr, "Dr_OprtnID"), FnStr(drHdr, "Dr_AcctID"))
                ' An SI needs at least one credit leg in the grid.
                If LstLegs.Count = 0 Then ProcAddMsg("Validations", "SI006")
                For Each DicLeg As Dictionary(Of String, String) In LstLegs
                    FnExists("SELECT BrId FROM tblBranch WHERE BrId = @Br", "Branch ID", DicLeg("Cr_BrID"), "Br", DicLeg("Cr_BrID"))
                    FnExists("SELECT OprtnId FROM tblOperation WHERE OprtnId = @Op", "Operation ID", DicLeg("Cr_OprtnID"), "Op", DicLeg("Cr_OprtnID"))
                    ProcValidateAcct(DicLeg("Cr_BrID"), DicLeg("Cr_OprtnID"), DicLeg("Cr_AcctID"))
                    ' A blank or non-numeric amount reads as 0 through Val, so it also gives
                    ' SI007.
                    If Val(DicLeg("Cr_Amt")) <= 0 Then ProcAddMsg("Validations", "SI007", DicLeg("SeqNo"))
                    objStart = FnToDate(DicLeg("StartDt"), "Start Date")
                    objEnd = FnToDate(DicLeg("EndDt"), "End Date")
                    ' The Freeze Upto date is only checked for format.
                    FnToDate(DicLeg("FreezeUpto"), "Freeze Upto")
                    ' The order of start and end is checked only when both are valid dates.
                    If TypeOf objStart Is DateTime AndAlso TypeOf objEnd Is DateTime AndAlso objStart > objEnd Then ProcAddMsg("Validations", "SI008", DicLeg("SeqNo"))
                    If DicLeg("Freeze") = "Y" And DicLeg("FreezeUpto") = "" Then ProcAddMsg("Validations", "SI009", DicLeg("SeqNo"))
                    ' A start before the business date is a BRExceptions message, skipped when an
                    ' override is allowed. When it is raised, FnFailed still counts it and blocks
                    ' the confirm.
                    If Not blnAllowOverride AndAlso TypeOf objStart Is DateTime AndAlso objStart < FnBusDate() Then ProcAddMsg("BRExceptions", "SI010", DicLeg("SeqNo"))
                Next
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Execute and Print"
        '//Each due credit leg of the authorised SI: last date = business date, next date one period on
        Private Sub ProcExecute()
            Dim dsLegs As DataSet
            ' The business date is parsed once and used for every leg.
            Dim DtBus As DateTime = FnBusDate()
            Dim DtNext As DateTime
            Dim StrKind As String
            Dim IntEvery, IntDone As Integer
            Try
                If Not FnCopyExists("A") Then
                    ProcAddMsg("Validations", "SI002", StrSIID)
                    Exit Sub
                End If
                ' Joining on state and history number returns only the authorised copy's legs,
                ' each carrying the header's FreqDet and InActive.
                dsLegs = ObjWELNONO.FnGetDataSet("SELECT h.FreqDet, h.InActive, d.* FROM SI_tTskSIHdr h JOIN SI_tTskSIDetl d ON d.OprBrID = h.OprBrID AND d.SIID = h.SIID AND d.RecState = h.RecState AND d.HistNo = h.HistNo WHERE h.OprBrID = @Br AND h.SIID = @Id AND h.RecState = 'A' ORDER BY d.SeqNo", "Br", StrOprBrID, "Id", StrSIID)
                For Each drLeg As DataRow In dsLegs.Tables(0).Rows
                    ' A leg is skipped when its frequency cannot be read or the SI is inactive.
                    If Not FnReadFreq(FnStr(drLeg, "FreqDet"), StrKind, IntEvery) Or FnStr(drLeg, "InActive") = "Y" Then Continue For
                    ' A leg is due only when its next date is set and is on or before the business
                    ' date; a leg whose next date was blanked is never due again.
                    If IsDBNull(drLeg("NxtExecDt")) OrElse drLeg("NxtExecDt") > DtBus Then Continue For
                    If Not IsDBNull(drLeg("StartDt")) AndAlso drLeg("StartDt") > DtBus Then Continue For
                    If Not IsDBNull(drLeg("EndDt")) AndAlso drLeg("EndDt") < DtBus Then Continue For
                    ' A frozen leg waits while FreezeUpto is on or after the business date; a
                    ' freeze with no date does not hold it.
                    If FnStr(drLeg, "Freeze") = "Y" AndAlso Not IsDBNull(drLeg("FreezeUpto")) AndAlso drLeg("FreezeUpto") >= DtBus Then Continue For
                    ' A null or 0 MaxTimes means no limit; otherwise ExecCount must stay below it.
                    If Not IsDBNull(drLeg("MaxTimes")) AndAlso drLeg("MaxTimes") > 0 AndAlso drLeg("ExecCount") >= drLeg("MaxTimes") Then Continue For
                    DtNext = drLeg("NxtExecDt")
                    ' The next date moves past the business date in whole periods. A monthly leg
                    ' that has missed two periods therefore gets one execution, and the next date
                    ' after the business date.
                    Do While DtNext <= DtBus
                        DtNext = FnNextDate(DtNext, StrKind, IntEvery)
                    Loop
                    ' A next date past the end date is stored as null, which ends the leg. The
                    ' update filters on state A, whose rows all have HistNo 0.
                    ObjWELNONO.FnExecute("UPDATE SI_tTskSIDetl SET LstExecDt = @Bus, NxtExecDt = @Nxt, ExecCount = ExecCount + 1 WHERE OprBrID = @Br AND SIID = @Id AND RecState = 'A' AND SeqNo = @Seq", _
                        "Bus", DtBus, "Nxt", If(Not IsDBNull(drLeg("EndDt")) AndAlso DtNext > drLeg("EndDt"), DBNull.Value, DtNext), "Br", StrOprBrID, "Id", StrSIID, "Seq", drLeg("SeqNo"))
                    IntDone += 1
                Next
                ' Executing nothing raises SI014, which counts as a failure and makes FnSetToDB
                ' roll back.
                If IntDone = 0 Then
                    ProcAddMsg("Validations", "SI014", StrSIID)
                Else
                    ProcAddMsg("Process", "SI025", IntDone)
                    ' The grid is reloaded from the authorised copy, so the screen shows the new
                    ' dates.
                    ProcLoadGrid("A", 0)
                End If
            Catch
                Throw
            End Try
        End Sub

        '//Report of the SI on the screen (header, legs, frequency, status) under Reports/ of the site; URL in TBLCONTROLDEF
        Private Sub ProcPrint()
            Dim drHdr As DataRow = FnRow("SI_tTskSIHdr")
            Dim StrHtml As New System.Text.StringBuilder
            Dim StrFile As String
            Try
                ' Every value from the screen is HTML-encoded; the description goes through
                ' objEncoder.Decode before it is encoded.
                StrHtml.Append("<html><head><title>Standing Instruction " & FnHtml(StrOprBrID & " / " & StrSIID) & "</title></head><body><h2>Standing Instruction " & FnHtml(StrOprBrID & " / " & StrSIID) & "</h2><table border=""1"">")
                For Each ArrLine As String() In New String()() {
                        New String() {"Currency ID", FnStr(drHdr, "CyID")}, New String() {"Description", objEncoder.Decode(FnStr(drHdr, "SIDescr"))},
                        New String() {"Debit Operation ID", FnStr(drHdr, "Dr_OprtnID")}, New String() {"Debit Account ID", FnStr(drHdr, "Dr_AcctID")},
                        New String() {"InActive", FnStr(drHdr, "InActive")}, New String() {"Frequency", FnStr(FnRow("TBLCONTROL"), "Frequency")}, New String() {"Status", FnEnt("evRecStatus")}}
                    StrHtml.Append("<tr><th>" & ArrLine(0) & "</th><td>" & FnHtml(ArrLine(1)) & "</td></tr>")
                Next
                ' The leg table header uses the raw names in StrLegCols.
                StrHtml.Append("</table><h3>Credit Details</h3><table border=""1""><tr><th>" & Join(StrLegCols, "</th><th>") & "</th></tr>")
                ' The legs come from the grid XML on the screen, not from the database.
                For Each DicLeg As Dictionary(Of String, String) In FnGridLegs()
                    StrHtml.Append("<tr><td>" & Join(StrLegCols.Select(Function(StrCol) FnHtml(DicLeg(StrCol))).ToArray(), "</td><td>") & "</td></tr>")
                Next
                StrHtml.Append("</table></body></html>")
                ' Characters other than letters, digits, "_" and "-" become "_", so branch "01"
                ' with SI "A/7" gives SI_01_A_7.html.
                StrFile = "SI_" & System.Text.RegularExpressions.Regex.Replace(StrOprBrID & "_" & StrSIID, "[^A-Za-z0-9_-]", "_") & ".html"
                Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Reports"))
                ' An existing report for the same key is overwritten.
                File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Reports", StrFile), StrHtml.ToString())
                ' The page gets a site-relative URL to the file just written.
                FnRow("TBLCONTROLDEF")("URL") = "/Reports/" & StrFile
            Catch
                Throw
            End Try
        End Sub

        Private Function FnHtml(ByVal StrText As String) As String
            Try
                Return System.Net.WebUtility.HtmlEncode(StrText)
            Catch
                Throw
            End Try
        End Function
#End Region
    End Class
End Namespace
