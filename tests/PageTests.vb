''' <summary>Sign-in, opening the screens and the life of an SI, driven through the pages of the running site.</summary>
Public Class PageTests
    Private Shared ReadOnly StrBus As String = WebSession.StrBusnsDt

    <Fact>
    Public Sub SignIn_ListsTheScreensWithTheirMenuValues()
        Dim objWeb As WebSession = New WebSession().FnSignIn("MAKER1")
        ' The sign-in page shows the user, the role in brackets, the branch and the business date,
        ' in that order.
        Assert.Contains("MAKER1 [SIOPS], Head Office, business date " & StrBus, objWeb.StrHtml)
        ' The links are HTML-encoded, hence &amp;. The add and enquiry screens differ in ACR, MID
        ' and SCR, and GetIt reproduces the enquiry values in the event tests.
        Assert.Contains("/UL_SISettings_Add.aspx?ACR=NMVFCARDGUHEPLZ&amp;MID=SI01&amp;SCR=SISET&amp;MPT=", objWeb.StrHtml)
        Assert.Contains("/UL_SISettings_View.aspx?ACR=VGUHPLZ&amp;MID=SI02&amp;SCR=SIENQ&amp;MPT=", objWeb.StrHtml)
    End Sub

    <Fact>
    Public Sub OpenScreens_CaptionsHeaderCurrenciesAndAudit()
        ' The PageLoad audit count is read before sign-in. The +2 below holds only if signing in
        ' and going back to /UI_login.aspx add no PageLoad rows and each screen that is opened
        ' adds one.
        Dim IntAudits As Integer = CInt(WebSession.FnDbValue("SELECT COUNT(*) FROM tblAuditTrail WHERE Action = 'PageLoad'"))
        Dim objWeb As WebSession = New WebSession().FnSignIn("MAKER1").FnOpen("UL_SISettings_Add")
        Assert.Equal("Standing Instruction Maintenance", objWeb.FnText("LTXTPGCaption"))
        Assert.Equal("Currency", objWeb.FnText("LCBOCyID"))
        Assert.Equal("Branch ID", objWeb.FnText("LTXTOprBrID"))
        Assert.Equal("Welnono Bank-Head Office", objWeb.FnText("tdBankName"))
        Assert.Equal(StrBus, objWeb.FnText("tdBusDt"))
        Assert.Equal("MAKER1[SIOPS]", objWeb.FnText("sbUsrPnl"))
        Assert.Contains("<option value=""USD"">USD - US Dollar</option>", objWeb.StrHtml)
        ' The add screen also keeps the business date in a hidden field.
        Assert.Equal(StrBus, objWeb.FnValue("HDNBusnDt"))
        Assert.False(objWeb.FnIsDisabled("TXTOprBrID"))
        objWeb.FnGet("/UI_login.aspx").FnOpen("UL_SISettings_View")
        Assert.Equal("Standing Instruction Enquiry", objWeb.FnText("LTXTPGCaption"))
        ' The enquiry screen has VLBCyID where the add screen has CBOCyID, so its caption id
        ' differs.
        Assert.Equal("Currency ID", objWeb.FnText("LVLBCyID"))
        Assert.Equal(IntAudits + 2, CInt(WebSession.FnDbValue("SELECT COUNT(*) FROM tblAuditTrail WHERE Action = 'PageLoad'")))
    End Sub

    <Fact>
    Public Sub OpenWithoutSignIn_SendsToTheSignInPage()
        ' Without a sign-in, the page leads up to /UI_login.aspx and renders no caption.
        Dim objWeb As WebSession = New WebSession().FnGet("/UL_SISettings_Add.aspx?ACR=NMVFCARDGUHEPLZ&MID=SI01&SCR=SISET&MPT=SI")
        Assert.Equal("/UI_login.aspx", objWeb.FnLinkUp())
        Assert.Equal("", objWeb.FnText("LTXTPGCaption"))
    End Sub

    <Fact>
    Public Sub OpenWithoutMenuRights_ShowsTheSecurityMessageThenGoesUp()
        ' TELLER1 is signed in, but its role lacks the SI01 menu, so the page shows the security
        ' message instead of the screen. Acknowledging the message with O leads up to the sign-in
        ' page.
        Dim objWeb As WebSession = New WebSession().FnSignIn("TELLER1").FnGet("/UL_SISettings_Add.aspx?ACR=NMVFCARDGUHEPLZ&MID=SI01&SCR=SISET&MPT=SI")
        Assert.Equal("You have no rights to this menu.", objWeb.FnMessage())
        Assert.Equal("", objWeb.FnText("LTXTPGCaption"))
        Assert.Equal("/UI_login.aspx", objWeb.FnAnswer("O").FnLinkUp())
    End Sub

    <Fact>
    Public Sub Add_OpensNonKeyFieldsAndRefusesAnExistingKey()
        Dim StrId As String = WebSession.FnNewId("N")
        ' New with a fresh key opens the non-key fields for entry and locks the keys.
        Dim objWeb As WebSession = New WebSession().FnSignIn("MAKER1").FnOpen("UL_SISettings_Add").FnTool("N", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Null(objWeb.FnMessage())
        Assert.False(objWeb.FnIsDisabled("CBOCyID"))
        Assert.True(objWeb.FnIsDisabled("TXTSIID"))
        ' The record is created in a separate session. After a clear with Z, entering the same key
        ' again with N is refused.
        WebSession.FnMakerSave(StrId, "F", WebSession.FnLeg(1, "001", "SB0001", "10", StrBus))
        objWeb.FnTool("Z").FnTool("N", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Standing instruction " & StrId & " already exists.", objWeb.FnMessage())
    End Sub

    <Fact>
    Public Sub GridLegs_AreSavedAsDetailRowsAndShownOnFetch()
        Dim StrId As String = WebSession.FnNewId("G")
        Dim objWeb As WebSession = WebSession.FnAuthorised(StrId, WebSession.FnLeg(1, "001", "SB0001", "100", StrBus) & WebSession.FnLeg(2, "002", "SB0002", "25.5", StrBus))
        ' Two legs become two authorised detail rows, and the count comes back as text.
        Assert.Equal("2", WebSession.FnDbValue("SELECT COUNT(*) FROM SI_tTskSIDetl WHERE SIID = @Id AND RecState = 'A'", "Id", StrId))
        objWeb.FnGet("/UI_login.aspx").FnOpen("UL_SISettings_View").FnTool("V", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal(2, objWeb.FnLegCount())
        ' The 25.5 amount of leg 2 is shown with two decimals, as 25.50.
        Assert.Contains("<td>SB0002</td><td>25.50</td>", objWeb.StrHtml)
    End Sub

    <Fact>
    Public Sub Draft_SavesAndGetDraftLoadsIt()
        Dim StrId As String = WebSession.FnNewId("F")
        ' The description holds angle brackets, so that saving and loading it shows they pass
        ' through the XML message and the page markup unchanged.
        Dim objWeb As WebSession = WebSession.FnMakerSave(StrId, "F", WebSession.FnLeg(1, "001", "SB0001", "10", StrBus), "Draft <one>")
        Assert.Equal("Standing instruction " & StrId & " saved as draft.", objWeb.FnMessage())
        objWeb.FnAnswer("O")
        ' Acknowledging the draft message leaves the credit grid empty.
        Assert.Equal("", objWeb.FnValue("GRDCRDTDET"))
        objWeb.FnTool("Z").FnTool("G", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Draft", objWeb.FnText("sbRecStatus"))
        Assert.Equal("Draft <one>", objWeb.FnTextArea("MULSIDescr"))
        Assert.Equal(1, objWeb.FnLegCount())
        ' A key with an added X is not found, and the message repeats the key as it was entered.
        objWeb.FnTool("Z").FnTool("G", "TXTOprBrID", "001", "TXTSIID", StrId & "X")
        Assert.Equal("Standing instruction " & StrId & "X not found.", objWeb.FnMessage())
        ' A single quote in the key must still give the normal not-found message, with the quote
        ' in it, and not the error page.
        objWeb.FnAnswer("O").FnTool("Z").FnTool("G", "TXTOprBrID", "001", "TXTSIID", StrId & "'X")
        Assert.Equal("Standing instruction " & StrId & "'X not found.", objWeb.FnMessage())
    End Sub

    <Fact>
    Public Sub Confirm_ValidatesThenGetUnauthorisedLoadsThePendingCopy()
        Dim StrId As String = WebSession.FnNewId("C")
        ' Confirming with an empty grid is refused, and nothing is saved.
        Dim objWeb As WebSession = WebSession.FnMakerSave(StrId, "C", "")
        Assert.Equal("At least one credit leg is required.", objWeb.FnMessage())
        ' The second confirm posts the grid as one GRID element with one leg. It succeeds, and the
        ' record waits for approval.
        objWeb.FnAnswer("O").FnTool("C", "GRDCRDTDET", "<GRID>" & WebSession.FnLeg(1, "001", "SB0001", "10", StrBus) & "</GRID>")
        Assert.Equal("Standing instruction " & StrId & " confirmed, waiting for approval.", objWeb.FnMessage())
        ' U fetches the unauthorised copy, and the status bar shows its state and the maker,
        ' MAKER1.
        objWeb.FnAnswer("O").FnTool("Z").FnTool("U", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Unauthorised", objWeb.FnText("sbRecStatus"))
        Assert.Equal("MAKER1", objWeb.FnText("sbModifiedBy"))
        Assert.Equal(1, objWeb.FnLegCount())
    End Sub

    <Fact>
    Public Sub Approve_ByAnotherUserOnly()
        Dim StrId As String = WebSession.FnNewId("A")
        Dim objWeb As WebSession = WebSession.FnMakerSave(StrId, "C", WebSession.FnLeg(1, "001", "SB0001", "10", StrBus))
        ' MAKER1 confirmed the record, so an approval in the same session is refused.
        objWeb.FnAnswer("O").FnTool("Z").FnTool("U", "TXTOprBrID", "001", "TXTSIID", StrId).FnTool("A")
        Assert.Equal("The user who confirmed the record cannot approve it.", objWeb.FnMessage())
        ' CHECKER1 fetches the pending copy in a new session and approves it. The authorised
        ' header then carries CHECKER1 as ModifiedBy.
        objWeb = New WebSession().FnSignIn("CHECKER1").FnOpen("UL_SISettings_Add").FnTool("U", "TXTOprBrID", "001", "TXTSIID", StrId).FnTool("A")
        Assert.Equal("Standing instruction " & StrId & " approved.", objWeb.FnMessage())
        Assert.Equal("Authorised", objWeb.FnText("sbRecStatus"))
        Assert.Equal("CHECKER1", WebSession.FnDbValue("SELECT ModifiedBy FROM SI_tTskSIHdr WHERE SIID = @Id AND RecState = 'A'", "Id", StrId))
    End Sub

    <Fact>
    Public Sub Reject_DropsThePendingCopy()
        Dim StrId As String = WebSession.FnNewId("R")
        ' Rejecting drops the pending copy, so the later U fetch finds nothing.
        WebSession.FnMakerSave(StrId, "C", WebSession.FnLeg(1, "001", "SB0001", "10", StrBus))
        Dim objWeb As WebSession = New WebSession().FnSignIn("CHECKER1").FnOpen("UL_SISettings_Add").FnTool("U", "TXTOprBrID", "001", "TXTSIID", StrId).FnTool("R")
        Assert.Equal("Standing instruction " & StrId & " rejected.", objWeb.FnMessage())
        objWeb.FnAnswer("O").FnTool("Z").FnTool("U", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Standing instruction " & StrId & " not found.", objWeb.FnMessage())
    End Sub

    <Fact>
    Public Sub Modify_LoadsTheRecordAndShowsAPendingChange()
        Dim StrId As String = WebSession.FnNewId("M")
        Dim objWeb As WebSession = WebSession.FnAuthorised(StrId)
        ' M on an authorised record with no pending change shows Authorised and modified status N,
        ' with the description open for change.
        objWeb.FnTool("M", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Authorised", objWeb.FnText("sbRecStatus"))
        Assert.Equal("N", objWeb.FnText("sbRecModifiedStatus"))
        Assert.False(objWeb.FnIsDisabled("MULSIDescr"))
        ' Confirming a changed description creates a pending copy. Fetching again with M shows
        ' modified status Y and the changed text, so M loads the pending copy when there is one.
        objWeb.FnTool("C", "MULSIDescr", "Changed rent").FnAnswer("O").FnTool("Z").FnTool("M", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Y", objWeb.FnText("sbRecModifiedStatus"))
        Assert.Equal("Changed rent", objWeb.FnTextArea("MULSIDescr"))
    End Sub

    <Fact>
    Public Sub Open_ShowsTheRecordReadOnlyAndAnActionOpensTheAddScreen()
        Dim StrId As String = WebSession.FnNewId("V")
        Dim objWeb As WebSession = WebSession.FnAuthorised(StrId)
        ' The enquiry screen shows the fields disabled. M from there moves to the add screen,
        ' which has CBOCyID in place of VLBCyID.
        objWeb.FnGet("/UI_login.aspx").FnOpen("UL_SISettings_View").FnTool("V", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Contains("UL_SISettings_View.aspx", objWeb.StrUrl)
        Assert.Equal("USD", objWeb.FnValue("VLBCyID"))
        Assert.True(objWeb.FnIsDisabled("VLBCyID"))
        Assert.True(objWeb.FnIsDisabled("MULSIDescr"))
        objWeb.FnTool("M")
        Assert.Contains("UL_SISettings_Add.aspx", objWeb.StrUrl)
        Assert.Contains("id=""CBOCyID""", objWeb.StrHtml)
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheSIAndKeepsItsAuthorisedCopyInHistory()
        Dim StrId As String = WebSession.FnNewId("D")
        ' Deleting the authorised SI leaves exactly one header row, in state H, because string_agg
        ' over every row of the SI gives just H.
        Dim objWeb As WebSession = WebSession.FnAuthorised(StrId).FnTool("D", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Standing instruction " & StrId & " deleted.", objWeb.FnMessage())
        Assert.Equal("H", WebSession.FnDbValue("SELECT string_agg(RecState, '') FROM SI_tTskSIHdr WHERE SIID = @Id", "Id", StrId))
        ' A second delete finds no live record.
        objWeb.FnAnswer("O").FnTool("Z").FnTool("D", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Standing instruction " & StrId & " not found.", objWeb.FnMessage())
    End Sub

    <Fact>
    Public Sub History_ShowsTheLastReplacedAuthorisedCopy()
        Dim StrId As String = WebSession.FnNewId("H")
        ' Before any copy exists, H on this fresh ID finds nothing. The variant with a quote
        ' checks that a quote in the key gives the same message.
        Dim objWeb As WebSession = New WebSession().FnSignIn("CHECKER1").FnOpen("UL_SISettings_View").FnTool("H", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("Standing instruction " & StrId & " not found.", objWeb.FnMessage())
        objWeb.FnAnswer("O").FnTool("Z").FnTool("H", "TXTOprBrID", "001", "TXTSIID", StrId & "'X")
        Assert.Equal("Standing instruction " & StrId & "'X not found.", objWeb.FnMessage())
        ' The SI is authorised, then modified and confirmed with a new description, all in the
        ' session that FnAuthorised returns.
        WebSession.FnAuthorised(StrId).FnTool("M", "TXTOprBrID", "001", "TXTSIID", StrId).FnTool("C", "MULSIDescr", "Second copy")
        ' Call is needed because a Visual Basic statement cannot begin with New. The test relies
        ' on this approval by MAKER1 succeeding, which the other-user rule allows only if the
        ' change above was confirmed by a user other than MAKER1.
        Call New WebSession().FnSignIn("MAKER1").FnOpen("UL_SISettings_Add").FnTool("U", "TXTOprBrID", "001", "TXTSIID", StrId).FnTool("A")
        objWeb.FnAnswer("O").FnTool("Z").FnTool("H", "TXTOprBrID", "001", "TXTSIID", StrId)
        Assert.Equal("History", objWeb.FnText("sbRecStatus"))
        ' History shows the authorised copy that the approval replaced, with the first
        ' description, Monthly rent, and not Second copy.
        Assert.Equal("Monthly rent", objWeb.FnTextArea("MULSIDescr"))
    End Sub
End Class
