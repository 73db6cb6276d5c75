Imports System.Net.Http

''' <summary>Execute, print, clear and cancel, frequency, field event, override, GetIt, close and parent, error page: driven through the pages of the running site.</summary>
Public Class PageEventTests
    Private Shared ReadOnly StrBus As String = WebSession.StrBusnsDt

    <Fact>
    Public Sub Execute_MovesTheDueLegsOn()
        Dim StrId As String = WebSession.FnNewId("E")
        ' Leg 1 starts on the business date and is due. Leg 2 gets 20/01/2027 as its extra
        ' argument, and the assertion below expects that date back unchanged as its next date, so
        ' it is not yet due and only one leg runs.
        Dim objWeb As WebSession = WebSession.FnAuthorised(StrId, WebSession.FnLeg(1, "001", "SB0001", "100", StrBus, StrBus) & WebSession.FnLeg(2, "001", "SB0001", "5", StrBus, "20/01/2027"))
        objWeb.FnTool("M", "TXTOprBrID", "001", "TXTSIID", StrId).FnTool("E")
        Assert.Equal("1 credit leg(s) executed.", objWeb.FnMessage())
        ' Worked example: leg 1 runs on the business date 15/01/2027, so the earliest LstExecDt is
        ' 15/01/2027 and its monthly next date moves to 15/02/2027. Leg 2 has no LstExecDt, which
        ' MIN skips, and keeps 20/01/2027. The next dates are joined in SeqNo order.
        Assert.Equal("15/01/2027 15/02/2027 20/01/2027", WebSession.FnDbValue("SELECT to_char(MIN(LstExecDt), 'DD/MM/YYYY') || ' ' || string_agg(to_char(NxtExecDt, 'DD/MM/YYYY'), ' ' ORDER BY SeqNo) FROM SI_tTskSIDetl WHERE SIID = @Id AND RecState = 'A'", "Id", StrId))
        ' After the message is acknowledged, a second run on the same business date finds leg 1 at
        ' 15/02/2027 and leg 2 at 20/01/2027, so nothing is due.
        objWeb.FnAnswer("O").FnTool("E")
        Assert.Equal("Nothing of standing instruction " & StrId & " is due for execution.", objWeb.FnMessage())
    End Sub

    <Fact>
    Public Sub Print_WritesAReportOfTheSIAndOpensIt()
        Dim StrId As String = WebSession.FnNewId("P")
        Dim objWeb As WebSession = WebSession.FnAuthorised(StrId)
        objWeb.FnGet("/UI_login.aspx").FnOpen("UL_SISettings_View").FnTool("V", "TXTOprBrID", "001", "TXTSIID", StrId).FnTool("P")
        ' The report address is taken from the window.open call that the page writes with the
        ' target OpenReport. Group 1 is the quoted URL; if there is no match, the value is empty
        ' and the equality below fails.
        Dim StrUrl As String = System.Text.RegularExpressions.Regex.Match(objWeb.StrHtml, "window.open\('([^']*)','OpenReport'").Groups(1).Value
        ' The file name is built from branch 001 and the SI ID.
        Assert.Equal("/Reports/SI_001_" & StrId & ".html", StrUrl)
        Dim StrReport As String = objWeb.FnGet(StrUrl).StrHtml
        Assert.Contains("Standing Instruction 001 / " & StrId, StrReport)
        Assert.Contains("Monthly rent", StrReport)
        Assert.Contains("<td>SB0001</td>", StrReport)
        Assert.Contains("<td>Every 1 month(s)</td>", StrReport)
        Assert.Contains("<td>Authorised</td>", StrReport)
    End Sub

    <Fact>
    Public Sub ClearAndCancel()
        Dim StrId As String = WebSession.FnNewId("L")
        ' Mode F saves a draft, and answering the message with O leaves the screen blank, as the
        ' next two assertions expect.
        Dim objWeb As WebSession = WebSession.FnMakerSave(StrId, "F", WebSession.FnLeg(1, "001", "SB0001", "10", StrBus))
        objWeb.FnAnswer("O")
        Assert.Equal("", objWeb.FnValue("TXTSIID"))
        Assert.Equal("", objWeb.FnValue("TXTDr_AcctID"))
        ' Fetching the draft with G and then clearing with Z returns to key entry. The SI ID is
        ' enabled again, the other fields are disabled and emptied, and the status bar is blank.
        objWeb.FnTool("G", "TXTSIID", StrId).FnTool("Z")
        Assert.False(objWeb.FnIsDisabled("TXTSIID"))
        Assert.True(objWeb.FnIsDisabled("TXTDr_AcctID"))
        Assert.Equal("", objWeb.FnValue("TXTDr_AcctID"))
        Assert.Equal("", objWeb.FnText("sbRecStatus"))
    End Sub

    <Fact>
    Public Sub Frequency_DescribesItAndGivesTheNextDate()
        Dim objWeb As WebSession = New WebSession().FnSignIn("MAKER1").FnOpen("UL_SISettings_Add").FnTool("N", "TXTOprBrID", "001", "TXTSIID", WebSession.FnNewId("Q"))
        ' Worked example: every 2 weeks from 05/01/2027 gives 05/01 and 19/01, and 19/01/2027 is
        ' the first of these that is not before the business date 15/01/2027.
        objWeb.FnPost("BTNFrequency", New Dictionary(Of String, String) From {{"HDNFreqDet", "<FREQ KIND=""W"" INTERVAL=""2"" />"}, {"TTDStartDt", "05/01/2027"}})
        Assert.Equal("19/01/2027", objWeb.FnValue("LBLNxtExecDt"))
        Assert.Contains("FnShowFrequency('Every 2 week(s)')", objWeb.StrHtml)
        ' The frequency is posted in attribute form and comes back with KIND as its own element.
        Assert.Contains("<KIND>W</KIND>", objWeb.FnValue("HDNFreqDet"))
        ' An empty frequency is refused with a message, and no date is given.
        objWeb.FnPost("BTNFrequency", New Dictionary(Of String, String) From {{"HDNFreqDet", ""}})
        Assert.Equal("Choose a frequency.", objWeb.FnMessage())
    End Sub

    <Fact>
    Public Sub FieldEvent_FillsDescriptionsOrRefusesAnUnknownCode()
        Dim objWeb As WebSession = New WebSession().FnSignIn("MAKER1").FnOpen("UL_SISettings_Add").FnTool("N", "TXTOprBrID", "001", "TXTSIID", WebSession.FnNewId("K"))
        ' One post of the hidden button carries several codes at once. Every description is
        ' filled, including DTXTOprBrID for the branch entered earlier with the N tool, and no
        ' message is raised.
        objWeb.FnPost("btnHidden", New Dictionary(Of String, String) From {{"TXTDr_OprtnID", "CA"}, {"TXTDr_AcctID", "CA0001"}, {"TXTCr_BrID", "002"}})
        Assert.Null(objWeb.FnMessage())
        Assert.Equal("Head Office", objWeb.FnValue("DTXTOprBrID"))
        Assert.Equal("Current Account", objWeb.FnValue("DTXTDr_OprtnID"))
        Assert.Equal("Acme Current", objWeb.FnValue("DTXTDr_AcctID"))
        Assert.Equal("City Branch", objWeb.FnValue("DTXTCr_BrID"))
        ' An unknown credit account is refused with a message that names the code.
        objWeb.FnPost("btnHidden", New Dictionary(Of String, String) From {{"TXTCr_AcctID", "XX9"}})
        Assert.Equal("Account ID XX9 does not exist.", objWeb.FnMessage())
    End Sub

    <Fact>
    Public Sub BusinessRuleException_YesSavesWithOverride()
        Dim StrId As String = WebSession.FnNewId("B")
        ' The start date 10/01/2027 is before the business date, which is a business rule
        ' exception. The page asks yes or no and writes nothing, so the header query returns an
        ' empty value.
        Dim objWeb As WebSession = WebSession.FnMakerSave(StrId, "C", WebSession.FnLeg(1, "001", "SB0001", "10", "10/01/2027"))
        Assert.Equal("Credit leg 1: the start date is before the business date. Do you want to continue?", objWeb.FnMessage())
        Assert.Contains("'yesno'", objWeb.StrHtml)
        Assert.Equal("", WebSession.FnDbValue("SELECT RecState FROM SI_tTskSIHdr WHERE SIID = @Id", "Id", StrId))
        ' Answering Y repeats the save with the exception accepted, and the header is stored in
        ' state U, waiting for approval.
        objWeb.FnAnswer("Y")
        Assert.Equal("Standing instruction " & StrId & " confirmed, waiting for approval.", objWeb.FnMessage())
        Assert.Equal("U", WebSession.FnDbValue("SELECT RecState FROM SI_tTskSIHdr WHERE SIID = @Id", "Id", StrId))
    End Sub

    <Fact>
    Public Sub GetIt_OpensTheScreenInTheModeWithTheKeys()
        Dim StrId As String = WebSession.FnNewId("I")
        Dim objWeb As WebSession = WebSession.FnAuthorised(StrId)
        ' The GetIt text is the acronym, the mode and the keys, separated by slashes. The
        ' lower-case acronym still opens the enquiry screen in mode V with branch 001 and this SI
        ' ID.
        objWeb.FnPost("btnGetIt", New Dictionary(Of String, String) From {{"txtGetIt", "siv/V/001/" & StrId}})
        Assert.Contains("UL_SISettings_View.aspx?ACR=VGUHPLZ&MID=SI02&SCR=SIENQ", objWeb.StrUrl)
        Assert.Equal(StrId, objWeb.FnValue("TXTSIID"))
        Assert.Equal("Authorised", objWeb.FnText("sbRecStatus"))
        Dim StrBefore As String = objWeb.StrUrl
        ' An unknown acronym leaves the page where it was and puts the focus back on the GetIt
        ' box.
        objWeb.FnPost("btnGetIt", New Dictionary(Of String, String) From {{"txtGetIt", "nosuch"}})
        Assert.Equal(StrBefore, objWeb.StrUrl)
        Assert.Contains("document.getElementById('txtGetIt').focus()", objWeb.StrHtml)
    End Sub

    <Fact>
    Public Sub CloseAndParent_GoToTheMenuLinks()
        Dim objWeb As WebSession = New WebSession().FnSignIn("MAKER1").FnOpen("UL_SISettings_Add").FnPost("BtnClose")
        Assert.Equal("/UI_login.aspx", objWeb.FnLinkUp())
        ' With CHILD=YES in the query, the view screen shows the parent button, which, like Close,
        ' leads up to the sign-in page.
        objWeb.FnGet("/UL_SISettings_View.aspx?ACR=VGUHPLZ&MID=SI02&SCR=SIENQ&MPT=SI&CHILD=YES")
        Assert.Contains("id=""BtnParent""", objWeb.StrHtml)
        Assert.Equal("/UI_login.aspx", objWeb.FnPost("BtnParent").FnLinkUp())
    End Sub

    <Fact>
    Public Sub AFailureShowsTheErrorPage()
        Dim objWeb As WebSession = New WebSession().FnSignIn("MAKER1").FnOpen("UL_SISettings_Add")
        ' A Nothing value for txtGetIt makes the page fail with a null reference. The test expects
        ' the error page, with the exception text in its ErrMsg element.
        objWeb.FnPost("btnGetIt", New Dictionary(Of String, String) From {{"txtGetIt", Nothing}})
        Assert.EndsWith("/Includes/TTErrPage.aspx", objWeb.StrUrl)
        Assert.Contains("Object reference not set to an instance of an object", objWeb.FnText("ErrMsg"))
    End Sub
End Class
