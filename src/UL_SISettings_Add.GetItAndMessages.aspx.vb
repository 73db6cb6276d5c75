Imports System.Xml

Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Function that handles the Toolbar action performed on GetDraft, GetHistory, GetUnauthorized
    ''' </summary>
    ''' <param name="Action"></param>
    ''' <param name="blnFrmShowMsg"></param>
    ''' <returns>Message</returns>
    ''' <remarks></remarks>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMenuId As String
            Dim StrScreenId As String
            Dim StrRights As String
            Dim StrPath As String
            ' The hidden field holds menu, screen, path and rights, separated by pipes. Each call
            ' splits it again and picks one position, so an empty or short value gives empty
            ' strings rather than an error.
            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            StrScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            StrPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
            StrRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights)

            ' ToolTxt carries the toolbar code: G for draft, H for history and U for unauthorised.
            ' Any other code falls through all three branches, and the function then does nothing.
            If Me.ToolTxt.Value.Trim = "G" Then
                ' The audit row is written with today's date in the application-wide format.
                ' Because it is written only when blnFrmShowMsg is False, a call from the message
                ' path adds no second row.
                If Not blnFrmShowMsg Then 'This AuditTrail will write only when call is coming from onclick of Toolbar
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(DateAndTime.Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode the fetch is not run in this request. The tag is switched, the
                ' state is saved and the page reloads itself, leaving the session marker for page
                ' initialisation. Outside view mode the matching procedure runs at once.
                If FnRtnColValue("evOprtnTag") = "V" Then ' Check whether the screen is in view mode to avoid double calling to EB
                    ' HttpSessionState.Add replaces any value already under the key, so a repeated
                    ' action simply overwrites the earlier G, H or U.
                    Session.Add(StrScreenId & "CALLED", "G") 'This is used in page_init to check whether its a call for getting some data from database.
                    ' The tag must change before AsgnEntColintoStorage so that the stored copy
                    ' already carries G. Reversing the two calls would store the old V.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession() ' This function is to store the data in table into a session object so the same value can be sent on relaod(This has been done to handle the data reload in nonIq scenarios)
                    ' The reload URL is rebuilt from the four hidden-field parts plus StrScrType.
                    ' A child page adds CHILD=YES so that the reloaded page is again treated as a
                    ' child.
                    If IsChildPage Then
                        ' Passing False keeps the response from ending at once, so no
                        ' ThreadAbortException is raised and the Try block is left normally. The
                        ' redirect still takes effect when the response completes.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrRights & "&MID=" & StrMenuId & "&SCR=" & StrScreenId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrRights & "&MID=" & StrMenuId & "&SCR=" & StrScreenId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' The draft is fetched before storage, so the freshly loaded values are the
                    ' ones saved to storage and session.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession() 'Same values have to be passed again when control gets to you.
                End If
            ElseIf Me.ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(DateAndTime.Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScreenId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrRights & "&MID=" & StrMenuId & "&SCR=" & StrScreenId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrRights & "&MID=" & StrMenuId & "&SCR=" & StrScreenId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ' History follows the draft steps exactly; only the audit label, session
                    ' marker and procedure differ.
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf Me.ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(DateAndTime.Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScreenId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrRights & "&MID=" & StrMenuId & "&SCR=" & StrScreenId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrRights & "&MID=" & StrMenuId & "&SCR=" & StrScreenId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            ' Catch and Throw rethrow the original exception unchanged, leaving handling to the
            ' caller. Every function below uses the same pattern.
            Throw
        End Try
    End Function

    Private Function FnGetIt()
        Try
            ' The typed search text is upper-cased before the lookup.
            Dim StrToBeSearch As String = Request.Form("txtGetIt").ToUpper
            Dim MnuId As String
            Dim ColValueColl As New Collection
            ColValueColl = objUIFunctions.FnGetItCommon(StrToBeSearch, FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId), Session("evUsrId"), Session("evJobRole"))
            ' A Nothing result means the lookup gave no collection. Focus returns to the GetIt box
            ' and nothing else changes.
            If IsNothing(ColValueColl) Then
                SetFocus("txtGetIt")
                Exit Function
            Else
                Session("BtnTriggered") = "btnGetIt"
                ' -1 is the integer value of True in Visual Basic, so this tests a True flag held
                ' in the collection.
                If ColValueColl("HasValues") = -1 Then 'If the entered id has value in it.
                    ' The current hidden value is saved first. The target screen's menu, screen,
                    ' path and rights then sit in the field only while this branch runs, and the
                    ' original is put back at its end.
                    MnuId = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = ColValueColl("MnuId") + "|"
                    HdnPageQryStrVal.Value += ColValueColl("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ColValueColl("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ColValueColl("AccessRights")
                    'This session variable is used to check whether GetIt is entered in a different screen in same session
                    Session.Item(ColValueColl("ScreenId") & "CALLED") = ColValueColl("ScrAcronym") + StrSeperator
                    ' Together with the line above, the CALLED entry for the target screen is
                    ' built as acronym, type, mode and key fields joined by StrSeperator. For
                    ' example, with a separator s, this gives "ABC" s "EV" s "G" s keys.
                    Session.Item(ColValueColl("ScreenId") & "CALLED") += ColValueColl("ScrType") + StrSeperator
                    Session.Item(ColValueColl("ScreenId") & "CALLED") += ColValueColl("Mode") + StrSeperator
                    Session.Item(ColValueColl("ScreenId") & "CALLED") += ColValueColl("KeyFields")
                    Session.Item(ColValueColl("ScreenId") & "PrntTlBarAXN") = ColValueColl("Mode")
                    'This Session variable in Can and Auth are for seeting the Textbox value
                    If ColValueColl("SplitLength") > 1 Then
                        Select Case UCase(ColValueColl("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                ' Both new-window cases register under the key OpenNewWindow, and
                                ' a startup script key is emitted at most once per request.
                                RegisterStartupScript("OpenNewWindow", ColValueColl("PageType"))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", ColValueColl("PageType"))
                            Case Else
                                Response.Redirect(ColValueColl("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(ColValueColl("PageType"), False)
                    End If

                    HdnPageQryStrVal.Value = MnuId 'back to original value
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i, UIColnLen As Integer
            Dim TempStr
            ' UBound gives the last index, so the loop visits every element. ColnEntVar must
            ' already be filled, because UBound on Nothing throws.
            UIColnLen = UBound(ColnEntVar)
            For i = 0 To UIColnLen
                'INNERTEXT= Value
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    ' Every entry whose NAME matches is updated, not just the first, unlike
                    ' FnRtnColValue, which stops at the first match.
                    TempStr = ColnEntVar(i).Item("INNERTEXT")
                    ' A Collection key may exist only once, so the old INNERTEXT must be removed
                    ' before Add stores the new value under the same key. Without the Remove, Add
                    ' would throw.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ' With Append, the old text stays in front: old "AB" and ItemValue "C"
                        ' give "ABC".
                        ColnEntVar(i).Add(TempStr + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            ' The empty string is returned when ColnEntVar is Nothing or when no entry has the
            ' given NAME.
            FnRtnColValue = ""
            Dim i, UIColnLen As Integer
            If Not IsNothing(ColnEntVar) Then
                UIColnLen = UBound(ColnEntVar)
                For i = 0 To UIColnLen
                    'INNERTEXT= Value
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Function to check whether a message type is in the XML
    ''' </summary>
    ''' <param name="StrXML">Message in XML Format</param>
    ''' <param name="MsgType">Message Type Name</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim MsgCount As Integer
        Dim XElmt As System.Xml.XmlNode
        Dim XDoc As New System.Xml.XmlDocument
        Dim XNode As XmlNode
        Try
            ' A string that is not well-formed XML makes LoadXml throw, and that exception goes to
            ' the caller.
            XDoc.LoadXml(StrXML)
            ' Only a root element named ERRMSG is found. Under any other root name, XNode is
            ' Nothing and the count on the next line throws.
            XNode = XDoc.SelectSingleNode("ERRMSG")
            ' A bare name in SelectNodes matches only direct children of ERRMSG, and the match is
            ' case-sensitive. Callers therefore upper-case both the XML and the type.
            MsgCount = XNode.SelectNodes(MsgType).Count
            ' When the count is zero, the result stays at its default of False.
            If MsgCount > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Function which will set the Button Type,Default Focus,Default Event
    ''' </summary>
    ''' <param name="XDoc"></param>
    ''' <param name="StrBtnType">Button Type</param>
    ''' <param name="StrDefFocus">Default Focus</param>
    ''' <param name="StrDefEvent">Default Event</param>
    ''' <remarks></remarks>
    Private Function FnMsgBoxSettings(ByVal XDoc As System.Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XElmt As System.Xml.XmlElement
            ' Item returns the first child element of that name, so the path runs ERRMSG, then
            ' MSGBOXSET, then each setting element. A missing element leaves Nothing and makes the
            ' InnerText read throw. The three values go back through the ByRef parameters.
            XElmt = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XElmt.Item("BTNTYPE").InnerText
            StrDefFocus = XElmt.Item("DEFFOCUS").InnerText
            StrDefEvent = XElmt.Item("DEFEVENT").InnerText
            XElmt = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Function which will XML document in the java script function which will be called on Page Load
    ''' </summary>
    ''' <param name="Action">Button Clicked</param>
    ''' <param name="AfterTbAction">Parameter used for if the Error message has to be shown after Toolbar Action</param>
    ''' <remarks></remarks>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim strfuncName, XStr As String
        Dim XDoc As New System.Xml.XmlDocument
        Dim XNode As System.Xml.XmlNode
        Dim DefEvent, DefFocus, BtnType As String
        Dim blnIsValidationXml As Boolean
        Dim StrScrTypeVal As String
        Try
            XDoc.LoadXml(StrRtnErrMsg)
            XNode = XDoc.SelectSingleNode("ERRMSG")
            ' Settings carried inside the message take priority. The per-action defaults below
            ' apply only when ERRMSG has no MSGBOXSET child.
            If XNode.SelectNodes("MSGBOXSET").Count > 0 Then
                'This will be used to set the Button Type,default focus and default event.
                FnMsgBoxSettings(XDoc, BtnType, DefFocus, DefEvent)
            Else
                ' An action outside all listed cases leaves BtnType, DefFocus and DefEvent as
                ' Nothing, and they enter the script as empty strings.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P" 'Process,Validations,Discard,No,...,PrintButton,Zoom,AudiTrail,Print
                        BtnType = "ok"
                        DefFocus = "ok"
                        DefEvent = "ok"
                    Case "C", "A", "E" 'Cancel,Add,Delete
                        'If the error message type is Exception set the BtnType as YesNo
                        blnIsValidationXml = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions"))
                        If blnIsValidationXml = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            BtnType = "yesno"
                            DefFocus = "yes"
                            DefEvent = "no"
                        Else
                            BtnType = "ok"
                            DefFocus = "ok"
                            DefEvent = "ok"
                        End If
                    ' For CN, a page with a child gets a yes/no prompt whose last script argument
                    ' is the P039 text. Without a child, strfuncName stays Nothing and that
                    ' argument is empty.
                    Case "CN"
                        If blnHasChildPage Then
                            strfuncName = objTdll.FNReadResource("P039", strlang, "MSG")
                            BtnType = "yesno"
                            DefFocus = "yes"
                            DefEvent = "yes"
                        Else
                            BtnType = "ok"
                            DefFocus = "ok"
                            DefEvent = "ok"
                        End If
                End Select
            End If

            ' For action E with an empty MSGVALUE, no script is registered; the data is reloaded
            ' instead.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs() 'This function will retrive the data from the Data source 
            Else
                ' JavaScriptStringEncode escapes quotes and backslashes so the message and
                ' function name can sit inside single-quoted script literals. The button and focus
                ' values are inserted as they are.
                XStr = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & BtnType & "', 'Alert',true,'" & DefFocus & "','" & DefEvent & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strfuncName) & "');"

                ' After a toolbar action, a Process message adds a FnAfterTBaction call. Otherwise
                ' a Validations message restores the previous toolbar code and rebuilds the
                ' toolbar. A message of neither type adds nothing beyond FnDispMsg.
                If AfterTbAction And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process")) Then
                    ' Screen type comes from ViewState when set. Otherwise it is Y with a child
                    ' page and N without: no ViewState value with blnHasChildPage False gives N.
                    If Me.ViewState.Item("ScrType") <> Nothing Then
                        StrScrTypeVal = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            StrScrTypeVal = "Y"
                        Else
                            StrScrTypeVal = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrScrTypeVal)
                    XStr = XStr & "FnAfterTBaction('" & Trim((StrScrTypeVal)) & "');"
                Else
                    blnIsValidationXml = FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations"))
                    If blnIsValidationXml Then
                        ' Restoring PreTBAction from ViewState puts back the toolbar code that was
                        ' in place before the action that failed validation.
                        Me.ToolTxt.Value = Me.ViewState.Item("PreTBAction")
                        If Me.ViewState.Item("ScrType") <> Nothing Then
                            StrScrTypeVal = ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                StrScrTypeVal = "Y"
                            Else
                                StrScrTypeVal = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(StrScrTypeVal)
                        XStr = XStr & "objTB.Build('" & Trim(StrScrTypeVal) & "');objTB.fnChangeTBBtn('" & Trim(StrScrTypeVal) & "');"
                    End If
                End If
                XStr = XStr & "</SCRIPT>"
                ' The script is registered under the key ErrorMsg, so only one message script is
                ' emitted per request.
                RegisterStartupScript("ErrorMsg", XStr)
                ' The final message text, including any appended resource text, is kept in
                ' ViewState for the next postback.
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If

        Catch
            Throw
        End Try
    End Function

    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(XMLStr)
            ' Only the first element named TagName is changed. If none exists, xnode is Nothing
            ' and the next line throws.
            Dim xnode As System.Xml.XmlElement = XDoc.GetElementsByTagName(TagName).Item(0)
            ' The new inner XML is the current MSGVALUE content followed by value. Because value
            ' is parsed as markup, it must form well-formed XML content.
            xnode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(Str)
            ' GetElementsByTagName searches the whole document at any depth, and the first match
            ' in document order is used.
            Dim xnode As System.Xml.XmlNodeList = XDoc.GetElementsByTagName(TagName)
            If (xnode.Count > 0) Then
                ' InnerXml keeps child markup, so a value holding tags is returned with those tags
                ' in the text.
                Return xnode(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Function to set the corresponding page items for MenuId or ScreenId or AccessRights
    ''' </summary>
    ''' <param name="Value">Page Query String Value</param>
    ''' <param name="ForMenuOrScreenOrPathOrRights">1-MenuId,2-ScreenId,3-MenuPath,4-AccessRights</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Dim arrTagVal() As String
        Try
            ' Split replaces the array made by ReDim, so the element count follows the number of
            ' pipes in Value.
            ReDim arrTagVal(4) ' 0-MenuId,1-ScreenId,2-MenuPath,3-AccessRights
            arrTagVal = Split(Value, "|")
            ' Positions are 1-based. For "M1|S1|P1|RW", 2 returns "S1" and 5 returns "" because
            ' only four parts exist. An empty Value splits into one empty part, so every position
            ' returns "".
            If arrTagVal.Length >= ForMenuOrScreenOrPathOrRights Then
                Return arrTagVal(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Dim StrRet(2) As String
        Try
            Dim StrUserId As String = Session("UNQID")
            ' The helper is given the session's UNQID with the screen id and key fields, and its
            ' array is returned unchanged.
            StrRet = objUIFunctions.FnGetUnAuthorizedId(StrUserId, ScrId, KeyFields)
            Return StrRet
        Catch
            Throw
        End Try
    End Function

End Class
