Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW
Imports WELNONOFRW.FRW
Imports WELNONO.DAL_WELNONO
Imports WELNONO.SAM
Imports OM_STINSTRN

Partial Public Class UL_SISettings_View
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Language value passed to GetErrMsg in every handler's Catch block, so the error page text
    ''' follows it; Page_Unload clears it.
    ''' </summary>
    Dim strlang As String
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Field dataset handed to FnGetOMTaskGroup whenever a UI event routine returns something other
    ''' than "-1".
    ''' </summary>
    Dim dsFlds As DataSet
    Dim ObjWELNONO As DAL_WELNONO.clsWELNONO
    ''' <summary>
    ''' Each element is a Collection holding two keyed items, "INNERTEXT" for the value and "NAME"
    ''' for the variable name; procInitEntVar fills it.
    ''' </summary>
    Dim ColnEntVar() As Collection
    ''' <summary>
    ''' Screen type; btnHdnErrMsg compares it with "V" to decide whether a previous "V" action is
    ''' reset to "Z".
    ''' </summary>
    Dim StrScrType As String
    ''' <summary>
    ''' When True, btnHdnErrMsg records "BtnUp" in Session("BtnTriggered") after navigating up.
    ''' </summary>
    Dim IsChildPage As Boolean

    Protected WithEvents BtnParent As HtmlInputButton
    Protected WithEvents HdnPageQryStrVal As HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As HtmlInputHidden
    Protected WithEvents ToolTxt As HtmlInputHidden
    Protected WithEvents PrevToolTxt As HtmlInputHidden
    Protected WithEvents BTNFrequency As HtmlInputButton
    Protected WithEvents HDNFreqDet As HtmlInputHidden
    Protected WithEvents btnHidden As HtmlInputButton

    ''' <summary>
    ''' Runs the configured UI event routine for this button. Any result other than "-1" stops
    ''' normal processing: a message page is shown, the task group is loaded, and IsFromEvent is set
    ''' so the later message postback knows where it came from. On "-1" the page reloads its values
    ''' from the dataset, takes session values from the OM layer, and emits any script the OM layer
    ''' returned.
    ''' </summary>
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim StrRes As Object
        Dim strJavaScript As String

        Try
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            StrRes = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' StrRes is an Object, so this is a late-bound comparison with the string "-1".
            If StrRes <> "-1" Then
                ' The "flag#control" format is split in btnHdnErrMsg: the part before "#" becomes
                ' the flag and the part after gets focus.
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()

            ' evOMSplValue carries script text back from the OM layer; registering it under the
            ' key "btnHidden" means the same key is emitted at most once per response.
            If FnRtnColValue("evOMSplValue") <> "" Then
                strJavaScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strJavaScript)
            End If

        Catch ex As Exception
            ' Every handler in this class uses the same pattern: publish the exception, store a
            ' localised message in Session("TTErrMsg"), and redirect to the shared error page.
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' HdnErrMsgvalue "1" resets both the current and previous toolbar values to "Z" and reverts to
    ''' the previous toolbar action; any other value runs FnGHUToolBarAction on the current toolbar
    ''' text.
    ''' </summary>
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"

                PrevToolTxt.Value = "Z"

                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' ProcBtnUp runs first, so if it throws, the session flag below is never set.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim blnBackEnd As Boolean = False
        Dim StrHidErrMsgVal As String
        Dim StrRtnPgHdnVal As String

        Try
            StrHidErrMsgVal = HdnErrMsgvalue.Value
            ' VB's And does not short-circuit, so FnIsMsgTypeExist runs even when the answer is
            ' not "Y". Both arguments are upper-cased before the check. This branch applies when
            ' the user confirms a message of type BRExceptions: override is allowed and the
            ' toolbar action is re-run with its second argument True.
            If StrHidErrMsgVal = "Y" And FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If IsChildPage = True Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"

                ' Session cache keys are the screen id plus a suffix, e.g. screen id "S1" gives
                ' "S1EntColl" and "S1Dsflds".
                StrRtnPgHdnVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)

                Session(StrRtnPgHdnVal & "EntColl") = Nothing

                Session(StrRtnPgHdnVal & "Dsflds") = Nothing
            Else
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' Example: "True#BTNFrequency" splits to {"True","BTNFrequency"}, giving flag
                    ' "True" and focus on BTNFrequency. A value with more than one "#" matches no
                    ' Case and stays unchanged, so it fails the "True" test below.
                    Dim StrSplit As String() = ViewState("IsFromEvent").Split("#")
                    Select Case StrSplit.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = StrSplit(0)
                        Case 2
                            ViewState("IsFromEvent") = StrSplit(0)
                            SetFocus(StrSplit(1))
                    End Select
                End If
                ' A flag of exactly "True" means the message came from a UI event; then only the
                ' flag is reset at the end. Any other value restores the previous toolbar action.
                If ViewState("IsFromEvent") <> "True" Then
                    ' Only for toolbar value "C" with a "Process" message: an answer of "N" marks
                    ' a back-end cancel. Any other answer, on a page with a child page, saves the
                    ' current operation tag and makes "M" the previous action.
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If StrHidErrMsgVal = "N" Then
                                blnBackEnd = True
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    ' A back-end cancel forces the previous action to "Z" before cancelling, so
                    ' the steps below restore "Z".
                    If blnBackEnd = True Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    Else
                        ' On a "V" screen whose previous action was "V", the action is reset to
                        ' "Z" and the toolbar action is re-run before the common restore below.
                        If StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                            ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                            FnToolbarActions(ViewState("PreTBAction"), True)
                        End If
                    End If
                    ' Common restore: write the previous action into the operation tag and the
                    ' toolbar field, set the modified status, then switch the toolbar back.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Releases the page's fields at unload. Errors follow the same publish-and-redirect pattern as
    ''' the click handlers.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            objOMan = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            objErr = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = Nothing
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjWELNONO = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as btnHidden_ServerClick, with two additions. The frequency hidden field is
    ''' rewritten through FnChangeAttribute after the dataset reload and before session values are
    ''' taken from the OM layer. Focus then returns to this button.
    ''' </summary>
    Private Sub BTNFrequency_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNFrequency.ServerClick
        Dim StrRes As Object
        Dim strJavaScript As String

        Try
            BTNFrequency.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            StrRes = FnUIEventRtnFuncs("BTNFrequency", "ServerClick")
            If StrRes <> "-1" Then
                ViewState("IsFromEvent") = "True#BTNFrequency"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If

            FnRetriveFromDs()
            HDNFreqDet.Value = FnChangeAttribute(HDNFreqDet.Value)
            FnAssgnSessValFrmOM()

            If FnRtnColValue("evOMSplValue") <> "" Then
                strJavaScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("BTNFrequency", strJavaScript)
            End If

            SetFocus("BTNFrequency")

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the entity variables: the current user, branch, date and language values come from
    ''' Session, the menu, screen and access values from the page's hidden query-string field, and
    ''' the remaining entries start empty or "Z".
    ''' </summary>
    Private Sub procInitEntVar()
        Dim i As Integer
        Try
            ' ReDim 23 gives indices 0 to 23, exactly the 24 entries filled below; adding an entry
            ' means raising this bound.
            ReDim ColnEntVar(23)
            ' Starting at -1 and incrementing before each slot makes the first slot 0 and the last
            ' 23.
            i = -1
            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(i).Add("evUsrId", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(i).Add("evJobRole", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(i).Add("evLogDt", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(i).Add("evLogTime", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ' Menu id, screen id and access rights are read from HdnPageQryStrVal, not from
            ' Session.
            ColnEntVar(i).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, FRWEnter.PageHdnValEnum.MId), "INNERTEXT")
            ColnEntVar(i).Add("evMnuId", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, FRWEnter.PageHdnValEnum.ScrId), "INNERTEXT")
            ColnEntVar(i).Add("evScrId", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ' The operation tag starts at "Z", the same value the handlers use when resetting the
            ' toolbar.
            ColnEntVar(i).Add("Z", "INNERTEXT")
            ColnEntVar(i).Add("evOprtnTag", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add("", "INNERTEXT")
            ColnEntVar(i).Add("evRecStatus", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add("", "INNERTEXT")
            ColnEntVar(i).Add("evTaskName", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(i).Add("evBrId", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(i).Add("evBrName", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(i).Add("evBusnsDt", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(i).Add("evBrCyId", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(i).Add("evBrDefLangId", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights), "INNERTEXT")
            ColnEntVar(i).Add("evAccessRights", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(i).Add("evDateTime", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(i).Add("evUsrBrwLang", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ' The ASP.NET session id serves as the unique id value.
            ColnEntVar(i).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(i).Add("evGenUniqueID", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add("", "INNERTEXT")
            ColnEntVar(i).Add("evOMSplValue", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add("", "INNERTEXT")
            ColnEntVar(i).Add("evOMSessionValue", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(i).Add("evCmpName", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add("", "INNERTEXT")
            ColnEntVar(i).Add("evRecModifiedStatus", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add("", "INNERTEXT")
            ColnEntVar(i).Add("evModifiedBy", "NAME")

            i = i + 1
            ColnEntVar(i) = New Collection
            ColnEntVar(i).Add("", "INNERTEXT")
            ColnEntVar(i).Add("evModifiedDate", "NAME")

        Catch ex As Exception
            ' Rethrows to the calling handler, whose Catch block publishes the error and
            ' redirects.
            Throw
        End Try
    End Sub
#Region "Process Up Menu Click"
    ''' <summary>
    ''' Fetches the parent menu entry for this screen and user from the OM manager, builds its URL,
    ''' and registers a startup script that calls FnLinkUp with that URL. If no row comes back,
    ''' nothing is registered.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim ObjDSUpMnu As DataSet
        Dim StrSesnVal As String
        Dim StrFullLinkStr As String
        Dim StrScrLinkStr As String
        Dim StrJavaScript As String
        Dim StrPrevQryStr As String
        Try
            ObjDSUpMnu = New DataSet
            ' The first argument joins screen id, user id and the current time of day into one
            ' string, so it differs on each call.
            ObjDSUpMnu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Session("evUsrId"), Session("evJobRole"))
            If ObjDSUpMnu.Tables.Count > 0 AndAlso ObjDSUpMnu.Tables(0).Rows.Count > 0 Then
                With ObjDSUpMnu.Tables(0).Rows(0)
                    ' HdnPageQryStrVal is temporarily replaced with the parent's pipe-delimited
                    ' "MId|ScrId|MenuPath|AccessRights" so FnRetPageHdnVal can read the parent's
                    ' fields, then restored at the end of this block.
                    StrPrevQryStr = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String")
                    StrSesnVal = FnChkDBNull(.Item("link"), "String")
                    StrScrLinkStr = FnChkDBNull(.Item("MnuType"), "String")
                    ' A menu type of "M" uses the link as is. Any other type appends ACR, MID, SCR
                    ' and MPT. For example, the row "10|20|P|R" with link "x.aspx" gives
                    ' "x.aspx?ACR=R&MID=10&SCR=20&MPT=P", assuming FnRetPageHdnVal returns those
                    ' fields by position.
                    If StrScrLinkStr = "M" Then
                        StrFullLinkStr = StrSesnVal
                    Else
                        StrFullLinkStr = StrSesnVal & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, FRWEnter.PageHdnValEnum.AccRights) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, FRWEnter.PageHdnValEnum.MId) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, FRWEnter.PageHdnValEnum.ScrId) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, FRWEnter.PageHdnValEnum.MenuPath)
                    End If

                    ' Restoring the saved value keeps later handlers working on this screen's ids,
                    ' not the parent's.
                    HdnPageQryStrVal.Value = StrPrevQryStr

                End With
                StrJavaScript = "<SCRIPT language='javascript'>FnLinkUp('" & StrFullLinkStr & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", StrJavaScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region
End Class
