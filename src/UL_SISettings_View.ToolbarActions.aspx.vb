' Dispatches a one-letter toolbar action for the settings view page, writing an audit entry and
' then either running the matching page handler in place or handing off to the add page. The
' page's current operation tag, read and written through FnRtnColValue and FnChangeColValues,
' decides the route: when it is "V", the chosen letter is saved in Session, page data is
' persisted, and the browser is redirected with the menu, screen, path and rights values carried
' in the query string. In any other mode, the Proc handler for that action runs on this page. The
' persistence calls at the end run after every branch that does not exit early.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports TTHeplerClass
Imports WELNONOFRW.FRW
Imports WELNONO.OM

Imports Resources.STINSTRN
Imports STINSTRN.DAL
Imports STINSTRN.BL
Imports TTInstrumentWF.TTInstruments

Partial Class UL_SISettings_View
    Inherits System.Web.UI.Page


#Region "Procedures Region"

    ' '' Procedure: FnToolbarActions
    ' '' Inputs: action type, blnFrmShowMsg (which is a false default value, and this value changed to true while modifying, create by, and while calling from code behind)
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' A failure anywhere below is rethrown unchanged by the bare Catch/Throw, so the caller
        ' sees the original exception and stack trace.
        Try
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' Keeps the last character of the current operation tag so Print and Execute can put
            ' the page back into its prior mode afterwards. For example, a tag ending in "M" is
            ' stored as "M" and restored once printing finishes.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            Dim strMID As String
            Dim strScr As String
            Dim strMPT As String
            Dim strACR As String

            ' All four values come from the one hidden field HdnPageQryStrVal, each picked out by
            ' a PageHdnValEnum member. They are read once here and reused in every redirect URL
            ' below.
            strMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            strScr = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            strMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
            strACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights)


            ' Each Case follows the same pattern: an audit row unless blnFrmShowMsg is True, then
            ' a redirect when the tag is "V", otherwise the in-page handler. An Action letter with
            ' no matching Case skips straight to the persistence calls after End Select.
            Select Case Action
                Case "F" 'Draft 
                    ' The audit row gets the session's unique id, the literal "Screen", the user
                    ' id, the menu id, today's date formatted with Global_asax.DateFormat, and a
                    ' label naming the action.
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    
                    ' "V" is the open/view mode. From there, Draft cannot run in place, so control
                    ' is handed to the add page instead.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen id plus "CALLED". For screen id "S1" the key is
                        ' "S1CALLED" and holds "F", which tells the add page which button started
                        ' the hand-off.
                        Session.Add(strScr & "CALLED", "F")  ''Session added for sepcific button clicked.
                        FnChangeColValues("evOprtnTag", Action)
                        ' The tag must be changed before the data is stored, so the stored state
                        ' already carries the new action letter when the add page reads it.
                        AsgnEntColintoStorage()  ''Data stored in viewstate
                        AsgnDsfldsintoSession()
                        ' The two redirects differ only by the trailing "&CHILD=YES". With
                        ' StrAddPageName "Add.aspx", MID "5" and SCR "S1", the child form is
                        ' "Add.aspx?ACR=...&MID=5&SCR=S1&MPT=...&SCRTYP=...&CHILD=YES".
                        If Me.IsChildPage = True Then
                            ' Passing False to Response.Redirect does not end the response, so
                            ' execution continues and the storage calls after End Select still run
                            ' before the page finishes.
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        ' Only the Draft and Confirm in-page paths pass True as the third argument
                        ' to FnChangeColValues.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' Open never redirects, whatever the current mode. It always sets the tag and runs
                ' the main-page open handler here.
                Case "V" 'Open
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                      
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                   
                    ' The tag is set before ProcMainPgOpenAction so that the handler sees the page
                    ' already in "V" mode.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()

                Case "D" 'Delete
                    If Not blnFrmShowMsg Then  ''else part do not write audit trail update
                       
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    
                    ' This branch matches the Draft one, but the in-page path calls
                    ' FnChangeColValues without the extra True argument before ProcDeleteAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If

                Case "N" ' Add
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                      
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                   
                    ' Add hands off to the add page from view mode. In any other mode,
                    ' ProcAddAction runs on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                Case "M" 'Modify
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    ' Modify uses the same view-mode hand-off. Otherwise the tag becomes "M" and
                    ' ProcEditAction runs in place.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If

                ' Cancel's flow differs from the other actions: a redirect happens only for
                ' non-child pages, and child pages always end by moving back up through ProcBtnUp.
                Case "Z" 'Cancel
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                     
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    ' In view mode, the Session flag and stored data are written for both child
                    ' and non-child pages, even though only non-child pages redirect here.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        ' Only non-child pages leave here. A child page in view mode falls through
                        ' to the ProcBtnUp branch below.
                        If Me.IsChildPage = False Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                            ' Exit Function skips the persistence calls after End Select; the data
                            ' was already stored just above.
                            Exit Function
                        End If
                    End If

                    ' Child pages never reach ProcCancelAction. They run ProcBtnUp and record
                    ' "BtnUp" in Session("BtnTriggered").
                    If Me.IsChildPage = True Then
                       
                        ProcBtnUp()
                        ' Setting the flag after ProcBtnUp means it holds "BtnUp" only once that
                        ' call has returned without throwing.
                        Session("BtnTriggered") = "BtnUp"
                        ' Exiting here also skips the final persistence calls, so a child-page
                        ' cancel outside view mode stores nothing at the end.
                        Exit Function

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If


                ' Confirm follows the common hand-off pattern from view mode. In place, it is the
                ' second branch that passes True to FnChangeColValues.
                Case "C" 'Confirm
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                       
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        ' The tag is changed before ProcConfirmAction runs, so the handler sees
                        ' "C" as the current operation.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If



                ' The audit label for this action is "Approval", while the Session value stays the
                ' single letter "A".
                Case "A" 'Approve
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                       
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                      
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If


                ' Reject uses the shared pattern. The in-page path sets the tag to "R" and then
                ' calls ProcRejectAction.
                Case "R" 'Reject
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The letter stored here is what the receiving page checks to learn that
                        ' Reject began the hand-off.
                        Session.Add(strScr & "CALLED", "R") 'On Callcack Check this SessionVariables "CALLED".
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()


                    End If

                ' Clear redirects from view mode like the others, but its in-page path calls
                ' ProcClearAction without changing the operation tag first.
                Case "L" 'Clear
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                        
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        ' The tag is left as it was, so whatever mode the page was in stays
                        ' current after clearing.
                        ProcClearAction()
                    End If


                ' Print never redirects, and it is the only Case here that ends by restoring the
                ' prior mode unconditionally.
                Case "P" 'Print
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                       
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' Puts back the letter saved in ViewState("PreTBAction"), so after printing in
                    ' "M" mode the tag returns to "M" rather than staying "P".
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                ' History uses the view-mode hand-off. Otherwise the tag becomes "H" and
                ' ProcGetHistoryAction runs in place.
                Case "H" 'History
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                ' GetDraft follows the same shape, storing "G" in Session before redirecting from
                ' view mode.
                Case "G" 'GetDraft
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                ' GetUnauthorised stores "U" on hand-off. In place, it calls ProcGetUnauthorised
                ' after setting the tag.
                Case "U" 'GetUnauthorised
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                        
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                ' Execute is the only action that restores the prior tag on its in-page path,
                ' mirroring Print.
                Case "E" 'Execute
                    If Not blnFrmShowMsg Then ''else part do not write audit trail update
                        
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If Me.IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & Me.StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Restoring from ViewState after ProcExecuteAction means that, for
                        ' example, a page that was in "N" mode goes back to "N" once execution
                        ' completes.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If

            End Select

            ' This runs for every branch that does not Exit Function, including after a redirect
            ' issued with False, so the stored entity columns and dataset fields reflect the final
            ' tag.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch

            ' A bare Throw rethrows the caught exception as is, so no error is swallowed or
            ' wrapped in this method.
            Throw
        End Try
    End Function

#End Region

End Class
