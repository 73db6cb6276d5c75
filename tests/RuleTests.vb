Imports System.Xml
Imports WELNONOFRW.FRW.TTXMLMessage
Imports OM_STINSTRN

''' <summary>The rules the jobs rest on, called on the business logic, security and GetIt directly.</summary>
Public Class RuleTests
    Private Shared ReadOnly StrBus As String = WebSession.StrBusnsDt

    '//A screen request as the pages send it: entity variables and the DETAIL dataset
    Private Shared Function FnRequest(ByVal objOM As OM_SITskSettings, ByVal StrTag As String, ByVal StrSIID As String, ByVal StrGrid As String, Optional ByVal StrBusDt As String = Nothing, Optional ByVal ArrFields() As String = Nothing) As String
        ' The dataset name DETAIL becomes the root element of GetXml, so the message body reads
        ' MESSAGE, then ENTITY, DETAIL and ERRMSG.
        Dim dsFlds As New DataSet("DETAIL")
        Dim ColnEntVar As New List(Of Collection)
        ' Each string is a table name, a colon and its comma-separated columns. Every table gets
        ' exactly one empty row, so the code below can use Rows(0).
        For Each StrTable As String In New String() {"SI_tTskSIHdr:OprBrID,SIID,DOprBrID,CyID,SIDescr,Dr_OprtnID,DDr_OprtnID,Dr_AcctID,DDr_AcctID,InActive",
                                                     "TBLCONTROL:FreqDet,Frequency,CRDTDET_GrdXml,CRDTDET_TotXml,CRDTDET_DelRows,CRDTDET_GridRecCnt",
                                                     "SI_tTskSIDetl:Cr_BrID,DCr_BrID,Cr_OprtnID,DCr_OprtnID,Cr_AcctID,DCr_AcctID,StartDt,EndDt,NxtExecDt", "TBLCONTROLDEF:URL"}
            With dsFlds.Tables.Add(Split(StrTable, ":")(0))
                For Each StrCol As String In Split(Split(StrTable, ":")(1), ",")
                    .Columns.Add(StrCol)
                Next
                .Rows.Add(.NewRow())
            End With
        Next
        With dsFlds.Tables("SI_tTskSIHdr").Rows(0)
            ' These are the header values of a valid request: branch 001, currency USD, and debit
            ' account CA0001 under operation CA.
            .Item("OprBrID") = "001" : .Item("SIID") = StrSIID : .Item("CyID") = "USD" : .Item("Dr_OprtnID") = "CA" : .Item("Dr_AcctID") = "CA0001"
        End With
        ' An empty grid stays an empty string, not an empty GRID element.
        dsFlds.Tables("TBLCONTROL").Rows(0)("CRDTDET_GrdXml") = If(StrGrid = "", "", "<GRID>" & StrGrid & "</GRID>")
        If Not IsNothing(ArrFields) Then
            ' ArrFields holds pairs of name and value. For 8 items UBound is 7, so i runs 0, 2, 4,
            ' 6. A name is set in every table that has that column, and a name that matches no
            ' table is ignored.
            For i As Integer = 0 To UBound(ArrFields) - 1 Step 2
                For Each dtTable As DataTable In dsFlds.Tables
                    If dtTable.Columns.Contains(ArrFields(i)) Then dtTable.Rows(0)(ArrFields(i)) = ArrFields(i + 1)
                Next
            Next
        End If
        ' The two-argument If uses StrBusDt unless it is Nothing, so passing Nothing explicitly
        ' also falls back to the business date. Every request is made as MAKER1.
        For Each ArrVar As String() In New String()() {New String() {"evUsrId", "MAKER1"}, New String() {"evOprtnTag", StrTag}, New String() {"evBusnsDt", If(StrBusDt, StrBus)},
                                                       New String() {"evBrId", "001"}, New String() {"evUsrBrwLang", "EN"}, New String() {"evRecStatus", ""}, New String() {"evRecModifiedStatus", ""},
                                                       New String() {"evModifiedBy", ""}, New String() {"evModifiedDate", ""}, New String() {"evOMSplValue", ""}}
            ' Each variable is a Collection keyed INNERTEXT and NAME, the layout that
            ' clsXMLMessage reads and writes.
            ColnEntVar.Add(New Collection From {{ArrVar(1), "INNERTEXT"}, {ArrVar(0), "NAME"}})
        Next
        ' The schema of this dataset is handed to the business object before the message is built;
        ' the message itself carries only the data.
        objOM.ScrXmlSchema = dsFlds.GetXmlSchema()
        ' The error part is passed as an empty ERRMSG element and is inserted as given.
        Return New clsXMLMessage().FuncSetXMLString(ColnEntVar.ToArray(), dsFlds, "<ERRMSG />")
    End Function

    Private Shared Function FnReplyDoc(ByVal ArrReply() As String) As XmlDocument
        Dim XDoc As New XmlDocument
        ' In these tests, element 0 of a reply is the status, -1 on success and 0 on refusal, and
        ' element 1 is the reply message.
        XDoc.LoadXml(ArrReply(1))
        Return XDoc
    End Function

    Private Shared Function FnMsg(ByVal ArrReply() As String) As String
        ' If the reply has no MSGVALUE, SelectSingleNode gives Nothing, and the call fails with an
        ' exception rather than a failed assertion.
        Return FnReplyDoc(ArrReply).SelectSingleNode("MESSAGE/ERRMSG/MSGVALUE").InnerText
    End Function

    Private Shared Function FnLeg(ByVal StrAcct As String, ByVal StrAmt As String, ByVal StrStart As String, ByVal StrEnd As String, Optional ByVal StrFreeze As String = "N", Optional ByVal StrFreezeUpto As String = "", Optional ByVal StrBr As String = "001") As String
        ' Each Replace takes effect only where the leg text contains exactly <EndDt></EndDt>, or
        ' the N freeze pair with an empty FreezeUpto. Otherwise the text passes through unchanged.
        Return WebSession.FnLeg(1, StrBr, StrAcct, StrAmt, StrStart).Replace("<EndDt></EndDt>", "<EndDt>" & StrEnd & "</EndDt>").Replace("<Freeze>N</Freeze><FreezeUpto></FreezeUpto>", "<Freeze>" & StrFreeze & "</Freeze><FreezeUpto>" & StrFreezeUpto & "</FreezeUpto>")
    End Function

    ''' <summary>
    ''' Worked rows: branch 009 fails both the branch check and the account check, operation XX does
    ''' the same with the operation, CA0009 exists but in another currency, a start of 20/01 is
    ''' after the end of 16/01, and 31/02/2027 is not a date.
    ''' </summary>
    <Theory>
    <InlineData("SB0001|100|15/01/2027||N||001|USD|CA|CA0001", "")>
    <InlineData("|100|15/01/2027||N||001|USD|CA|CA0001", "Operation ID is required. Account ID is required.")>
    <InlineData("SB0001|100|15/01/2027||N||009|USD|CA|CA0001", "Branch ID 009 does not exist. Account ID CA0001 does not exist.")>
    <InlineData("SB0001|100|15/01/2027||N||001||CA|CA0001", "Currency ID is required.")>
    <InlineData("SB0001|100|15/01/2027||N||001|USD|XX|CA0001", "Operation ID XX does not exist. Account ID CA0001 does not exist.")>
    <InlineData("SB0001|100|15/01/2027||N||001|USD|CA|CA0009", "Account CA0009 is not in currency USD.")>
    <InlineData("SB0001|0|15/01/2027||N||001|USD|CA|CA0001", "Credit leg 1: the amount must be above 0.")>
    <InlineData("SB0001|100|20/01/2027|16/01/2027|N||001|USD|CA|CA0001", "Credit leg 1: the start date is after the end date.")>
    <InlineData("SB0001|100|15/01/2027||Y||001|USD|CA|CA0001", "Credit leg 1: freeze upto date is required when freeze is set.")>
    <InlineData("SB0001|100|31/02/2027||N||001|USD|CA|CA0001", "Start Date 31/02/2027 is not a valid date.")>
    Public Sub Confirm_ValidatesHeaderAndLegs(ByVal StrCase As String, ByVal StrExpected As String)
        ' Fields 0 to 5 describe the leg (account, amount, start, end, freeze, freeze upto), and
        ' fields 6 to 9 describe the header (branch, currency, debit operation, debit account).
        Dim ArrCase() As String = Split(StrCase, "|")
        Dim objOM As New OM_SITskSettings
        Dim StrId As String = WebSession.FnNewId("V")
        ' The False flag leaves business rule exceptions unaccepted; the next test shows the
        ' effect of True.
        Dim ArrReply() As String = objOM.FnSetToDB(FnRequest(objOM, "NC", StrId, FnLeg(ArrCase(0), ArrCase(1), ArrCase(2), ArrCase(3), ArrCase(4), ArrCase(5)), Nothing,
                                                             New String() {"OprBrID", ArrCase(6), "CyID", ArrCase(7), "Dr_OprtnID", ArrCase(8), "Dr_AcctID", ArrCase(9)}), False)
        ' On success the header is stored in state U. A refusal returns its messages joined by
        ' spaces, keeps a Validations element and writes no header row, so the query returns an
        ' empty value.
        If StrExpected = "" Then
            Assert.Equal("-1", ArrReply(0))
            Assert.Equal("U", WebSession.FnDbValue("SELECT RecState FROM SI_tTskSIHdr WHERE SIID = @Id", "Id", StrId))
        Else
            Assert.Equal("0", ArrReply(0))
            Assert.Equal(StrExpected, FnMsg(ArrReply))
            Assert.NotNull(FnReplyDoc(ArrReply).SelectSingleNode("MESSAGE/ERRMSG/Validations"))
            Assert.Equal("", WebSession.FnDbValue("SELECT RecState FROM SI_tTskSIHdr WHERE SIID = @Id", "Id", StrId))
        End If
    End Sub

    <Fact>
    Public Sub Confirm_StartBeforeBusinessDate_IsAnOverridableException()
        Dim objOM As New OM_SITskSettings
        Dim StrId As String = WebSession.FnNewId("X")
        ' A start of 14/01/2027 is one day before the business date, so the reply is a refusal
        ' that carries a BRExceptions element, not a Validations element.
        Dim ArrReply() As String = objOM.FnSetToDB(FnRequest(objOM, "NC", StrId, FnLeg("SB0001", "100", "14/01/2027", "")), False)
        Assert.Equal("0", ArrReply(0))
        Assert.NotNull(FnReplyDoc(ArrReply).SelectSingleNode("MESSAGE/ERRMSG/BRExceptions"))
        ' The same request with True accepts the exception and succeeds.
        Assert.Equal("-1", objOM.FnSetToDB(FnRequest(objOM, "NC", StrId, FnLeg("SB0001", "100", "14/01/2027", "")), True)(0))
    End Sub

    <Fact>
    Public Sub Approve_NeedsAnUnauthorisedCopyAndAnotherUser()
        Dim objOM As New OM_SITskSettings
        Dim StrId As String = WebSession.FnNewId("Y")
        ' An approval before any confirm finds no record.
        Assert.Equal("Standing instruction " & StrId & " not found.", FnMsg(objOM.FnSetToDB(FnRequest(objOM, "A", StrId, ""), False)))
        objOM.FnSetToDB(FnRequest(objOM, "NC", StrId, FnLeg("SB0001", "100", StrBus, "")), False)
        ' Every request from FnRequest has evUsrId MAKER1, so the approver is the user who
        ' confirmed, and the approval is refused.
        Assert.Equal("The user who confirmed the record cannot approve it.", FnMsg(objOM.FnSetToDB(FnRequest(objOM, "A", StrId, ""), False)))
        ' A fetch with N for a key that now exists is refused. With M and an empty branch, the
        ' missing branch is reported.
        Assert.Equal("Standing instruction " & StrId & " already exists.", FnMsg(objOM.FnFetchFrmDB(FnRequest(objOM, "N", StrId, ""), False)))
        Assert.Equal("Branch ID is required.", FnMsg(objOM.FnFetchFrmDB(FnRequest(objOM, "M", StrId, "", Nothing, New String() {"OprBrID", ""}), False)))
    End Sub

    ''' <summary>
    ''' The columns are kind, interval, start, end, business date and expected next date. Worked
    ''' rows: monthly from 31/01/2027 gives 28/02/2027 in the shorter month; from 28/02/2027, the
    ''' last day of February, it gives 31/03/2027, not 28/03; yearly from 29/02/2028 gives
    ''' 28/02/2029; every 10 days from 01/01 gives 01/01, 11/01 and 21/01, the first not before
    ''' 15/01; a weekly start of 20/01, after the business date, is itself the next date; monthly
    ''' from 10/01 gives 10/02, which is past the end of 05/02, so the result is empty.
    ''' </summary>
    <Theory>
    <InlineData("M", "1", "31/01/2027", "", "15/02/2027", "28/02/2027")>
    <InlineData("M", "1", "28/02/2027", "", "01/03/2027", "31/03/2027")>
    <InlineData("Y", "1", "29/02/2028", "", "01/03/2028", "28/02/2029")>
    <InlineData("D", "10", "01/01/2027", "", "15/01/2027", "21/01/2027")>
    <InlineData("W", "1", "20/01/2027", "", "15/01/2027", "20/01/2027")>
    <InlineData("M", "1", "10/01/2027", "05/02/2027", "15/01/2027", "")>
    Public Sub Frequency_NextDate(ByVal StrKind As String, ByVal StrEvery As String, ByVal StrStart As String, ByVal StrEnd As String, ByVal StrBusDt As String, ByVal StrNext As String)
        Dim objOM As New OM_SITskSettings
        ' The frequency is posted in attribute form through the BTNFrequency ServerClick event,
        ' and the reply dataset carries the next date and the description.
        Dim XDoc As XmlDocument = FnReplyDoc(objOM.FnCallFrmUIEvent(FnRequest(objOM, "N", "F1", "", StrBusDt, New String() {"FreqDet", "<FREQ KIND=""" & StrKind & """ INTERVAL=""" & StrEvery & """ />", "StartDt", StrStart, "EndDt", StrEnd}), "BTNFrequency", "ServerClick", False))
        Assert.Equal(StrNext, XDoc.SelectSingleNode("//SI_tTskSIDetl/NxtExecDt").InnerText)
        ' Only the start of the description is checked, because the unit after the interval
        ' differs by kind.
        Assert.StartsWith("Every " & StrEvery & " ", XDoc.SelectSingleNode("//TBLCONTROL/Frequency").InnerText)
    End Sub

    <Theory>
    <InlineData("<FREQ KIND=""M"" INTERVAL=""0"" />")>
    <InlineData("<FREQ KIND=""Q"" INTERVAL=""1"" />")>
    <InlineData("not xml")>
    Public Sub Frequency_RefusesAnUnknownChoice(ByVal StrFreqDet As String)
        Dim objOM As New OM_SITskSettings
        Dim ArrReply() As String = objOM.FnCallFrmUIEvent(FnRequest(objOM, "N", "F1", "", Nothing, New String() {"FreqDet", StrFreqDet}), "BTNFrequency", "ServerClick", False)
        Assert.Equal("0", ArrReply(0))
        Assert.Equal("Choose a frequency.", FnMsg(ArrReply))
    End Sub

    '//An authorised SI with one monthly leg inserted as it stands, then executed on the business date
    <Theory>
    <InlineData("10/01/2027", "", "N", "", "", "0", "N", "10/02/2027")>
    <InlineData("20/01/2027", "", "N", "", "", "0", "N", "")>
    <InlineData("10/01/2027", "12/01/2027", "N", "", "", "0", "N", "")>
    <InlineData("10/01/2027", "", "Y", "20/01/2027", "", "0", "N", "")>
    <InlineData("31/12/2026", "", "Y", "14/01/2027", "", "0", "N", "31/01/2027")>
    <InlineData("10/01/2027", "", "N", "", "2", "2", "N", "")>
    <InlineData("10/01/2027", "", "N", "", "", "0", "Y", "")>
    <InlineData("10/01/2027", "05/02/2027", "N", "", "", "0", "N", "-")>
    Public Sub Execute_OnlyDueLegsMoveOn(ByVal StrNext As String, ByVal StrEnd As String, ByVal StrFreeze As String, ByVal StrFreezeUpto As String, ByVal StrMax As String, ByVal StrDone As String, ByVal StrInActive As String, ByVal StrNewNext As String)
        ' Worked rows on 15/01/2027: a next date of 10/01 runs and moves to 10/02; a next date of
        ' 20/01 is not due; an end of 12/01 has passed; a freeze up to 20/01 holds; a freeze up to
        ' 14/01 has ended, so 31/12/2026 runs and moves to 31/01/2027; 2 of at most 2 runs are
        ' done; an inactive header stops the leg; with an end of 05/02 the leg runs, but 10/02 is
        ' past the end, so the next date becomes NULL.
        Dim objOM As New OM_SITskSettings
        Dim StrId As String = WebSession.FnNewId("Z")
        Dim ObjDb As New WELNONO.DAL_WELNONO.clsWELNONO
        ' The rows are inserted directly, with the header in state A and a monthly frequency, so
        ' no confirm or approval rules are involved. Every leg starts on 01/01/2027.
        ObjDb.FnExecute("INSERT INTO SI_tTskSIHdr (OprBrID, SIID, RecState, CyID, InActive, FreqDet) VALUES ('001', @Id, 'A', 'USD', @InAct, '<FREQ KIND=""M"" INTERVAL=""1"" />')", "Id", StrId, "InAct", StrInActive)
        ' freeze is a reserved word in PostgreSQL, so the column is written as a quoted lower-case
        ' identifier. NULLIF turns an empty parameter into NULL before to_date or the int cast.
        ObjDb.FnExecute("INSERT INTO SI_tTskSIDetl (OprBrID, SIID, RecState, SeqNo, Cr_Amt, StartDt, NxtExecDt, EndDt, ""freeze"", FreezeUpto, MaxTimes, ExecCount) VALUES ('001', @Id, 'A', 1, 10, '2027-01-01', to_date(@Nxt, 'DD/MM/YYYY'), to_date(NULLIF(@End, ''), 'DD/MM/YYYY'), @Frz, to_date(NULLIF(@FrzUpto, ''), 'DD/MM/YYYY'), NULLIF(@Max, '')::int, @Done::int)",
                        "Id", StrId, "Nxt", StrNext, "End", StrEnd, "Frz", StrFreeze, "FrzUpto", StrFreezeUpto, "Max", StrMax, "Done", StrDone)
        ' The request carries the default business date, and the expected dates in the rows fit
        ' 15/01/2027.
        Dim ArrReply() As String = objOM.FnSetToDB(FnRequest(objOM, "E", StrId, ""), False)
        ' The next date reads as - when it is NULL, and the last run date is blank when it is
        ' NULL, so a leg that did not run reads as its next date followed by a space.
        Dim StrAfter As String = WebSession.FnDbValue("SELECT COALESCE(to_char(NxtExecDt, 'DD/MM/YYYY'), '-') || ' ' || COALESCE(to_char(LstExecDt, 'DD/MM/YYYY'), '') FROM SI_tTskSIDetl WHERE SIID = @Id", "Id", StrId)
        If StrNewNext = "" Then
            Assert.Equal("Nothing of standing instruction " & StrId & " is due for execution.", FnMsg(ArrReply))
            Assert.Equal(StrNext & " ", StrAfter)
        Else
            Assert.Equal("1 credit leg(s) executed.", FnMsg(ArrReply))
            Assert.Equal(StrNewNext & " " & StrBus, StrAfter)
        End If
    End Sub

    <Fact>
    Public Sub GetIt_ParsesAcronymModeAndKeysForTheRole()
        Dim objUI As New WELNONO.clsUIFunctions
        ' The text splits on slashes into 4 parts: the acronym SIV, the mode V, and the keys
        ' 001/T1, which come back joined again. HasValues is expected as -1.
        Dim ColnGetIt As Collection = objUI.FnGetItCommon("SIV/V/001/T1", "SISET", "MAKER1", "SIOPS")
        Assert.Equal(-1, ColnGetIt("HasValues"))
        Assert.Equal("V", ColnGetIt("Mode"))
        Assert.Equal("001/T1", ColnGetIt("KeyFields"))
        Assert.Equal(4, ColnGetIt("SplitLength"))
        ' The acronym selects the enquiry screen and its link, with the same ACR, MID and SCR that
        ' the sign-in menu shows.
        Assert.Equal("SIENQ", ColnGetIt("ScreenId"))
        Assert.StartsWith("/UL_SISettings_View.aspx?ACR=VGUHPLZ&MID=SI02&SCR=SIENQ&MPT=", ColnGetIt("PageType"))
        ' A lower-case acronym with no mode gives an empty mode and one part.
        ColnGetIt = objUI.FnGetItCommon("sis", "SIENQ", "MAKER1", "SIOPS")
        Assert.Equal("", ColnGetIt("Mode"))
        Assert.Equal(1, ColnGetIt("SplitLength"))
        ' An unknown acronym gives Nothing, and so does a known acronym for the TELLER role.
        Assert.Null(objUI.FnGetItCommon("XYZ/V", "SISET", "MAKER1", "SIOPS"))
        Assert.Null(objUI.FnGetItCommon("SIS", "SISET", "TELLER1", "TELLER"))
    End Sub

    <Fact>
    Public Sub Security_MenuRightsOfTheRole()
        Dim objSecurity As New WELNONO.SAM.ClsSecurity
        ' The first element is -1 when the role has the menu and 0 when it has not. A refusal
        ' carries its message in a Validations element in the second element.
        Assert.Equal("-1", objSecurity.FuncisMnuValid("u", "MAKER1", "SI01", "", "001", "SIOPS", "")(0))
        Dim ArrDenied() As String = objSecurity.FuncisMnuValid("u", "TELLER1", "SI01", "", "001", "TELLER", "")
        Assert.Equal("0", ArrDenied(0))
        Assert.Contains("<Validations><MSG>You have no rights to this menu.</MSG></Validations>", ArrDenied(1))
    End Sub
End Class
