#Region "Imports"
Imports System
Imports System.Data
Imports System.Math
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Resources
Imports System.Security.Permissions
Imports System.IO
Imports System.Web.Security.AntiXss
Imports WELNONO_CO
Imports System.Xml
Imports System.Xml.XPath
#End Region
Partial Public Class UL_SISettings_View
    Inherits System.Web.UI.Page
#Region "Global Declaration Section"
#End Region
#Region "Page Controls"
#End Region
#Region "Page Close Procedures Section"
    '************************************************ BEGIN OF PAGE CLOSE PROCEDURES SECTION***************************************
    Private Sub ProcBtnClose()
        ' Looks up the menu entry for this screen and registers a script that navigates to its
        ' link.
        Try
            Dim dsTemp As DataSet = New DataSet
            Dim strMenuLink, strOpenFrom, strMenuType, strScript As String
            Dim QryStrVal As String
            ' The first argument joins the screen id, the user id and the current time of day, so
            ' it differs on every call.
            dsTemp = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Session("evUsrId"), Session("evJobRole"))
            If dsTemp.Tables.Count > 0 AndAlso dsTemp.Tables(0).Rows.Count > 0 Then
                ' A lookup with no table or no row leaves the screen where it is.
                Dim drTemp As DataRow = dsTemp.Tables(0).Rows(0)
                ' The hidden field is overwritten below with the target menu's pipe-separated
                ' values so FnRetPageHdnVal can read them back by position (1 MId, 2 ScrId, 3
                ' MenuPath, 4 AccessRights); the original value is kept here and restored once the
                ' URL is built.
                QryStrVal = HdnPageQryStrVal.Value
                'We get only the Page instance so we add the Menu type to it similar to Top menu or left menu
                HdnPageQryStrVal.Value = FnChkDBNull(drTemp("MId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTemp("ScrId"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTemp("MenuPath"), "String") + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTemp("AccessRights"), "String")
                strMenuLink = FnChkDBNull(drTemp("link"), "String")
                strMenuType = FnChkDBNull(drTemp("MnuType"), "String")
                ' Menu type "M" opens the stored link without the query string.
                If strMenuType = "M" Then
                    strOpenFrom = strMenuLink
                Else
                    ' This reads the overwritten field, so it must run before the restore. With
                    ' "M01|S07|Setup|RW" the link gets "?ACR=RW&MID=M01&SCR=S07&MPT=Setup".
                    strOpenFrom = strMenuLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
                End If

                ' Restores this page's own values; every later FnRetPageHdnVal call for this page,
                ' including the session keys, depends on it.
                HdnPageQryStrVal.Value = QryStrVal
                drTemp = Nothing
                ' The client function FnLinkUp receives the built URL when the page renders.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & strOpenFrom & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch ex As Exception
            ' Throw rethrows the same exception, so the original stack trace reaches the caller;
            ' every procedure here follows this pattern.
            Throw
        End Try
    End Sub
    '************************************************ END OF PAGE CLOSE PROCEDURES SECTION***************************************
#End Region
#Region "Entity Variable Action Procedures Section"
    '************************************************ BEGIN OF ENTITY VARIABLE ACTION PROCEDURES SECTION**************************
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: AsgnEntColintoStorage
    'Purpose		: To save the Entity Variable Collections into Session
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub AsgnEntColintoStorage()                                                     'Sub Procedure to save the entity column to session
        Try
            Dim UniqueSessionVariable As String
            ' Session keys are prefixed with the screen id (field 2 of the hidden field), so each
            ' screen keeps its own entry; screen "S07" uses "S07EntColl". Two pages with the same
            ' screen id in one session share the entry.
            UniqueSessionVariable = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            If Session(UniqueSessionVariable & "EntColl") Is Nothing Then                      'If the Session Object is Empty then
                Session.Add(UniqueSessionVariable & "EntColl", ColnEntVar)                  'Add the Entity Variable Collection to Session
            Else                                                                            'Else
                Session(UniqueSessionVariable & "EntColl") = ColnEntVar                     'Update the Entity Variable Collection to Session
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '-----------------------------------------------------------------------------------------------------
    'Procedure		: GetEntColFrmStorage
    'Purpose		: To retrieve the Entity Variable Collections from Session
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub GetEntColFrmStorage()                                                       'Sub Procedure to get the entity column from session
        Try
            Dim UniqueSessionVariable As String
            UniqueSessionVariable = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            If Session(UniqueSessionVariable & "EntColl") IsNot Nothing Then                  'If the Session Object is not Empty then
                ColnEntVar = Session(UniqueSessionVariable & "EntColl")                     'Get the Entity Variable Collection from Session
            Else                                                                            'Else
                ' With no stored entry, procInitEntVar is called instead of leaving ColnEntVar
                ' unset.
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: AsgnDsfldsintoSession
    'Purpose		: To save the Dataset(Dsflds) into session
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub AsgnDsfldsintoSession()                                                     'Sub Procedure to save the Dsflds to session
        Try

            Dim UniqueSessionVariable As String
            ' Same screen-id prefix as the entity collection; screen "S07" stores under
            ' "S07Dsflds".
            UniqueSessionVariable = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            If Session(UniqueSessionVariable & "Dsflds") Is Nothing Then                                'If the Session Object is Empty then
                Session.Add(UniqueSessionVariable & "Dsflds", dsFlds)                                 'Add the Dataset(dsFlds) to Session

            Else
                Session(UniqueSessionVariable & "Dsflds") = dsFlds                                    'Update the Dataset(dsFlds) to Session
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub


    '-----------------------------------------------------------------------------------------------------
    'Procedure		: GetDsfldsFrmSession
    'Purpose		: To retrieve the Dataset(Dsflds) from Session
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub GetDsfldsFrmSession()                                                       'Function Retreive the Dsflds from Session
        Try
            Dim UniqueSessionVariable As String
            UniqueSessionVariable = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            ' There is no fallback here. When the entry is absent, dsFlds keeps its current value,
            ' which is Nothing on a new page instance because fields are not kept between
            ' requests.
            If Session(UniqueSessionVariable & "Dsflds") IsNot Nothing Then                 'If the Session Object is not Empty then
                dsFlds = Session(UniqueSessionVariable & "Dsflds")                          'Return the Dsflds from Session
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '************************************************ END OF ENTITY VARIABLE ACTION PROCEDURES SECTION****************************
#End Region
#Region "Procedure Refresh Entity Variables"
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcRefreshSessions
    'Purpose		: To populate data that needs to be refreshed on every page load
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcRefreshSessions()
        Try
            'Checking the Lanuage setting from Entity Variable( Browser Language)
            'If Its not set then take the Default Language
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")                        'BusinessDate
            ' This is the server's current date, while tdBusDt shows the business date from the
            ' session; the two can differ.
            sbDatePnl.InnerText = Now.Date                             'Status bar for Date
            'Modified Date is passing from the OM Manager Component
            FnRecModifyStatus(False)     'Hiding Modified and status fields when the page load
            ' Kept for the SCRTYP parameter that ProcMainPgOpenAction passes on in its redirect.
            StrScrType = Request.QueryString("SCRTYP")
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region
#Region "On Page Load Action Procedures"
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcAsgnEntValues
    'Purpose		: To set page related values like Menu, Company, User, Page & Access Details
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcAsgnEntValues()
        'Page Related Info

        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)   'Menu Path
            'Checking the Session and assigning bankname, branchname values
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName") 'Organisation Name
            tdPrdDesc.InnerText = Session("evPrdDesc")              'Product
            ' Shown as user id followed by job role in brackets, for example "U1[Teller]".
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"  'User
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '************************************************ BEGIN OF TOOLBAR ACTION PROCEDURES SECTION**********************************
#End Region
#Region "Tool Bar Action Procedures Section"
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcDraftAction
    'Purpose		: To execute actions required when Draft button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcDraftAction()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnSaveValues()                                                         'Function call to save the Entity Variable values
            ' "-1" is the success value. Anything else shows the message for the current toolbar
            ' action and leaves the screen, toolbar state and clear flags untouched.
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            ' The action is prepended to the previous state, so the field keeps a "#"-separated
            ' chain with the newest first. For example, action "X" over "Y" gives "X#Y".
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Change the Toolbar to ToolBarAfter State
            ' With both flags true, the next ProcClearAction empties key and non-key fields once
            ' the saved record has been shown.
            ViewState("ClrKeyFlds") = True                                                  'Sets the Clear key Field Property
            ViewState("ClrNonKeyFlds") = True                                               'Sets the Clear Nonkey Field Property
            ' "-1" in HdnErrMsgTxt marks success for the message page; "F" is the message code
            ' passed for this action.
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("F", True)                                                              'Enables the Response Message Dialog Page
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcGetHistoryAction
    'Purpose		: To execute actions required when GetHistory button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcGetHistoryAction()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnGetHistoryValues()                                                   'Function call to Get History Values
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Change the Toolbar to ToolBarAfter State
            ' False on both flags keeps the loaded record on screen when ProcClearAction runs.
            ViewState("ClrKeyFlds") = False                                                 'Disable or sets false the Clear key Field Property
            ViewState("ClrNonKeyFlds") = False                                              'Disable or sets false the Clear Nonkey Field Property
            ' History passes False as the first argument, where Get Draft and Edit pass True.
            FnShowNonKeyFlds(False, True)                                                         'Disable all the Header Control
            FnEnableBtnCtls(True)                                                           'Enables all toolbar button(Control Based on Status)
            ' Registers the "focus" startup script, which ProcClearAction then leaves in place.
            SetFocus("txtGetIt")
        Catch ex As Exception
            Throw
        End Try
    End Sub


    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcGetDraftAction
    'Purpose		: To execute actions required when GetDraft button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcGetDraftAction()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnGetDraftValues()                                                     'Function call to Get Draft Values
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Change the Toolbar to ToolBarAfter State
            ViewState("ClrKeyFlds") = False                                                 'Disable or sets false the Clear key Field Property
            ViewState("ClrNonKeyFlds") = False                                              'Disable or sets false the Clear Nonkey Field Property
            FnShowNonKeyFlds(True, True)                                                          'Disable all the Header Control
            FnEnableBtnCtls(True)                                                           'Enables all toolbar button(Control Based on Status)
        Catch ex As Exception
            Throw
        End Try
    End Sub


    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcGetUnauthorised
    'Purpose		: To execute actions required when GetUnauthorised button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcGetUnauthorised()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnGetUnauthorised()                                                    'Function call to Get Unauthorised Values
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Change the Toolbar to ToolBarAfter State

            ViewState("ClrKeyFlds") = False                                                 'Disable or sets false the Clear key Field Property
            ViewState("ClrNonKeyFlds") = False                                              'Disable or sets false the Clear Nonkey Field Property
            ' Unlike history and drafts, key and sub-key controls are also passed False here.
            FnShowNonKeyFlds(False, False)                                                        'Disable all the Header Control
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)                                                           'Enables all toolbar button(Control Based on Status)
            SetFocus("txtGetIt")
        Catch ex As Exception
            Throw
        End Try
    End Sub


    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcApprovalAction
    'Purpose		: To execute actions required when Approval button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcApprovalAction()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnSaveValues()                                                         'Function call to save the Entity Variable values
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Change the Toolbar to ToolBarAfter State

            ViewState("ClrKeyFlds") = True                                                  'Sets the Clear key Field Property
            ViewState("ClrNonKeyFlds") = True                                               'Sets the Clear Nonkey Field Property
            HdnErrMsgTxt.Value = "-1"
            ' "AP" is the message code for approval; the rest matches the draft path.
            FnShowMsgPage("AP", True)                                                              'Enables the Response Message Dialog Page
        Catch ex As Exception
            Throw
        End Try
    End Sub


    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcRejectAction
    'Purpose		: To execute actions required when Reject button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcRejectAction()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnSaveValues()                                                         'Function call to save the Entity Variable values
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Change the Toolbar to ToolBarAfter State

            ViewState("ClrKeyFlds") = True                                                  'Sets the Clear key Field Property
            ViewState("ClrNonKeyFlds") = True                                               'Sets the Clear Nonkey Field Property
            HdnErrMsgTxt.Value = "-1"
            ' "R" is the message code for reject.
            FnShowMsgPage("R", True)                                                              'Enables the Response Message Dialog Page

        Catch ex As Exception
            Throw
        End Try
    End Sub

    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcConfirmAction
    'Purpose		: To execute actions required when Confirm button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcConfirmAction()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnSaveValues()                                                         'Function call to save the Entity Variable values
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Change the Toolbar to ToolBarAfter State

            ViewState("ClrKeyFlds") = True                                                  'Sets the Clear key Field Property
            ViewState("ClrNonKeyFlds") = True                                               'Sets the Clear Nonkey Field Property
            HdnErrMsgTxt.Value = "-1"
            ' "CN" is the message code for confirm.
            FnShowMsgPage("CN", True)                                                              'Enables the Response Message Dialog Page

        Catch ex As Exception
            Throw
        End Try
    End Sub


    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcExecuteAction
    'Purpose		: To execute actions required when Execute button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcExecuteAction()
        Try
            Dim retval As Object
            retval = FnExecuteValues()
            ' Execute neither reloads the screen from dsFlds nor moves the toolbar state; it only
            ' shows the message code "E".
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("E", True)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcPrintAction
    'Purpose		: To execute actions required when Print button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcPrintAction()
        Try
            Dim retval As Object
            Dim drTemp As DataRow
            retval = FnPrintValues()
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            ' The report URL comes from the first row of TBLCONTROLDEF, so dsFlds must be loaded
            ' and that table must hold a row.
            drTemp = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            ProcGenerateRpt(drTemp("URL"))
            drTemp = Nothing
            FnFocusToFirstCtl()
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcDeleteAction
    'Purpose		: To execute actions required when Delete button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcDeleteAction()
        Try
            Dim retval As Object
            retval = FnDeleteValues()
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            ' Delete does not touch the clear flags; they keep the values left by the previous
            ' action.
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Change the Toolbar to ToolBarAfter State
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("D", True)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Cancel resets the page: status-bar cells, the matching entity values, this screen's stored
    ''' toolbar action, the task group, the controls and the dataset. Both clear flags are left
    ''' true.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            ' Parent-form controls are cleared only when this page is not a child page.
            If IsChildPage = False Then
                FnClearParentFrmCtls()                                                      'Nonstandard Function Declaration : To Clear the Parent Form Key/No Key Field	
                FnClearParentFrmKeyCtls()                                                   'Nonstandard Function Declaration : To Clear the Parent Form Key/No Key Field	
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            ' The entity values are blanked together with the status-bar cells above, so the
            ' collection and the screen agree.
            FnChangeColValues("evRecStatus", "", False)                                     'Changing the evRecStatus according to the state  
            FnChangeColValues("evRecModifiedStatus", "", False)                             'Changing the evRecModifiedStatus according to the state  
            FnChangeColValues("evModifiedBy", "", False)                                    'Changing the evModifiedBy according to the state  
            FnChangeColValues("evModifiedDate", "", False)
            ' Hides any message still shown from a previous action.
            Xml2.Visible = False 'incase btn press the MSG should go
            ViewState("ClrKeyFlds") = True                                                  'Sets the Clear key Field Property
            ViewState("ClrNonKeyFlds") = True                                               'Sets the Clear Nonkey Field Property
            ViewState("FocusToCtrl") = Nothing
            ' Drops this screen's stored toolbar action, kept under the screen id plus
            ' "PrntTlBarAXN".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()                                                                   'Clearing the Header Controls
            FnClearDataset()
            FnClearKeyCtls()                                                                'Clear all the Keyfield Header Control
            FnShowNonKeyFlds(False, True)                                                         'Disable all the Header Control
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcClearAction
    'Purpose		: To execute actions required when Clear button is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcClearAction()
        Try
            'If the Clear is pressed from the Toolbar
            If ViewState("ClrKeyFlds") = True Then                                         'Check the Clear key Field Property
                FnClearKeyCtls()                                                           'Clear all the Keyfield Header Control
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()                                               'Clear all the Keyfield Header Control of Parent Form
                End If
                ' Focus is set only when no "focus" script is registered yet in this request, so a
                ' focus chosen earlier (for example by SetFocus) is kept.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()                                                       'Sets the curson in first control
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then                                       'check the Clear key Field Property
                FnClearCtls()                                                               'Clearing the Header Controls
                If IsChildPage = False Then
                    FnClearParentFrmCtls()                                                  'Clearing the Parent Form Header Controls
                End If
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' The dataset is cleared whatever the flags are.
            FnClearDataset()
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcEditAction
    'Purpose		: To execute actions required when Edit button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcEditAction()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnRetValues()
            'Function call to get/retrive data to entity variable collection(COLNOBJ) from the specified controls of HTML
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub                                'Dialog value will be only True when Message binding(FLXMDTLS) will be Successful
            End If
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            ' A record with a pending modification ("Y") gets "D|Y:" ahead of the previous toolbar
            ' state. For example, action "E" over "V" gives "E#D|Y:V".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then                              'Checking the Status(Column Value(evRecModifiedStatus)) of the Record
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y" & ":" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value       'Change the Toolbar to ToolBarAfter State
            End If

            ViewState("ClrKeyFlds") = False                                                 'Sets the Clear key Field Property
            ViewState("ClrNonKeyFlds") = False                                              'Sets the Clear Nonkey Field Property
            FnShowNonKeyFlds(True, True)                                                          'Disable all the Header Control
            FnEnableBtnCtls(True)                                                           'Enables all toolbar button(Control Based on Status)
            ' HDNDisableAll = "Y" overrides the editable state set just above and disables all
            ' controls and sub-controls.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcAddAction
    'Purpose		: To execute actions required when Add button in the toolbar is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcAddAction()
        Try
            Dim retval As Object                                                            'Local Variable declaration to assign the Return Value
            retval = FnRetValues()
            'Function call to get/retrive data to entity variable collection(COLNOBJ) from the specified controls of HTML
            If retval <> "-1" Then                                                          'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                                    'Show next dialog ie. (message for ToolBarAction)
                Exit Sub
            End If
            ' Add clears the non-key controls before reloading from dsFlds, while the entered key
            ' fields stay for the new record.
            If IsChildPage = False Then
                FnClearParentFrmCtls()                                                      'Function to clear the Parent form key fields
            End If
            FnClearCtls()                                                                   'Function to clear all the display controls of the current form.
            FnRetriveFromDs()                                                               'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'Take the next ToolBar State
            ' After Add, Clear keeps the key fields and empties the non-key fields.
            ViewState("ClrKeyFlds") = False                                                 'Disables or sets False to ClrKeyFields property
            ViewState("ClrNonKeyFlds") = True                                              'Enables or sets True to ClrNonKeyFields property
            FnShowNonKeyFlds(True, True)                                                          'Enable all the Header Control
            FnEnableBtnCtls(True)                                                           'Enables all toolbar button(Control Based on Status)
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region
#Region "OnLoad New Action Procedure"
    '-----------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcMainPgOpenAction
    'Purpose		: To execute actions required when New button in the left menu is choosen
    '                For Maintenance page open for input and child
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strMenuId As String                                                  'Menu Id
            Dim strScrId As String                                                   'Screen Id
            Dim strMenuPath As String                                                'Menu Title
            Dim strCurnRequest As String                                             'Current Request
            Dim retval As Object

            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)                  'Retrieve the MenuId from the Page Qs Field
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)                   'Retrieve the Screen ID from the Page Qs Field
            strMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)                'Retrieve the MenuPath from the Page QS Field
            strCurnRequest = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights)             'Retrieve the Current Request from the Page QS Field

            ' On success, the collection and dataset are saved to the session under the screen-id
            ' keys before the redirect, so the page opened next reads the same entries.
            retval = FnRetValues()
            If retval <> "-1" Then                                                  'If there is an error then
                FnShowMsgPage(ToolTxt.Value.Trim, False)                            'Show next dialog ie. (message for ToolBarAction)
                ' DoLdCMenu records whether the open went ahead: "N" on failure, "Y" before
                ' redirecting.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            Else
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                If IsChildPage Then
                    ' Passing False does not end the response, so the rest of the page lifecycle
                    ' still runs for this request. CHILD=YES is added only when this page is
                    ' itself a child page.
                    Response.Redirect(StrOpenPageName & "?ACR=" & strCurnRequest & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & strCurnRequest & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: ProcViewPgOpenAction
    'Purpose		: To execute actions required when menu from the left menu is choosen
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub ProcViewPgOpenAction()
        Try
            ' "V" opens the toolbar in view mode; FnChangeToPreTBAction must follow so the client
            ' toolbar is rebuilt for it.
            ToolTxt.Value = "V"                                                      'Sets the toolbar to be open in view mode
            FnChangeToPreTBAction()                                                  'Function call to change the toolbar set to be primary
            FnRetriveFromDs()                                                        'Data retrival from dataset(dsFlds) to screen(HTML Controls)
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value    'Take the next ToolBar State
            ViewState("ClrKeyFlds") = False                                          'Disables Clear Key Fields option.
            ViewState("ClrNonKeyFlds") = False                                       'Disables Clear Nonkey Fields option
            ' Non-key fields are shown, then all controls are disabled, so the record is read-only
            ' while the toolbar buttons stay enabled.
            FnShowNonKeyFlds(True, False)                                                 'Enables all input Header Controls
            FnEnableCtls(False)                                                      'Disable all the Header Control
            FnEnableSubCtls(False)                                                   'Disable all the Header Control
            FnEnableBtnCtls(True)                                                    'Enables Toolbar Buttons
            SetFocus("txtGetIt")
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------------
    'Procedure		: FnChangeToPreTBAction
    'Purpose		: To create Script for Enabling Tool Bar Buttons
    'Parameters		: () -> ()
    'Side Effects	: None
    '-----------------------------------------------------------------------------------------------------
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strScript As String
            Dim strScrTyp As String
            ' A stored screen type wins. An empty string compares equal to Nothing here, so it
            ' also falls back. The fallback is "Y" when the page has a child page and "N"
            ' otherwise.
            If ViewState("ScrType") <> Nothing Then
                strScrTyp = ViewState("ScrType")
            Else
                If blnHasChildPage Then
                    strScrTyp = "Y"
                Else
                    strScrTyp = "N"
                End If
            End If
            HdnScrType.Value = Trim(strScrTyp)
            ' The same trimmed code goes to the hidden field and to both client calls, objTB.Build
            ' and objTB.fnChangeTBBtn.
            strScript = "<SCRIPT language='javascript'>objTB.Build('" + Trim(strScrTyp) + "');objTB.fnChangeTBBtn('" + Trim(strScrTyp) + "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strScript)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Registers under the shared key "focus". Only the first script registered with a key in a
    ''' request is emitted, and ProcClearAction tests this key before setting its own focus.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String
            ' The element is focused only if it is not disabled.
            strScript = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strScript)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' strTaskGroup is written verbatim as the script body. Separate keys let a task script and a
    ''' default task script both be registered in one request; each key still takes only one script.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strscript As String
            strscript = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strscript)
            Else
                RegisterStartupScript("DefaultOMTask", strscript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The parameter shadows the dsFlds field, so only the passed dataset is changed. Rows are
    ''' blanked in place and kept. An empty TBLOMTASK does nothing, while a missing one raises an
    ''' error.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            For intAsgnProCnt As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim drow As DataRow
                drow = dsFlds.Tables("TBLOMTASK").Rows(intAsgnProCnt)
                drow("CTLID") = ""
                drow("ENABLE") = ""
                drow("VISIBLE") = ""
                drow("READONLY") = ""
                drow("ROWHIDE") = ""
                drow("CLEARCTL") = ""
                drow("FOCUSTOCTRL") = ""
                drow = Nothing
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets the first PageCtlCaption under each matching DETAIL/Table node to the row's "Value";
    ''' rows with no matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim strCtlPrefix As String
        Try
            ' The prefix is the first hidden value, the page code that starts each resource key.
            strCtlPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            For intProTbCtr As Integer = 0 To DView.Count - 1
                Dim xmlNdeLst As XmlNodeList
                Dim xmlNde As XmlNode
                Dim strlegnd As String
                ' Mid from the prefix length plus 2 drops the prefix and one separator character.
                ' For example, prefix "SI02" and name "SI02_Cr_Amt" give "Cr_Amt".
                strlegnd = "DETAIL/Table[PageCtlName='" + Mid(DView(intProTbCtr)("Name"), strCtlPrefix.Length + 2) + "']/PageCtlName"
                xmlNde = xmlDoc.SelectSingleNode(strlegnd)
                If Not IsNothing(xmlNde) Then
                    xmlNdeLst = xmlNde.ParentNode.SelectNodes("PageCtlCaption")
                    ' Only the first caption node is updated when there are several.
                    If xmlNdeLst.Count > 0 Then
                        xmlNdeLst.Item(0).InnerText = DView(intProTbCtr)("Value")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub


#End Region
End Class
