' Routes a one-letter toolbar action code to the page's handlers, and hands the work to the add
' page instead when the current "evOprtnTag" value is "V". For each known code it first writes an
' audit entry unless blnFrmShowMsg is True. It then takes one of two paths. On the hand-off path
' it stores the code in Session under the screen id plus "CALLED", updates the tag, runs
' AsgnEntColintoStorage and AsgnDsfldsintoSession, and redirects to StrAddPageName. On the local
' path it updates the tag and calls the matching Proc handler. The redirect values come from the
' hidden field HdnPageQryStrVal, ViewState("PreTBAction") lets Print and Execute restore the
' earlier tag, and the two assignment calls run once more after the Select on every path that does
' not exit early.
Imports System
Imports OM_STINSTRN
Imports WELNONOFRW.FRW
Imports System.Web.UI
Imports WELNONO.Global_asax
Imports System.Web.UI.WebControls
Imports System.Web
Imports WELNONO.STINSTRN_UtilityFunctions
Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Action is a single-letter code matched case-sensitively by the Select below. A code with no
    ''' Case, such as "X", skips every branch and reaches only the two assignment calls at the end.
    ''' Passing blnFrmShowMsg as True suppresses the audit write in every branch and leaves the rest
    ''' of each branch unchanged.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMenuPageName() As String
            Dim StrModuleid As String
            Dim StrScreenid As String
            Dim strMperilid As String
            Dim StrActionid As String


            If (blnFrmShowMsg = False) And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Saved before any branch changes the tag. Right(..., 1) keeps only the last
            ' character, so a tag of "V" stores "V" and an empty tag stores an empty string. Print
            ' and Execute read this value back to restore the tag after their handler runs.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)


            ' All four redirect parameters are parsed from the same hidden field, picked out by
            ' the PageHdnValEnum member. The redirect therefore carries forward the module,
            ' screen, menu path and access rights that the page already holds.
            StrModuleid = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            StrScreenid = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            strMperilid = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
            StrActionid = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.AccRights)

            ' Most cases below share one shape keyed on whether the tag currently reads "V": hand
            ' off to the add page, or run the local Proc handler. View and Print have no such test
            ' and always run locally; Cancel adds a child-page exit.
            Select Case Action
                Case "F" 'Drafts
                    ' The audit label is the last argument and differs per case. The date is
                    ' today's date formatted with DateFormat, and the module id is parsed from the
                    ' hidden field in the same way as StrModuleid.
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                      , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Draft")
                    ' When the tag is "V", the draft request is passed on to StrAddPageName
                    ' instead of being handled here. The Session key is the screen id followed by
                    ' "CALLED"; with screen id "S1" the key is "S1CALLED" and its value is "F".
                    ' HttpSessionState.Add overwrites any earlier value under that key.
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        ' Asign Table
                        Session.Add(StrScreenid & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' The entity columns and then the table fields are copied before
                        ' redirecting, so the add page can read them from storage and Session. The
                        ' same two calls in the same order run again after the Select.
                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session
                        ' Call Page 

                        If IsChildPage = True Then
                            ' Passing False to Response.Redirect does not end the response, so
                            ' execution continues past End Select and the two assignment calls run
                            ' a second time. Child pages add CHILD=YES to the query string;
                            ' otherwise both query strings are identical.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else

                        ' Outside "V", the draft is processed on this page. This branch and the
                        ' Confirm branch pass True as a third argument to FnChangeColValues; no
                        ' other branch does.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View never redirects. It sets the tag to "V" and reopens the main page through
                ' ProcMainPgOpenAction, whatever the previous tag was.
                Case "V" 'View
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "View")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                Case "D" 'Delete
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                      , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Delete")
                    ' Delete uses the same hand-off as Draft and stores "D" under the screen key.
                    ' Outside "V", the tag is set to "D" before ProcDeleteAction runs.
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        ' Asign Table
                        Session.Add(StrScreenid & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session
                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If

                Case "N" 'Add
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                      , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Add")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Add stores "N" for the add page to read from Session when the tag is
                        ' "V". Otherwise ProcAddAction runs after the tag becomes "N".
                        Session.Add(StrScreenid & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session
                        ' Call Page
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If
                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                Case "M" 'Modify
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Modify")
                    ' Modify hands "M" to the add page from "V". Otherwise ProcEditAction runs
                    ' with the tag set to "M".
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        ' Asign Table
                        Session.Add(StrScreenid & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() ' Asign Data from UI to Table
                        AsgnDsfldsintoSession() 'Asign Table fields to Session
                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel is the only case whose flow also depends on the page type. The next three
                ' steps lead to one of three outcomes.
                Case "Z" ' Cancel
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                    , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Cancel")
                    ' From "V", the setup steps run on both page types, but only a non-child page
                    ' redirects here. A child page goes on to the next test with the tag already
                    ' set to "Z".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenid & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session
                        ' Call Page 
                        If IsChildPage = False Then
                            ' Exit Function skips the assignment calls after End Select. The
                            ' redirects in the other cases fall through to them instead.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' Any child page, whether or not the tag was "V", calls ProcBtnUp, records
                    ' "BtnUp" in Session("BtnTriggered") and leaves without reaching
                    ' ProcCancelAction or the trailing assignment calls. The colon-separated
                    ' statements all belong to the single-line If, so none of them runs for a
                    ' non-child page.
                    If IsChildPage Then ProcBtnUp() : Session("BtnTriggered") = "BtnUp" : Exit Function
                    ' Only a non-child page whose tag was not "V" gets here. It sets the tag to
                    ' "Z" and cancels in place.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcCancelAction()

                Case "C" ' Confirm
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Confirm")
                    ' Confirm redirects from "V" like the other cases. Otherwise it uses the same
                    ' three-argument tag update as Draft before ProcConfirmAction.
                    If (FnRtnColValue("evOprtnTag") = "V") Then

                        Session.Add(StrScreenid & "CALLED", "C")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session
                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If


                Case "A" ' Authorise
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Approval")
                    ' The code is "A", but the audit label written above is "Approval", and the
                    ' local handler is ProcApprovalAction.
                    If (FnRtnColValue("evOprtnTag") = "V") Then


                        Session.Add(StrScreenid & "CALLED", "A")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session

                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                Case "R" ' Reject
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Reject")
                    ' Reject stores "R" for the add page from "V". Otherwise the tag becomes "R"
                    ' and ProcRejectAction runs.
                    If (FnRtnColValue("evOprtnTag") = "V") Then


                        Session.Add(StrScreenid & "CALLED", "R")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session

                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If
                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                Case "L" ' Clear
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Clear")
                    ' Clear hands "L" to the add page from "V" in the same way as the other cases.
                    If (FnRtnColValue("evOprtnTag") = "V") Then


                        Session.Add(StrScreenid & "CALLED", "L")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session

                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If
                    Else

                        ' The local Clear path calls ProcClearAction without first updating the
                        ' tag. The tag therefore keeps whatever value it had before Clear was
                        ' chosen.
                        ProcClearAction()
                    End If
                ' Print has no "V" test and never redirects. The tag is switched to "P" only while
                ' ProcPrintAction runs.
                Case "P" ' Print
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                    , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Print")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' Restores the last character saved at the top. For example, a tag of "M"
                    ' becomes "P" for printing and then "M" again, so Print leaves the page's mode
                    ' as it was.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                Case "H" ' History
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "History")
                    ' History hands "H" to the add page from "V". Otherwise ProcGetHistoryAction
                    ' runs with the tag set to "H".
                    If (FnRtnColValue("evOprtnTag") = "V") Then


                        Session.Add(StrScreenid & "CALLED", "H")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session

                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                Case "G" ' Get Draft
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "GetDraft")
                    ' Get Draft writes the audit label "GetDraft". From "V" it stores "G" and
                    ' redirects; otherwise ProcGetDraftAction runs with the tag set to "G".
                    If (FnRtnColValue("evOprtnTag") = "V") Then


                        Session.Add(StrScreenid & "CALLED", "G")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session

                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                Case "U" ' Get Unauthorised
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                       , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "GetUnauthorised")
                    ' Get Unauthorised writes the label "GetUnauthorised". From "V" it stores "U"
                    ' and redirects; otherwise it calls ProcGetUnauthorised after setting the tag
                    ' to "U".
                    If (FnRtnColValue("evOprtnTag") = "V") Then


                        Session.Add(StrScreenid & "CALLED", "U")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session

                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                Case "E" ' Execute
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId") _
                      , FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, PageHdnValEnum.MId), Format(Now.Date, DateFormat), "Execute")
                    ' Execute hands "E" to the add page from "V". Only its local path restores the
                    ' earlier tag afterwards.
                    If (FnRtnColValue("evOprtnTag") = "V") Then


                        Session.Add(StrScreenid & "CALLED", "E")

                        FnChangeColValues("evOprtnTag", Action)

                        AsgnEntColintoStorage() ' Asign Data from UI to Table 
                        AsgnDsfldsintoSession() 'Asign Table fields to Session

                        ' Call Page 
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrActionid & "&MID=" & StrModuleid & "&SCR=" & StrScreenid & "&MPT=" & strMperilid & "&SCRTYP=" & StrScrType, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Like Print, the saved character is put back once ProcExecuteAction
                        ' finishes, so a tag of "M" reads "M" again. After a redirect from "V",
                        ' the tag stays "E" instead.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If
            End Select
            ' Runs after every branch that did not exit, including those that already made these
            ' two calls before redirecting. The storage and Session copies therefore reflect the
            ' state left by the handler that just ran.
            AsgnEntColintoStorage() ' Asign Data from UI to Table 
            AsgnDsfldsintoSession() 'Asign Table fields to Session

        Catch
            ' The bare Throw rethrows the caught exception unchanged, with its original stack
            ' trace. Callers receive the same error they would get without the Try block.
            Throw
        End Try
    End Function

End Class
