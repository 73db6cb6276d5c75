Imports System.Web.UI

Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

#Region "Declarations and procedures for Menu and Tool Bar"

    'Added for Application Validation 

    Private Sub procInitEntVar() 
        ' Builds the entity-variable array from scratch: each slot is a Collection whose
        ' "INNERTEXT" item holds the value and whose "NAME" item holds the variable name, e.g.
        ' slot 0 pairs the session user id with "evUsrId".
        Try
            ' ReDim without Preserve drops any earlier contents and leaves 24 slots, indexes 0 to
            ' 23, each filled below.
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")
            ColnEntVar(4) = New Collection
            ' Menu id, screen id and access rights come from the page's hidden query-string value
            ' rather than from Session, so they follow the screen being shown.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' evOprtnTag starts as "Z"; slots given "" here start empty.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")
            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            ColnEntVar(17) = New Collection
            ' The ASP.NET session id is stored as evGenUniqueID, so the value is the same for
            ' every request in one session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Menu Controls Code"
    ''' <summary>
    ''' Finds the menu entry returned by FnGetUpMenuDetl for the current menu and tells the browser
    ''' to go there; the first argument joins screen id, user id and time of day into one string.
    ''' </summary>
    Private Sub ProcBtnUp() 
    Try
        Dim oDs As New DataSet
        oDs = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + Session("evUsrId") + Now.TimeOfDay.ToString, _
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Session("evUsrId"), Session("evJobRole"))
        Dim ODr As DataRow
        Dim LcPageQrySt As String
        ' When no table or no row comes back, nothing is registered and the page stays where it
        ' is.
        If oDs.Tables.Count > 0 AndAlso oDs.Tables(0).Rows.Count > 0 Then
            ODr = oDs.Tables(0).Rows(0)
            ' The hidden value is saved because it is overwritten just below and put back once the
            ' URL is built.
            LcPageQrySt = HdnPageQryStrVal.Value
            ' Writes the target row as "MId|ScrId|MenuPath|AccessRights" so FnRetPageHdnVal can
            ' read the row's fields the same way it reads the current page's.
            HdnPageQryStrVal.Value = FnChkDBNull(ODr("MId"), "String") + "|"
            HdnPageQryStrVal.Value += FnChkDBNull(ODr("ScrId"), "String") + "|"
            HdnPageQryStrVal.Value += FnChkDBNull(ODr("MenuPath"), "String") + "|"
            HdnPageQryStrVal.Value += FnChkDBNull(ODr("AccessRights"), "String")

            Dim MenuURl As String = FnChkDBNull(ODr("link"), "String")
            Dim MenuType As String = FnChkDBNull(ODr("MnuType"), "String")
            Dim LcNavUrl As String
            ' Type "M" entries navigate to their link as stored; any other type gets the
            ' parameters appended, e.g. link "X.aspx" with rights "RW", menu 12, screen S5, path
            ' "P" gives "X.aspx?ACR=RW&MID=12&SCR=S5&MPT=P".
            If MenuType = "M" Then
                LcNavUrl = MenuURl
            Else
                LcNavUrl = MenuURl & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId) & "&SCR=" _
                & FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
            End If

            ' Restoring here keeps the rest of the request working with the current screen's ids.
            HdnPageQryStrVal.Value = LcPageQrySt
            ODr = Nothing
            ' The URL is placed inside a single-quoted JavaScript string and passed to the client
            ' function FnLinkUp.
            Dim jsString As String = "<SCRIPT language='javascript'>FnLinkUp('" & LcNavUrl & "')</SCRIPT>"
            RegisterStartupScript("UpMenu", jsString)
        End If
    Catch ex As Exception
        Throw
    End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcBtnUp, but the target comes from FnGetTopMenuDetl and the script is
    ''' registered under its own key.
    ''' </summary>
    Private Sub ProcBtnClose() 
    Try
        Dim oDs As New DataSet
        oDs = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + Session("evUsrId") + Now.TimeOfDay.ToString, _
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Session("evUsrId"), Session("evJobRole"))
        Dim ODr As DataRow
        Dim LcPageQrySt As String
        If oDs.Tables.Count > 0 AndAlso oDs.Tables(0).Rows.Count > 0 Then
            ODr = oDs.Tables(0).Rows(0)
            LcPageQrySt = HdnPageQryStrVal.Value
            HdnPageQryStrVal.Value = FnChkDBNull(ODr("MId"), "String") + "|"
            HdnPageQryStrVal.Value += FnChkDBNull(ODr("ScrId"), "String") + "|"
            HdnPageQryStrVal.Value += FnChkDBNull(ODr("MenuPath"), "String") + "|"
            HdnPageQryStrVal.Value += FnChkDBNull(ODr("AccessRights"), "String")

            Dim MenuURl As String = FnChkDBNull(ODr("link"), "String")
            Dim MenuType As String = FnChkDBNull(ODr("MnuType"), "String")
            Dim LcNavUrl As String
            If MenuType = "M" Then
                LcNavUrl = MenuURl
            Else
                LcNavUrl = MenuURl & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId) & "&SCR=" _
                & FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
            End If

            HdnPageQryStrVal.Value = LcPageQrySt
            ODr = Nothing
            Dim jsString As String = "<SCRIPT language='javascript'>FnLinkUp('" & LcNavUrl & "')</SCRIPT>"
            ' The "CloseMenu" key differs from "UpMenu", so the two scripts are tracked separately
            ' by the page.
            RegisterStartupScript("CloseMenu", jsString)
        End If
    Catch ex As Exception
        Throw
    End Try
	End Sub
