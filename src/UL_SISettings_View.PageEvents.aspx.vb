' Runs the page lifecycle for the settings view screen. Load checks the login and the menu rights,
' restores or initialises the screen's state kept in Session and ViewState, and on a first load
' builds the caption XML and schema and may replay a toolbar action handed over between parent and
' child screens. PreRender clears one-shot session keys, runs pending tasks and registers the
' client scripts, while the hidden toolbar button passes the client's toolbar choice to
' FnToolbarActions. Entity columns and dataset fields are read from storage before they are used
' and written back at the end of Load. Every handler publishes its exception, stores a message in
' Session and redirects to the shared error page.
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Xml
Imports WELNONO.SAM
Imports STINSTRN.OM
Imports System.Web

Partial Public Class UL_SISettings_View
    Inherits System.Web.UI.Page

#Region "Page Events"

    ''' <summary>
    ''' Init only builds the components, and any failure here goes to the same error page as the
    ''' other handlers.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch Exc As Exception
            ' Response.Redirect with one argument ends the response, so the exception has to be
            ' published and the message stored before it.
            ExceptionManager.Publish(Exc)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, Exc)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '-------------------------
        '(1).Declarataion Section
        '-------------------------
        Dim StrScrpt As String
        Dim ArrRtn() As String
        Dim strScript As String
        Dim CaptnXmlDoc As System.Xml.XmlDocument
        Dim StrOprTy As String
        Dim objBtnTriggered As Object

        Try
            '-------------------------
            '(2).Assigning Section
            '-------------------------

            'To refresh and empty page when a session time out happens and a postback happens
            StrScrpt = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            ' The script built above turns Session.Timeout from minutes into milliseconds for
            ' setTimeout, so 20 minutes gives 1,200,000 ms and FnSessionEnded fires when the
            ' server session would expire. It is registered before the login check, so the
            ' logged-off path also gets it.
            RegisterStartupScript("SessionExp", StrScrpt)

            '-------------------------
            '(3).Validation Section
            '-------------------------

            '-------------------------------------------------------------------------
            'Refer to User Authenthication and check if the user has logged off
            'If the user has logged off then its not necessary to proceed further
            '-------------------------------------------------------------------------

            If Session("evUsrId") = "" Then
                ' An empty user id sends the browser to the login page and stops before any
                ' security, data or audit work is done.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                Exit Sub
            End If

            'if the page is called for the first time
            If Not IsPostBack = True Then
                FnVerifyChildPage()
                Call FnInitScrSessions()
            Else
                ' Page fields are not kept between requests, so on a postback the child flag is
                ' read back from ViewState.
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If

            ' The session id becomes UNQID, which is the key passed to the security and audit
            ' calls below.
            Session("UNQID") = Session.SessionID

            ' The menu check gets the session key, the user, the menu id from the hidden
            ' query-string value, a date in Global_asax.DateFormat followed by two spaces and the
            ' time of day, the branch and the job role.
            ArrRtn = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), strErrMsg)

            ' Any first element other than "-1" stops the load. The first time, ArrRtn(1) is shown
            ' as a message page and IsFromPostBack is set, so a later request goes to ProcBtnUp
            ' instead.
            If ArrRtn(0) <> "-1" Then
                If ViewState("IsFromPostBack") = "True" Then
                    Call ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = ArrRtn(1)
                    Call FnShowMsgPage("PB", False)
                End If
                Exit Sub
            End If

            'storeing screen type to viewstate, used for two times validation. 
            If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                ' The screen type is moved from Session into ViewState and the session value is
                ' blanked, so it is used once and then follows this page through its postbacks.
                ViewState("ScrType") = Trim(CStr(Session("evScrType")))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(CStr(ViewState("ScrType")))
            End If

            '----------------------
            'Storing the entity column values from Session to StrEntcols.
            GetEntColFrmStorage()

            Call ProcRefreshSessions()

            If Not IsPostBack = True Then
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False

                ' An operation tag that starts with "V" is a view, so the dataset fields come from
                ' the session instead of a fresh dataset.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    Call FnInitDataset()
                    Call procInitEntVar()
                Else
                    Call GetDsfldsFrmSession()
                End If

                Call ProcAsgnEntValues()
                '----------------------------------
                ' created object of xmlcaption class 
                '----------------------------------
                StrXmlCaption = FnXMLforCaption()

                '----------------------------------
                ' created object of xml document class
                '----------------------------------

                CaptnXmlDoc = New System.Xml.XmlDocument()
                ' The caption XML is parsed so that ProcAsgnValToCaptn can fill it, and the filled
                ' result is read back through InnerXml.
                CaptnXmlDoc.LoadXml(StrXmlCaption)

                '----------------------------------
                ' assigning value for the caption fields
                '----------------------------------

                Call ProcAsgnValToCaptn(CaptnXmlDoc)
                StrXmlCaption = CaptnXmlDoc.InnerXml

                objOMan.ScrXmlCaption = StrXmlCaption

                ' The caption and the schema are kept in ViewState so the postback branch below
                ' can give them back to objOMan without building them again.
                ViewState("StrXmlCaption") = StrXmlCaption

                '------------------------------------------------------
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema

                ViewState("StrDetXmlSchema") = StrDetXmlSchema

                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    Call ProcViewPgOpenAction()
                End If

                '---------------------------------------------
                '(7).FieldAuthorization Section
                '---------------------------------------------

                '(8).Operation Specific function calling Section
                '------------------------------------------------------------------
                'Using this Section ActionFunctio for Btn_GetIt will Triggered.
                '------------------------------------------------------------------

                If Not (Session("BtnTriggered") Is Nothing) Then
                    'call the button triggered function from the ActionFunction
                    If Session("BtnTriggered") = "btnGetIt" Then
                        ' The trigger key is removed before acting, so the handed-over action runs
                        ' only once.
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        StrOprTy = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + "PrntTlBarAXN")
                        ' A missing parent toolbar action leaves Load here, which also skips the
                        ' storage writes at the end of the method.
                        If StrOprTy = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", StrOprTy, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The screen-specific dataset copy is put under Dsflds while the task runs
                        ' and the toolbar action is replayed with True. dsFlds is then restored
                        ' from it, the key is removed and the form is filled again.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + "PrntTlBarAXN")
                        Call FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ' A child page shows BtnParent and reloads its dataset and session values,
                    ' while a top-level page shows BtnClose instead.
                    If IsChildPage = True Then
                        BtnParent.Visible = True
                        Call FnInitDataset()
                        Call FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            'This means the page is not being called from the Child page
                            Call ProcCancelAction()
                        End If
                    End If
                    '---------------------------------
                    'PageInit Function Calls.
                    objBtnTriggered = FnPageInitFuncs()
                    ' A page-init result other than "-1" shows a message page keyed by the first
                    ' letter of the operation tag and stops the load.
                    If objBtnTriggered <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        Call FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    '---------------------------------
                    Call FnRetriveFromDs()
                    ' The current toolbar value is put in front of the existing hidden value, so
                    ' "A" and "X" give "A#X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ' The task group set during this first load is kept as the default for later
                    ' requests.
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")

                End If
            Else
                ' On a postback the schema and caption come back from ViewState, and the entity
                ' columns and fields come back from storage.
                StrDetXmlSchema = CStr(ViewState("StrDetXmlSchema"))
                StrXmlCaption = CStr(ViewState("StrXmlCaption"))
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                '----------------
                'Storing the entity column values from Session to StrEntcols.
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Every path that reaches this point writes the entity columns and dataset fields
            ' back, so the next request sees this request's changes.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch Exc As Exception
            ExceptionManager.Publish(Exc)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, Exc)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        'Created for ON Process end to refresh the screen
        Dim StrScrpt As String
        Dim StrPageID As String

        Try
            StrPageID = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            If Not IsPostBack Then
                ' On a first load the parent action and CALLED keys are cleared after Load has
                ' used them, so a later fresh open of this screen does not replay them.
                If Not Session(StrPageID & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(StrPageID & "PrntTlBarAXN")
                End If
                If Not Session(StrPageID & "CALLED") Is Nothing Then
                    Session.Remove(StrPageID & "CALLED")
                End If
            End If

            ' FnExecuteTask(True) runs only when no ExecuteTask script has already been registered
            ' during this request.
            If Not IsStartupScriptRegistered("ExecuteTask") = True Then
                Call FnExecuteTask(True)
            End If

            If ViewState("OMTaskGroup") <> Nothing Then
                ' A task group left in ViewState is registered to start on the client on every
                ' render, postbacks included.
                Call ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            'Created for On Process end Funtion to displat either Processing or datafound/nodata found
            StrScrpt = "<script language=JavaScript>"
            StrScrpt += "fnOnProcessEnd();<"
            StrScrpt += "/script>"
            ' fnOnProcessEnd is registered on every request, so the client can update its
            ' processing or data-found display after each round trip.
            RegisterStartupScript("OnProcessEnd", StrScrpt)

        Catch Exc As Exception
            ExceptionManager.Publish(Exc)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, Exc)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The trimmed hidden toolbar value goes to FnToolbarActions with False, unlike the
            ' True used when a parent action is replayed during Load.
            Call FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch exc As Exception
            ExceptionManager.Publish(exc)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exc)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


#End Region
End Class
