Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Collections.Generic

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A browser session on the running site: keeps the cookie, posts the form as the page's script
''' does (enabled fields, __EVENTTARGET set to the button) and reads back fields and scripts.
''' </summary>
Public Class WebSession
    ''' <summary>
    ''' The WELNONO_URL environment variable, when set, replaces the local default as the site every
    ''' request is resolved against.
    ''' </summary>
    Public Shared ReadOnly StrBaseUrl As String = If(Environment.GetEnvironmentVariable("WELNONO_URL"), "http://127.0.0.1:8080")
    Public Const StrBusnsDt As String = "15/01/2027"
    Private ReadOnly objClient As HttpClient
    Public StrHtml As String = ""
    Public StrUrl As String = ""

    ''' <summary>
    ''' Matches the attribute text of a tag: runs of characters other than &gt; and quote, or whole
    ''' quoted strings, so a &gt; inside a quoted value does not end the tag.
    ''' </summary>
    Private Const StrAttrs As String = "((?:[^>""]|""[^""]*"")*)"

    Public Sub New()
        ' Each session owns its own cookie container, so separate sessions stay signed in as
        ' different users without sharing cookies.
        objClient = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    End Sub

    ''' <summary>
    ''' Every response passes through here; the stored URL is the one the final request went to, so
    ''' later posts resolve a relative form action against the page actually shown.
    ''' </summary>
    Private Function FnKeep(ByVal objResp As HttpResponseMessage) As WebSession
        StrHtml = objResp.Content.ReadAsStringAsync().Result
        StrUrl = objResp.RequestMessage.RequestUri.ToString()
        Return Me
    End Function

    Public Function FnGet(ByVal StrPath As String) As WebSession
        ' The path is resolved against the base URL; a path starting with / replaces any path in
        ' the base.
        Return FnKeep(objClient.GetAsync(New Uri(New Uri(StrBaseUrl), StrPath)).Result)
    End Function

    Public Function FnSignIn(ByVal StrUsrId As String) As WebSession
        FnGet("/UI_login.aspx")
        ' No event target is set; the button's name and value are posted as a browser posts its
        ' clicked submit button, since FnFields leaves submit inputs out.
        Return FnPost("", New Dictionary(Of String, String) From {{"txtUsrId", StrUsrId}, {"btnSignIn", "Sign in"}})
    End Function

    '//Follows the menu link of the sign-in page that leads to the page
    Public Function FnOpen(ByVal StrPage As String) As WebSession
        ' StrPage goes into the pattern unescaped, so a dot in it matches any character; the href
        ' is HTML-decoded so &amp; becomes &, and when no link matches the empty path fetches the
        ' base URL.
        Return FnGet(WebUtility.HtmlDecode(Regex.Match(StrHtml, "href=""([^""]*" & StrPage & "[^""]*)""").Groups(1).Value))
    End Function

    Private Shared Function FnAttrs(ByVal StrTag As String) As Dictionary(Of String, String)
        Dim DicAttrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ' Bare attributes such as disabled or checked get an empty value but still become keys,
        ' which is all the presence checks need; a repeated attribute keeps its last value.
        For Each objMatch As Match In Regex.Matches(StrTag, "([\w-]+)(?:=""([^""]*)"")?")
            DicAttrs(objMatch.Groups(1).Value) = WebUtility.HtmlDecode(objMatch.Groups(2).Value)
        Next
        Return DicAttrs
    End Function

    '//The fields a browser posts: enabled inputs, checked boxes, text areas, selected options
    Public Function FnFields() As Dictionary(Of String, String)
        Dim DicFields As New Dictionary(Of String, String)
        Dim DicAttrs As Dictionary(Of String, String)
        Dim objOpt As Match
        For Each objMatch As Match In Regex.Matches(StrHtml, "<input" & StrAttrs & ">")
            DicAttrs = FnAttrs(objMatch.Groups(1).Value)
            ' Inputs with no name or marked disabled are skipped.
            If Not DicAttrs.ContainsKey("name") Or DicAttrs.ContainsKey("disabled") Then Continue For
            ' An input with no type is treated as text.
            Select Case If(DicAttrs.ContainsKey("type"), DicAttrs("type"), "text")
                ' Buttons are left out; the one that is clicked is supplied by the caller.
                Case "button", "submit"
                Case "checkbox"
                    ' A checked box posts "on" whatever its value attribute; an unchecked one
                    ' posts nothing.
                    If DicAttrs.ContainsKey("checked") Then DicFields(DicAttrs("name")) = "on"
                Case Else
                    ' Text and hidden inputs post their value unchanged, or empty when there is
                    ' none.
                    DicFields(DicAttrs("name")) = If(DicAttrs.ContainsKey("value"), DicAttrs("value"), "")
            End Select
        Next
        For Each objMatch As Match In Regex.Matches(StrHtml, "<textarea" & StrAttrs & ">(.*?)</textarea>", RegexOptions.Singleline)
            DicAttrs = FnAttrs(objMatch.Groups(1).Value)
            ' Leading CR and LF are trimmed, since markup usually puts a newline right after the
            ' opening tag.
            If Not DicAttrs.ContainsKey("disabled") Then DicFields(DicAttrs("name")) = WebUtility.HtmlDecode(objMatch.Groups(2).Value).TrimStart(vbCr, vbLf)
        Next
        For Each objMatch As Match In Regex.Matches(StrHtml, "<select" & StrAttrs & ">(.*?)</select>", RegexOptions.Singleline)
            DicAttrs = FnAttrs(objMatch.Groups(1).Value)
            If Not DicAttrs.ContainsKey("name") Or DicAttrs.ContainsKey("disabled") Then Continue For
            ' Only an option written exactly as selected="selected" followed by value is
            ' recognised; when none is written that way the field posts empty.
            objOpt = Regex.Match(objMatch.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            DicFields(DicAttrs("name")) = WebUtility.HtmlDecode(objOpt.Groups(1).Value)
        Next
        Return DicFields
    End Function

    '//Posts the form with StrTarget as __EVENTTARGET (none when empty) and the fields changed as given
    Public Function FnPost(ByVal StrTarget As String, Optional ByVal DicChanged As Dictionary(Of String, String) = Nothing) As WebSession
        Dim DicFields As Dictionary(Of String, String) = FnFields()
        If Not IsNothing(DicChanged) Then
            For Each objPair As KeyValuePair(Of String, String) In DicChanged
                ' A Nothing value removes the field, letting a caller drop one; any other value
                ' replaces or adds it.
                If IsNothing(objPair.Value) Then DicFields.Remove(objPair.Key) Else DicFields(objPair.Key) = objPair.Value
            Next
        End If
        ' With an empty target, whatever __EVENTTARGET the page holds is posted as is.
        If StrTarget <> "" Then DicFields("__EVENTTARGET") = StrTarget
        ' The first form's action is used; an empty action posts back to the current URL.
        Dim StrAction As String = WebUtility.HtmlDecode(Regex.Match(StrHtml, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Return FnKeep(objClient.PostAsync(New Uri(New Uri(StrUrl), StrAction), New FormUrlEncodedContent(DicFields)).Result)
    End Function

    '//A toolbar button: the letter in ToolTxt, posted through btnToolHidden (btnGHUHidden for G, H, U)
    Public Function FnTool(ByVal StrLetter As String, ParamArray ArrFields() As String) As WebSession
        Dim DicChanged As New Dictionary(Of String, String) From {{"ToolTxt", StrLetter}}
        ' Arguments are taken as name, value pairs; with an odd count the last name is ignored,
        ' e.g. five arguments give UBound 4, so i runs 0 and 2 only.
        For i As Integer = 0 To UBound(ArrFields) - 1 Step 2
            DicChanged(ArrFields(i)) = ArrFields(i + 1)
        Next
        Return FnPost(If("GHU".Contains(StrLetter), "btnGHUHidden", "btnToolHidden"), DicChanged)
    End Function

    '//Answers the message box as its script does: OK after a toolbar action posts Clear
    Public Function FnAnswer(ByVal StrAnswer As String) As WebSession
        ' When the page calls FnAfterTBaction, an OK answer becomes an L toolbar post instead of a
        ' message-box post.
        If StrAnswer = "O" And StrHtml.Contains("FnAfterTBaction(") Then Return FnTool("L")
        Return FnPost("btnHdnErrMsg", New Dictionary(Of String, String) From {{"HdnErrMsgvalue", StrAnswer}})
    End Function

    Public Function FnValue(ByVal StrName As String) As String
        ' StrName goes into the pattern unescaped; Nothing means no such input, "" means an input
        ' with no value attribute.
        Dim objMatch As Match = Regex.Match(StrHtml, "<input" & StrAttrs & "name=""" & StrName & """" & StrAttrs & ">")
        If Not objMatch.Success Then Return Nothing
        Return If(FnAttrs(objMatch.Value).ContainsKey("value"), FnAttrs(objMatch.Value)("value"), "")
    End Function

    Public Function FnIsDisabled(ByVal StrId As String) As Boolean
        ' A tag is counted as disabled only when the text disabled= appears in it; a bare disabled
        ' attribute is not caught.
        Return Regex.Match(StrHtml, "<(input|select|textarea)" & StrAttrs & "id=""" & StrId & """" & StrAttrs & ">").Value.Contains("disabled=")
    End Function

    '//Inner text of the element with the id
    Public Function FnText(ByVal StrId As String) As String
        ' Takes text only up to the first child tag; empty when the element is missing or starts
        ' with a tag.
        Return WebUtility.HtmlDecode(Regex.Match(StrHtml, "id=""" & StrId & """[^>]*>([^<]*)<").Groups(1).Value).Trim()
    End Function

    '//Text of the text area with the id
    Public Function FnTextArea(ByVal StrId As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(StrHtml, "<textarea[^>]*id=""" & StrId & """[^>]*>(.*?)</textarea>", RegexOptions.Singleline).Groups(1).Value).Trim()
    End Function

    '//The MSGVALUE of the message box the page opens; Nothing when it opens none
    Public Function FnMessage() As String
        ' Captures the first argument of an FnDispMsg call whose second argument is empty, a
        ' single-quoted script string that may hold backslash escapes.
        Dim objMatch As Match = Regex.Match(StrHtml, "FnDispMsg\('((?:[^'\\]|\\.)*)',''")
        If Not objMatch.Success Then Return Nothing
        ' The backslash escapes are undone before the MSGVALUE element is searched, and its text
        ' is then HTML-decoded.
        Return WebUtility.HtmlDecode(Regex.Match(Regex.Unescape(objMatch.Groups(1).Value), "<MSGVALUE>(.*?)</MSGVALUE>").Groups(1).Value)
    End Function

    Public Function FnLinkUp() As String
        ' Empty when no FnLinkUp call sits directly before a closing script tag.
        Return Regex.Match(StrHtml, "FnLinkUp\('([^']*)'\)</SCRIPT>", RegexOptions.IgnoreCase).Groups(1).Value
    End Function

    Public Function FnLegCount() As Integer
        ' The grid value has already been HTML-decoded by FnAttrs, so its ROW tags are plain; a
        ' missing field counts as 0.
        Return Regex.Matches(If(FnValue("GRDCRDTDET"), ""), "<ROW>").Count
    End Function

    '//One credit leg as the grid's add button writes it
    Public Shared Function FnLeg(ByVal IntSeq As Integer, ByVal StrBr As String, ByVal StrAcct As String, ByVal StrAmt As String, ByVal StrStart As String, Optional ByVal StrNext As String = "") As String
        ' The operation id is the first two characters of the account, e.g. SB0001 gives SB.
        Return "<ROW><SeqNo>" & IntSeq & "</SeqNo><Cr_BrID>" & StrBr & "</Cr_BrID><Cr_OprtnID>" & Left(StrAcct, 2) & "</Cr_OprtnID><Cr_AcctID>" & StrAcct & "</Cr_AcctID><Cr_Amt>" & StrAmt &
               "</Cr_Amt><StartDt>" & StrStart & "</StartDt><EndDt></EndDt><LstExecDt></LstExecDt><NxtExecDt>" & StrNext & "</NxtExecDt><Freeze>N</Freeze><FreezeUpto></FreezeUpto><CarryForward>N</CarryForward><MaxTimes></MaxTimes><ResetFailure>N</ResetFailure></ROW>"
    End Function

    Public Shared Function FnNewId(ByVal StrPrefix As String) As String
        ' Unique only to the millisecond within one day; for example, 14:03:05.123 with prefix SI
        ' gives SI140305123.
        Return StrPrefix & DateTime.Now.ToString("HHmmssfff")
    End Function

    '//Maker: opens the Add screen, N with the key, then F or C with a debit and the legs
    Public Shared Function FnMakerSave(ByVal StrSIID As String, ByVal StrLetter As String, ByVal StrGrid As String, Optional ByVal StrDescr As String = "Monthly rent") As WebSession
        Dim objWeb As New WebSession
        ' The maker first posts N with the branch and SI id to start a new record.
        objWeb.FnSignIn("MAKER1").FnOpen("UL_SISettings_Add").FnTool("N", "TXTOprBrID", "001", "TXTSIID", StrSIID)
        ' The debit account, currency, frequency and description are fixed; the legs are wrapped
        ' in a GRID root.
        Return objWeb.FnTool(StrLetter, "CBOCyID", "USD", "MULSIDescr", StrDescr, "TXTDr_OprtnID", "CA", "TXTDr_AcctID", "CA0001", "HDNFreqDet", "<FREQ KIND=""M"" INTERVAL=""1"" />", "GRDCRDTDET", "<GRID>" & StrGrid & "</GRID>")
    End Function

    '//An authorised SI: confirmed by the maker, approved by the checker
    Public Shared Function FnAuthorised(ByVal StrSIID As String, Optional ByVal StrGrid As String = Nothing) As WebSession
        Dim objWeb As WebSession
        ' Without a grid, one leg of 100 to SB0001 starting and next due on the business date is
        ' used.
        FnMakerSave(StrSIID, "C", If(StrGrid, FnLeg(1, "001", "SB0001", "100", StrBusnsDt, StrBusnsDt)))
        ' A fresh session is needed so the checker signs in with its own cookie rather than the
        ' maker's.
        objWeb = New WebSession
        objWeb.FnSignIn("CHECKER1").FnOpen("UL_SISettings_Add").FnTool("U", "TXTOprBrID", "001", "TXTSIID", StrSIID).FnTool("A")
        ' The confirmation box is answered OK before Z is posted.
        Return objWeb.FnAnswer("O").FnTool("Z")
    End Function

    Public Shared Function FnDbValue(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As String
        ' The SQL and its parameters are passed straight to the data layer's FnGetValue.
        Return New WELNONO.DAL_WELNONO.clsWELNONO().FnGetValue(StrSql, ArrParams)
    End Function
End Class
