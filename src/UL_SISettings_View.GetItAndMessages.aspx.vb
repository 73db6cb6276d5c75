Imports System.Xml
Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class UL_SISettings_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' FnGetIt reads the typed Get It value straight from Request.Form("txtGetIt"), not from this
    ''' control's Value. FnShowMsgPage writes the screen-type flag it sends to the client script
    ''' into HdnScrType.
    ''' </summary>
    Protected WithEvents btnGetIt As HtmlInputButton
    Protected WithEvents HdnScrType As HtmlInputHidden
    Protected WithEvents txtGetIt As HtmlInputText

#Region "Tool Bar Action"
    ''' <summary>
    ''' Branches on the trimmed ToolTxt value, not on Action: "G" is draft, "H" is history, "U" is
    ''' unauthorised, and any other value does nothing. In view mode (evOprtnTag "V") the page
    ''' records the call in session, switches the tag, saves state and redirects to StrAddPageName.
    ''' In other modes it switches the tag, runs the matching proc on this page and then saves
    ''' state.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            Dim StrMnuId As String
            Dim StrScrId As String
            Dim StrScrPath As String
            Dim StrAccessRights As String

            ' HdnPageQryStrVal holds pipe-separated values that FnRetPageHdnVal reads by 1-based
            ' position. For example, "M1|S2|Path|RW" read at position 2 gives "S2".
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            StrScrPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
            StrAccessRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights)

            If ToolTxt.Value.Trim = "G" Then
                ' The audit row is skipped when blnFrmShowMsg is True. Otherwise each G, H or U
                ' action writes one row dated with today's date in Global_asax.DateFormat.
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                ' Session key ScrId & "CALLED" keeps the requested action letter. The tag and the
                ' dataset are saved to storage and session before the redirect is issued.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Redirect with False does not end the response, so the rest of the method
                        ' still runs. Child pages get the same query string with CHILD=YES added.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrScrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?" & "ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrScrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' The tag is set before the proc runs, and storage and session are written
                    ' after it. Any change the proc makes to the entity collection or dsFlds is
                    ' therefore part of the saved state.
                    ProcGetDraftAction()

                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "History")
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrScrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?" & "ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrScrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()

                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrScrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?" & "ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrScrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()

                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Get It Button Code"
    ''' <summary>
    ''' Asks objUIFunctions.FnGetItCommon to resolve the uppercased Get It text for the current
    ''' screen, user and job role. A Nothing result returns focus to the text box and stops.
    ''' Request.Form("txtGetIt") must be posted, because ToUpper on Nothing throws
    ''' NullReferenceException.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrGetItValue As String
            Dim objGetKey As Collection
            Dim StrPageQryStr As String

            StrGetItValue = Request.Form("txtGetIt").ToUpper
            objGetKey = New Collection
            objGetKey = objUIFunctions.FnGetItCommon(StrGetItValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId), Session("evUsrId"), Session("evJobRole"))

            If IsNothing(objGetKey) Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session("BtnTriggered") = "btnGetIt"

            ' The comparison with -1 matches a True flag, because True converts to -1 in Visual
            ' Basic.
            If objGetKey("HasValues") = -1 Then
                StrPageQryStr = HdnPageQryStrVal.Value

                ' HdnPageQryStrVal is swapped to the target screen's four pipe-separated values
                ' and restored at the end. This keeps the target's values only for the length of
                ' this request.
                HdnPageQryStrVal.Value = objGetKey("MnuId") + "|"
                HdnPageQryStrVal.Value += objGetKey("ScreenId") + "|"
                HdnPageQryStrVal.Value += objGetKey("MenuPath") + "|"
                HdnPageQryStrVal.Value += objGetKey("AccessRights")

                ' The session string joins acronym, screen type, mode and key fields with
                ' StrSeperator. For example, "ABC", "EV", "V" and "K1" give "ABC", sep, "EV", sep,
                ' "V", sep, "K1".
                Session.Item(objGetKey("ScreenId") & "CALLED") = objGetKey("ScrAcronym") + StrSeperator
                Session.Item(objGetKey("ScreenId") & "CALLED") += objGetKey("ScrType") + StrSeperator

                Session.Item(objGetKey("ScreenId") & "CALLED") += objGetKey("Mode") + StrSeperator


                Session.Item(objGetKey("ScreenId") & "CALLED") += objGetKey("KeyFields")

                Session.Item(objGetKey("ScreenId") & "PrntTlBarAXN") = objGetKey("Mode")

                ' When SplitLength is above 1, "EV" and "N" screens open in a new window through a
                ' startup script, and only "EV" also sets evScrType in session. All other cases
                ' redirect.
                If objGetKey("SplitLength") > 1 Then
                    Select Case UCase(objGetKey("ScrType"))
                        Case "EV"
                            Session.Item("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", objGetKey("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", objGetKey("PageType"))
                        Case Else
                            Response.Redirect(objGetKey("PageType"), False)
                    End Select
                Else
                    Response.Redirect(objGetKey("PageType"), False)
                End If

                ' This line is reached even after a redirect, because Redirect is called with
                ' endResponse False.
                HdnPageQryStrVal.Value = StrPageQryStr
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnChangeColValues"
    ''' <summary>
    ''' ColnEntVar is an array of Collections, each keyed by "NAME" and "INNERTEXT". Every entry
    ''' whose NAME matches is updated, not just the first, and no match leaves everything unchanged.
    ''' ColnEntVar must not be Nothing, or UBound throws.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i As Integer
            Dim j As Integer

            j = UBound(ColnEntVar)
            For i = 0 To j
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    Dim str
                    str = ColnEntVar(i).Item("INNERTEXT")
                    ' A Collection item cannot be assigned by key, so the old value is removed and
                    ' re-added under the same key. With Append, "A" then "B" gives "AB".
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(str + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnRtnColValue"
    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. The result is "" when
    ''' ColnEntVar is Nothing or no name matches, so a missing name and an empty value look the same
    ''' to the caller.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim Ret As String
            Dim i As Integer
            Dim j As Integer

            Ret = ""
            If Not IsNothing(ColnEntVar) Then
                j = UBound(ColnEntVar)
                For i = 0 To j
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        Ret = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
            Return Ret
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function For Exceptions Messages"
    ''' <summary>
    ''' Returns True when the ERRMSG root has at least one child element named MsgType; otherwise it
    ''' returns the default False. Callers uppercase both the XML and the type so the case-sensitive
    ''' XPath match lines up. A document without an ERRMSG root makes Root Nothing, and SelectNodes
    ''' then throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim XDoc As XmlDocument
        Dim Root As XmlNode
        Dim NodeList As XmlNodeList
        Dim intCnt As Integer
        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(StrXML)
            Root = XDoc.SelectSingleNode("ERRMSG")
            NodeList = Root.SelectNodes(MsgType)
            'Validation
            intCnt = NodeList.Count
            If intCnt > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the three ByRef strings from ERRMSG/MSGBOXSET. A missing BTNTYPE, DEFFOCUS or DEFEVENT
    ''' element gives Nothing, and reading its InnerText throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Dim oXnodSet As XmlElement
        Try
            oXnodSet = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = oXnodSet("BTNTYPE").InnerText
            StrDefFocus = oXnodSet("DEFFOCUS").InnerText
            StrDefEvent = oXnodSet("DEFEVENT").InnerText
            oXnodSet = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the client message box from StrRtnErrMsg. Button settings come from MSGBOXSET when
    ''' present, otherwise from defaults chosen by Action. An Action not listed in the Select leaves
    ''' them Nothing, and they are concatenated as empty text.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrText As String
        Dim StrScript As String
        Dim StrDefEvent, StrDefFocus, StrBtnType, StrYesNotext As String
        Dim XDoc As XmlDocument
        Dim Root As XmlNode
        Dim blnIsNodExist As Boolean
        Dim StrMsgType As String
        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            Root = XDoc.SelectSingleNode("ERRMSG")

            If Root.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A", "E"
                        ' For "C", "A" and "E", a BRExceptions node turns the box into a yes/no
                        ' prompt. The P038 resource text is appended to MSGVALUE first.
                        blnIsNodExist = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))
                        If blnIsNodExist Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            'Default value of the message
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                    Case "CN"
                        ' For "CN" the yes/no form is used only when the page has a child page. In
                        ' that case P039 supplies the prompt text.
                        If blnHasChildPage Then
                            StrYesNotext = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "yes"
                        Else
                            'Default value of the message
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                End Select
            End If

            ' An "E" action with an empty MSGVALUE shows no message and only reloads the controls
            ' from the dataset. Visual Basic And does not short-circuit, so FnGetTagValue parses
            ' the XML for every action.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If

            ' The message text and the yes/no text are JavaScript-string encoded before they go
            ' inside single quotes. The three button settings are inserted as they are.
            StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefEvent & "','" & StrDefFocus & "','" & System.Web.HttpUtility.JavaScriptStringEncode(StrYesNotext) & "');"

            ' The ViewState ScrType wins when set; otherwise the flag is "Y" with a child page and
            ' "N" without. The Validations branch runs only when the Process condition fails.
            If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                Dim str As String
                If Me.ViewState("ScrType") <> Nothing Then
                    str = ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        str = "Y"
                    Else
                        str = "N"
                    End If
                End If
                HdnScrType.Value = Trim(str)
                StrScript = StrScript + "FnAfterTBaction('" & Trim(str) & "');"
            ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                ' A validation message puts back the tool-bar action saved in ViewState before the
                ' tool bar is rebuilt on the client.
                ToolTxt.Value = ViewState("PreTBAction")
                Dim str As String
                If Me.ViewState("ScrType") <> Nothing Then
                    str = ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        str = "Y"
                    Else
                        str = "N"
                    End If
                End If
                HdnScrType.Value = Trim(str)

                StrScript = StrScript + "objTB.Build('" & Trim(str) & "');" & "objTB.fnChangeTBBtn('" & Trim(str) & "');"
            End If
            StrScript = StrScript & "</SCRIPT>"

            ' Page.RegisterStartupScript ignores a second registration under the same key, so only
            ' the first "ErrorMsg" script in a request is emitted.
            RegisterStartupScript("ErrorMsg", StrScript)

            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the first TagName element's InnerXml to the current MSGVALUE text plus value; the
    ''' existing text is always read from MSGVALUE. InnerXml parses the result as markup, so text
    ''' that is not well-formed XML throws.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim XDoc As XmlDocument
        Dim XElement As XmlElement

        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(XMLStr)
            XElement = XDoc.GetElementsByTagName(TagName).Item(0)
            XElement.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the InnerXml of the first element with that name, or "" when there is none. Entities
    ''' stay escaped, so "&amp;" comes back as "&amp;amp;".
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim XDoc As XmlDocument
        Dim XNodeList As XmlNodeList
        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(Str)
            XNodeList = XDoc.GetElementsByTagName(TagName)
            If XNodeList.Count > 0 Then
                Return XNodeList(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to set the query string value in other pages"
    ''' <summary>
    ''' Positions are 1-based. For "M|S|P|R", position 2 gives "S", and position 5 gives "" because
    ''' 4 parts are fewer than 5. Position 0 passes the length check but indexes -1 and throws. The
    ''' ReDim is replaced by Split's result.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Dim strArr() As String
        Try
            ReDim strArr(4)
            strArr = Split(Value, "|")
            If strArr.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = strArr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Get all the Authorized ID for a Screen"
    ''' <summary>
    ''' Passes the session UNQID, the screen id and the key fields to
    ''' objUIFunctions.FnGetUnAuthorizedId and returns its array unchanged. The ReDim is replaced by
    ''' that result.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Dim StrUnAuthId() As String
        Dim uniqueid As String
        Try
            ReDim StrUnAuthId(2)
            uniqueid = Session("UNQID")
            StrUnAuthId = objUIFunctions.FnGetUnAuthorizedId(uniqueid, ScrId, KeyFields)
            Return StrUnAuthId
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
