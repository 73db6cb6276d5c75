' Handles the page events and button clicks of a screen that adds or edits settings records.
' Page_Load first checks that a user is logged in and that the menu is valid for them. It then
' restores or builds the entity collection and the dsFlds dataset and keeps the caption XML and
' dataset schema in ViewState, so a postback can restore them without rebuilding. Button handlers
' pass work to the toolbar and event functions, which return "-1" when they raise no message; any
' other value shows the message page and marks ViewState so that btnHdnErrMsg knows how to resume.
' PreRender runs pending tasks and Unload clears the page's fields.
Imports Microsoft.VisualBasic
Imports System.web.httpcontext
Imports System
Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web.Mail
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail

Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

    'blnAllowOverride is used to decide whether to prompt user to save
    'the data when a business rule (of type Exception) is broken

    Private StrRtnErrMsg As String
    'Variable declarations for XML Schema and Caption
    Private StrXmlCaption As String
    ''' <summary>
    ''' Holds the schema of dsFlds, kept in ViewState so that postbacks can hand it to objOMan
    ''' again.
    ''' </summary>
    Private StrDetXmlSchema As String
    Private dsFlds As DataSet             'used as an intermediate between Dataset and PageStorage
    Private ObjWELNONO As DAL_WELNONO.clsWELNONO
    'Dumy Declaration
    Private ColnEntVar() As Collection
    Private StrScrType As String        'this indicates whether this screen is opened from Lookups/Reports
    Private ActionTag As String
    '-- use as
    'objTdll.funcMID(strText, intStartPos, intNosOfChar)
    'objTdll.funcREPLACE(strText, strReplaceChar, strReplaceBy)
    'objTdll.funcREVERSE(strText)
    'objTdll.FuncCHARCOUNT(string, Char)

    Private IsChildPage As Boolean

    ''' <summary>
    ''' The order matters: the login check, then the security check, then restoring the entity
    ''' collection before any FnRtnColValue read, and saving to storage last.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            'Put user code to initialize the page here
            Dim strScript As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strScript)

            ' With no user id, only the login redirect script is registered and the rest of the
            ' load is skipped.
            If Session("evUsrId") = "" Then
                Dim Script As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", Script)
                Exit Sub
            End If
            ' On the first request the child-page status is worked out and the screen sessions are
            ' set up; on postbacks the flag is read back from ViewState.
            If IsPostBack = False Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = Me.ViewState("IsChildPage")
            End If
            ' The session id serves as the unique key for the security check and the audit entry
            ' below.
            Session("UNQID") = Session.SessionID

            Dim ValidateRtn() As String

            'VALIDATION IS DONE HERE for 1)SECURITY 2)SESSION
            'THE ORDER SHOULD BE FOLLOWED
            ValidateRtn = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' A first element of "-1" means the menu is valid; otherwise element 1 holds the
            ' message text.
            If ValidateRtn(0) <> "-1" Then
                ' If the message has already been shown once, the user is sent up to the parent
                ' instead of seeing it again.
                If Me.ViewState("IsFromPostBack") = "True" Then 'This check is to make sure the validation error message is shown post a postback
                    ProcBtnUp()
                    Exit Sub
                Else
                    ' Sets the flag so that btnHdnErrMsg navigates up once the "PB" message page
                    ' is answered.
                    Me.ViewState("IsFromPostBack") = "True"
                    'Else part: Caption and Xmlschema already present
                    StrRtnErrMsg = ValidateRtn(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If
            End If
            ' The screen type is taken from Session only once: it is copied into ViewState and the
            ' hidden field, then cleared so that later screens do not inherit it.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If
            ' The entity collection must be loaded before ProcRefreshSessions and before any
            ' operation-tag lookup.
            GetEntColFrmStorage()

            ProcRefreshSessions()
            If IsPostBack = False Then
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False

                ' An operation tag starting with "V" (view) reuses the dataset already in session;
                ' other tags build a new dataset and new entity values.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    'Storing into dataset and page storage
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()

                ' The caption XML is loaded, filled with values, and then stored both on objOMan
                ' and in ViewState for the postback branch.
                StrXmlCaption = FnXMLforCaption()
                Dim xmldoc As New XmlDocument
                xmldoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmldoc)
                StrXmlCaption = xmldoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is taken after the dataset is initialised or restored, so it matches
                ' the current dsFlds.
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
                'captions
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                ' Fills the currency combo on the first request only; on postbacks ViewState keeps
                ' its items.
                FnFillcombo(CBOCyID, "CurrID")

                Format(TTDStartDt.Text, Global_asax.DateFormat)
                Format(TTDEndDt.Text, Global_asax.DateFormat)
                Format(TTDFreezeUpto.Text, Global_asax.DateFormat)

                'HANDLIG VIEW BUTTON PAGE INTIALISATION HERE
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                'SETTING ON PAGE ONLOAD THE PREV BUTTONS ONSERVER CLICK

                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        'Else If Button click is BtnGet then below lines is executed.
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim strToolTxt As String
                        ' The parent's toolbar action is stored under the screen id plus
                        ' "PrntTlBarAXN"; if it is empty, the load stops here and the storage save
                        ' at the end is skipped.
                        strToolTxt = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + "PrntTlBarAXN")
                        If strToolTxt = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", strToolTxt, False)
                        GetEntColFrmStorage()

                        GetDsfldsFrmSession()
                        ' The dataset is placed under the shared "Dsflds" key for the task and
                        ' toolbar calls, then read back into dsFlds and removed.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")

                        'Retrive the Evcollection from Dsflds
                        FnRetriveFromDs()

                    End If

                End If
                ' For operations other than view, a child page shows the Parent button and
                ' rebuilds the dataset from session variables; otherwise the Close button is shown
                ' and a "Z" or empty toolbar value runs the cancel action.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then

                    If IsChildPage = True Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    Dim retval As Object
                    retval = FnPageInitFuncs()

                    ' Any value other than "-1" means an init rule raised a message; the
                    ' IsFromPostBack flag makes btnHdnErrMsg go up after it.
                    If retval <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If

                    FnRetriveFromDs()
                    ' Prepends the current toolbar value with a "#" separator; for example, "N"
                    ' with an empty field gives "N#".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ' Records the task group set during init as the default for later requests.
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
                '------------------------------------------------

            Else
                ' Postback path: the captions and schema come from ViewState, and the entity
                ' collection and dataset come from storage.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Saves the entity collection and the dataset back on every request that reaches this
            ' point.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the click handlers, so the tasks and scripts registered here reflect their
    ''' results.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim strScript As String
            Dim StrPrntQryStr As String
            StrPrntQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            If IsPostBack = False Then
                ' On the first request the parent hand-off keys are removed, so they are used only
                ' for this load.
                If Not Session(StrPrntQryStr + "PrntTlBarAXN") Is Nothing Then Session.Remove(StrPrntQryStr + "PrntTlBarAXN")
                If Not Session(StrPrntQryStr + "CALLED") Is Nothing Then Session.Remove(StrPrntQryStr + "CALLED")
            End If

            'Execute Tasks
            If IsStartupScriptRegistered("ExecuteTask") = False Then
                FnExecuteTask(True)
            End If

            ' Registers the start script for any task group that a handler or init left in
            ' ViewState.
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If

            ' Registered on every render so that the browser ends its processing state.
            strScript = "<script language=JavaScript>"
            strScript += "fnOnProcessEnd();<"
            strScript += "/script>"
            Me.RegisterStartupScript("OnProcessEnd", strScript)

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Runs the toolbar action the client wrote into ToolTxt, with a second argument of
            ' False.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            Dim strScript As String
            ' Attaches the client-side start-of-process call to the button.
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            Dim retVal As Object
            retVal = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' Any value other than "-1" means a message was raised; "True#btnHidden" tells
            ' btnHdnErrMsg to treat the reply as an event and to put focus back on this button.
            If retVal <> "-1" Then
                'Message is raised. Ensure that processing stops here
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' A special value set by the rule functions is sent back to the browser as a startup
            ' script.
            If FnRtnColValue("evOMSplValue") <> "" Then
                strScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strScript)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A value of "1" in the message field resets both the current and previous toolbar
            ' values to "Z" before the previous action is restored; otherwise the GHU toolbar
            ' action runs.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnParent.ServerClick
        Try
            ' The flag is set after going up, so the next load of this screen replays the parent's
            ' toolbar action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the user's reply from the message page; HdnErrMsgvalue carries the answer, for
    ''' example "Y" or "N".
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim FrwPost As Boolean
        Dim strHdnVal As String
        Dim tmpstrarr() As String
        Try
            FrwPost = False
            strHdnVal = HdnErrMsgvalue.Value
            ' "Y" to a message containing business-rule exceptions allows an override, restores
            ' the previous operation tag and reruns the toolbar action.
            If strHdnVal = "Y" And FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
                Exit Sub
            End If
            ' After a validation or init message the screen goes up, and its stored entity
            ' collection and dataset are cleared so they are built again next time.
            If Me.ViewState("IsFromPostBack") = "True" Then   'This check is to make sure the validation error message is shown post a postback
                ProcBtnUp()
                If IsChildPage = True Then Session("BtnTriggered") = "BtnUp"
                Me.ViewState("IsFromPostBack") = "False"
                Dim strQry As String
                strQry = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
                Session(strQry + "EntColl") = Nothing
                Session(strQry + "Dsflds") = Nothing
                Exit Sub
            ElseIf IsNothing(Me.ViewState("IsFromEvent")) = False Then 'This check is to handle the post a postback for Events
                ' Example: "True#BTNFrequency" splits into two parts, so the flag becomes "True"
                ' and focus returns to BTNFrequency.
                tmpstrarr = Me.ViewState("IsFromEvent").Split("#")
                Select Case tmpstrarr.Length
                    Case 0
                        Me.ViewState("IsFromEvent") = "False"
                    Case 1
                        Me.ViewState("IsFromEvent") = tmpstrarr(0)
                    Case 2
                        Me.ViewState("IsFromEvent") = tmpstrarr(0)
                        '-- to set focus on the clicked control after processing of Err Message.
                        Me.SetFocus(tmpstrarr(1))
                End Select
            End If
            ' Only toolbar-driven messages reach this branch; for event messages the flag is
            ' simply reset.
            If Me.ViewState("IsFromEvent") <> "True" Then
                ' On cancel with a Process message, "N" forces the cancel, while an open child
                ' page stores the operation tag and switches the previous action to "M".
                If ToolTxt.Value = "C" Then
                    If FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("Process")) Then
                        If strHdnVal = "N" Then
                            FrwPost = True
                        ElseIf blnHasChildPage = True Then 'if cancel operation has a child window
                            'before closing check the OK button in the errmsg
                            'child should be closed first and later continue with the current task
                            Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            Me.ViewState("PreTBAction") = "M"
                        End If
                    End If
                End If
                'Retrieving the values for PageStorage and Datasets
                FnRetriveFromDs()
                ' A forced cancel sets the previous action to "Z"; a view screen returning from
                ' view also resets to "Z" and reruns the toolbar.
                If FrwPost = True Then
                    Me.ViewState("PreTBAction") = "Z"
                    ProcCancelAction()
                ElseIf StrScrType = "V" And Me.ViewState("PreTBAction") = "V" Then
                    Me.ViewState("PreTBAction") = "Z"
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    FnToolbarActions(Me.ViewState("PreTBAction"), True)
                End If
                ' Restores the operation tag and the toolbar field to the previous action before
                ' the record status is updated and the previous toolbar state is applied.
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                ToolTxt.Value = Me.ViewState("PreTBAction")
                'modify status falg in dataset in case of tools like 
                'modify,close,new etc
                FnRecModifyStatus(True)
                FnChangeToPreTBAction()
            Else
                'Else Block -> for events
                Me.ViewState("IsFromEvent") = "False"
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the fields of this class, including those declared in its other partial parts.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        Try
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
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
            objOMan = Nothing
            IsChildPage = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BTNFrequency_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BTNFrequency.ServerClick
        Try
            Dim strEventScript As String
            Dim retVal As Object
            ' Attaches the client-side start-of-process call to the button.
            BTNFrequency.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            retVal = FnUIEventRtnFuncs("BTNFrequency", "ServerClick")
            ' Same message handling as btnHidden; the flag value makes focus return to
            ' BTNFrequency after the message.
            If retVal <> "-1" Then
                'Message is raised. Ensure that processing stops here
                Me.ViewState("IsFromEvent") = "True#BTNFrequency"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            ' The frequency detail is passed through FnChangeAttribute before the session values
            ' are assigned from objOMan.
            HDNFreqDet.Value = FnChangeAttribute(HDNFreqDet.Value)
            FnAssgnSessValFrmOM()
            If FnRtnColValue("evOMSplValue") <> "" Then
                strEventScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("BTNFrequency", strEventScript)
            End If
            SetFocus("BTNFrequency")
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' These buttons are declared here so that the Handles clauses above can bind to them.
    ''' </summary>
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton

End Class