#End Region

#Region "Form Session and Session Dataset Operations"
    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl", so each screen keeps its
    ''' own copy.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim lcStrScrId As String
            lcStrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            ' Adds the key on first use and replaces the stored array afterwards.
            If Session(lcStrScrId + "EntColl") Is Nothing Then
                Session.Add(lcStrScrId + "EntColl", ColnEntVar)
            Else
                Session(lcStrScrId + "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reloads ColnEntVar for the current screen; on the first visit, or after the session entry is
    ''' gone, it is built afresh by procInitEntVar.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim lcStrScrId As String
            lcStrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            If Not Session(lcStrScrId + "EntColl") Is Nothing Then
                ColnEntVar = Session(lcStrScrId + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Keeps dsFlds in Session under the screen id plus "Dsflds", so it can be restored on later
    ''' postbacks.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim lcStrScrId As String
            lcStrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            If Session(lcStrScrId + "Dsflds") Is Nothing Then
                Session.Add(lcStrScrId + "Dsflds", dsFlds)
            Else
                Session(lcStrScrId + "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetEntColFrmStorage there is no fallback: when nothing is stored, dsFlds keeps
    ''' whatever value it already has.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim lcStrScrId As String
            lcStrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            If Not Session(lcStrScrId + "Dsflds") Is Nothing Then
                dsFlds = Session(lcStrScrId + "Dsflds")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region


#Region "User Defined and Page Level Procedures"
    ''' <summary>
    ''' Sets the page language and the status-bar values on each refresh.
    ''' </summary>
    Private Sub ProcRefreshSessions() 
        Try
            ' The browser language in Session wins; the branch's default language is used only
            ' when it is absent.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            ' Resets the record-modified status.
            FnRecModifyStatus(False)
            'Added for Application Validations                    
            StrScrType = Request.QueryString("SCRTYP") 
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills the hidden ids and the header and status labels from the hidden query-string value and
    ''' Session.
    ''' </summary>
    Private Sub ProcAsgnEntValues() 
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
            ' Bank and branch names are shown together, separated by "-".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Save Button Action"
    ''' <summary>
    ''' A result of "-1" means success; any other result shows the message named by the toolbar
    ''' text.
    ''' </summary>
    Private Sub ProcDraftAction() 
        Try
            Dim objResult As Object 
            objResult = FnSaveValues()
            ' objResult is an Object, so this is a late-bound comparison with the string "-1".
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' The toolbar action is put in front of the earlier changes, separated by "#".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Both flags ask for key and non-key fields to be cleared once the record is
                ' saved.
                ViewState("ClrKeyFlds") = True 
                ViewState("ClrNonKeyFlds") = True 
                HdnErrMsgTxt.Value = "-1"
                ' Approval, reject and confirm follow this same path through FnSaveValues and
                ' differ only in the code shown here: "F" for draft, "AP", "R" and "CN".
                FnShowMsgPage("F", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Get History Action"
    ''' <summary>
    ''' Loads a history record and shows it for viewing without clearing the fields.
    ''' </summary>
    Private Sub ProcGetHistoryAction() 
        Try
            Dim objResult As Object 
            objResult = FnGetHistoryValues()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' False keeps the loaded values on screen instead of clearing them as the save
                ' actions do.
                ViewState("ClrKeyFlds") = False 
                ViewState("ClrNonKeyFlds") = False 
                ' FnShowNonKeyFlds receives (False, True) here, while the draft load passes (True,
                ' True) and the unauthorised load passes (False, False).
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                ' Focus goes to "txtGetIt" after loading.
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Get Draft Action"
    ''' <summary>
    ''' Loads a saved draft with the same refresh and toolbar steps as the history load but
    ''' different non-key field settings, and with no focus change.
    ''' </summary>
    Private Sub ProcGetDraftAction() 
        Try
            Dim objResult As Object 
            objResult = FnGetDraftValues()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False 
                ViewState("ClrNonKeyFlds") = False 
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Get Unauthorised Action"
    ''' <summary>
    ''' Loads a record from FnGetUnauthorised and locks the key and sub-key controls, leaving the
    ''' buttons enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised() 
        Try
            Dim objResult As Object 
            objResult = FnGetUnauthorised()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False 
                ViewState("ClrNonKeyFlds") = False 
                FnShowNonKeyFlds(False, False)
                ' Key and sub-key controls are disabled, so the loaded record's keys cannot be
                ' edited on this screen.
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Approval Action"
    Private Sub ProcApprovalAction() 
        Try
            Dim objResult As Object 
            ' Approval goes through FnSaveValues, as drafts do; only the success code "AP"
            ' differs.
            objResult = FnSaveValues()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True 
                ViewState("ClrNonKeyFlds") = True 
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Reject Action"
    Private Sub ProcRejectAction() 
        Try
            Dim objResult As Object 
            ' Rejection also saves through FnSaveValues and reports "R" on success.
            objResult = FnSaveValues()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True 
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Confirmation Action"
    Private Sub ProcConfirmAction() 
        Try
            Dim objResult As Object 
            ' Confirmation saves through FnSaveValues and reports "CN" on success.
            objResult = FnSaveValues()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True 
                ViewState("ClrNonKeyFlds") = True 
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Execute Action"
    ''' <summary>
    ''' On success only the success flag is set: there is no reload from the dataset, no toolbar
    ''' update and no field clearing.
    ''' </summary>
    Private Sub ProcExecuteAction() 
        Try
            Dim objResult As Object 
            objResult = FnExecuteValues()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Print Action"
    ''' <summary>
    ''' On success, the first row of the TBLCONTROLDEF table in dsFlds gives the report URL, so
    ''' dsFlds must already be loaded with that row or the error is rethrown.
    ''' </summary>
    Private Sub ProcPrintAction() 
        Try
            Dim objResult As Object
            objResult = FnPrintValues()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim Dr As DataRow
                Dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(Dr("URL"))
                Dr = Nothing
                FnFocusToFirstCtl()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Delete Action"
    ''' <summary>
    ''' Delete reloads from the dataset and records the toolbar change, but does not set the
    ''' field-clearing flags the save actions set.
    ''' </summary>
    Private Sub ProcDeleteAction() 
        Try
            Dim objResult As Object 
            objResult = FnDeleteValues()
            If objResult <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value 
                HdnErrMsgTxt.Value = "-1"
                ' "D" is the success code shown for a delete.
                FnShowMsgPage("D", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

End Class
