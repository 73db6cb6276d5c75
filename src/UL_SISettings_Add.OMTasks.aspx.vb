' Lets the standing-instruction entry page switch its key and detail controls between query and
' insert modes, reset the shared dataset dsFlds to one blank row per table, and supply a fixed
' caption list. The execute, print, UI-event and page-init methods all follow the same round trip
' through dsFlds. They stamp evDateTime, serialise dsFlds with objXmlMsg and hand it to objOMan.
' They then merge element 1 of the reply back into dsFlds and return element 0. Last, they call
' FnExecuteTask, which reads evTaskName from the merged data and fans the tasks out to client
' script and to FnExeCuteServerTasks.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

#Region " Method to Enable/Disable Controls , Functions to export XML , Datasets for des-activating 'Validate' , 'Save' toolbar buttons "

#Region " Functions that take care of Captions"

    ''' <summary>
    ''' Sets the disabled state and CSS class of the branch and SI ID find fields together. Class is
    ''' removed before it is re-added, so each field ends with exactly one of "find" or
    ''' "finddisabled", and that class always agrees with its disabled flag. The Catch only
    ''' rethrows, so errors reach the caller unchanged.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTOprBrID.Disabled = Not Enabled
            TTFTXTSIID.Disabled = Not Enabled
            TTFTXTOprBrID.Attributes.Remove("Class")
            TTFTXTSIID.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTOprBrID.Attributes.Add("Class", "find")
                TTFTXTSIID.Attributes.Add("Class", "find")
            Else
                TTFTXTOprBrID.Attributes.Add("Class", "finddisabled")
                TTFTXTSIID.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnShowNonKeyFlds calls this alongside the other parent-frame toggles. Its Try block holds no
    ''' statements, so the Enabled argument has no effect on any control.
    ''' </summary>
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Applies the same disable-plus-class pattern as FnEnableSubKeyCtls to the five debit and
    ''' credit operation, account and branch fields. FnShowNonKeyFlds passes the same flag here as
    ''' to FnEnableCtls, so these fields are enabled and disabled together with the main non-key
    ''' fields.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTDr_OprtnID.Disabled = Not Enabled 'Enabled=False for ENTER-QUERY mode & Enabled=True for ENTER-INSERT mode.
            TTFTXTDr_AcctID.Disabled = Not Enabled
            TTFTXTCr_OprtnID.Disabled = Not Enabled
            TTFTXTCr_BrID.Disabled = Not Enabled
            TTFTXTCr_AcctID.Disabled = Not Enabled
            TTFTXTDr_OprtnID.Attributes.Remove("Class")
            TTFTXTDr_AcctID.Attributes.Remove("Class")
            TTFTXTCr_OprtnID.Attributes.Remove("Class")
            TTFTXTCr_BrID.Attributes.Remove("Class")
            TTFTXTCr_AcctID.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTDr_OprtnID.Attributes.Add("Class", "find")
                TTFTXTDr_AcctID.Attributes.Add("Class", "find")
                TTFTXTCr_OprtnID.Attributes.Add("Class", "find")
                TTFTXTCr_BrID.Attributes.Add("Class", "find")
                TTFTXTCr_AcctID.Attributes.Add("Class", "find")
            Else
                TTFTXTDr_OprtnID.Attributes.Add("Class", "finddisabled")
                TTFTXTDr_AcctID.Attributes.Add("Class", "finddisabled")
                TTFTXTCr_OprtnID.Attributes.Add("Class", "finddisabled")
                TTFTXTCr_BrID.Attributes.Add("Class", "finddisabled")
                TTFTXTCr_AcctID.Attributes.Add("Class", "finddisabled")
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Does something only when SetXml is True: it copies the CtlName column of row 0 in TableName
    ''' into the hidden field Hdnxml. When SetXml is False it returns without touching anything. A
    ''' table with no rows makes Rows(0) throw, and a DBNull cell makes CStr throw an
    ''' InvalidCastException.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0).Item(CtlName))
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets dsFlds so that each of the five tables has a row 0 holding blank values. Only row 0
    ''' is overwritten; any further rows already in a table are left as they are.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            ' Row 0 must exist before the With block below writes to it, otherwise Rows(0) would
            ' throw. This guard adds an empty row when the table has none, and the same guard is
            ' repeated for each table.
            If dsFlds.Tables("SI_tTskSIHdr").Rows.Count <= 0 Then
                Dim drow As DataRow
                drow = dsFlds.Tables("SI_tTskSIHdr").NewRow()
                dsFlds.Tables("SI_tTskSIHdr").Rows.Add(drow)
            End If
            With dsFlds.Tables("SI_tTskSIHdr").Rows(0)
                .Item("DOprBrID") = ""
                .Item("OprBrID") = ""
                .Item("DSIID") = ""
                .Item("SIID") = ""
                .Item("CyID") = ""
                .Item("SIDescr") = ""
                .Item("DDr_OprtnID") = ""
                .Item("Dr_OprtnID") = ""
                .Item("DDr_AcctID") = ""
                .Item("Dr_AcctID") = ""
                .Item("InActive") = ""
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drowCtrl As DataRow
                drowCtrl = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drowCtrl)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OpBrid") = ""
                .Item("FreqDet") = ""
                .Item("BusnDt") = ""
                .Item("CRDTDET_GrdXml") = ""
                .Item("CRDTDET_TotXml") = ""
                .Item("CRDTDET_DelRows") = ""
                ' The record count gets the number 0, while the other TBLCONTROL columns get empty
                ' strings. Cr_Amt and MaxTimes in the detail table are treated the same way.
                .Item("CRDTDET_GridRecCnt") = 0
                .Item("Frequency") = ""
            End With

            If dsFlds.Tables("SI_tTskSIDetl").Rows.Count <= 0 Then
                Dim drowdet As DataRow
                drowdet = dsFlds.Tables("SI_tTskSIDetl").NewRow()
                dsFlds.Tables("SI_tTskSIDetl").Rows.Add(drowdet)
            End If
            With dsFlds.Tables("SI_tTskSIDetl").Rows(0)
                .Item("DCr_BrID") = ""
                .Item("Cr_BrID") = ""
                .Item("DCr_OprtnID") = ""
                .Item("Cr_OprtnID") = ""
                .Item("DCr_AcctID") = ""
                .Item("Cr_AcctID") = ""
                .Item("Cr_Amt") = 0
                .Item("SeqNo") = ""
                .Item("StartDt") = ""
                .Item("EndDt") = ""
                .Item("LstExecDt") = ""
                .Item("NxtExecDt") = ""
                .Item("Freeze") = ""
                .Item("FreezeUpto") = ""
                .Item("CarryForward") = ""
                .Item("MaxTimes") = 0
                .Item("ResetFailure") = ""

            End With



            ' TBLCONTROLDEF holds the page's control-definition values (key, URL, toolbar and
            ' disable flags), and these are blanked like the data tables.
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim drowCtrlDef As DataRow
                drowCtrlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowCtrlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' Only a row is ensured for TBLOMTASK here. Clearing its values is left to
            ' ProcClearOMTaskDS, which receives the whole dataset, so the row has to exist before
            ' that call.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drowOMTask As DataRow
                drowOMTask = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drowOMTask)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the page between key entry and detail entry. When ShwNonKeyflds is True, non-key
    ''' and sub-detail controls are enabled and key controls disabled; when it is False the reverse
    ''' holds. On a child page every parent-frame group is disabled whatever the flag is, so only
    ''' this page's own controls follow the mode.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            ' The page's own controls are toggled before focus is set, so focus lands on a control
            ' whose enabled state is already final.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' Pass IsSetFocus False to change modes without moving the cursor. Otherwise key mode
            ' focuses the first key control and detail mode focuses the first control.
            If IsSetFocus = True Then
                If ShwNonKeyflds = False Then
                    FnFocusToFirstKCtl()
                Else
                    FnFocusToFirstCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Both branches test TXTOprBrID, so child and standalone pages focus the same control. If that
    ''' control is disabled, no focus call is made.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If (TXTOprBrID.Enabled = True) Then
                    SetFocus("TXTOprBrID")
                End If
            Else
                If (TXTOprBrID.Enabled = True) Then
                    SetFocus("TXTOprBrID")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Execute Values - Setting @Allow Override to TRUE or FALSE "

    ''' <summary>
    ''' Copies the controls into dsFlds, stamps evDateTime and sends the serialised dataset to
    ''' FnSetToDB with the current override flag. The reply must have at least two elements. Element
    ''' 1 is merged back into dsFlds, and element 0 becomes the return value.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()
            ' The stamp is the date formatted with Global_asax.DateFormat, two spaces, and then
            ' the TimeSpan text of the time of day. An example of that time part is
            ' "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strOMreply() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The merge has to come before FnExecuteTask, because that method reads evTaskName
            ' from dsFlds. Calling it first would act on the previous task list.
            objXmlMsg.FuncGetXMLString(strOMreply(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strOMreply(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Function For PRINT Functionality "

    ''' <summary>
    ''' Follows the same sequence as FnExecuteValues, including the same FnSetToDB call. Nothing in
    ''' this method tells a print apart from an execute except which method the caller chooses.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strOMreply() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOMreply(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strOMreply(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Function for Event 'Change' of UIEvents"

    ''' <summary>
    ''' Does the same round trip as FnExecuteValues, but routes the dataset through FnCallFrmUIEvent
    ''' together with the name of the control and the event that fired. Any task names in the reply
    ''' are then run through FnExecuteTask.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strOMreply() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOMreply(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strOMreply(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Function for Page Init "

    ''' <summary>
    ''' Unlike the other round trips, this one does not call FnAssignToDataset first. dsFlds is
    ''' therefore sent as it stands, without values copied from the page controls.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strOMreply() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOMreply(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strOMreply(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

#Region " Functions used to call OM's Execute Server tasks which send XML messages to Server to execute particular order "

    ''' <summary>
    ''' Splits a pipe-separated task list. When FnName is given, it builds one client call per task;
    ''' for example, "A|B" with "FnExecuteTasks" yields "FnExecuteTasks('A');FnExecuteTasks('B');".
    ''' When FnName is empty, it calls FnExeCuteServerTasks for each task and returns Nothing. An
    ''' empty Value still splits into one empty task.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim Tasks() As String
        Dim StrFnCall As String
        Dim i As Integer, mTasks As Integer
        Try

            Tasks = Split(Value, "|")
            mTasks = Tasks.Length - 1
            For i = 0 To mTasks
                If FnName <> "" Then
                    ' StrFnCall starts as Nothing, which VB string concatenation treats as an
                    ' empty string, so the first append needs no initialisation.
                    StrFnCall &= FnName & "('" & Tasks(i) & "');"
                Else
                    FnExeCuteServerTasks(Tasks(i))
                End If
            Next
            Return StrFnCall
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Keeps evTaskName in ViewState as ScrTaskName, so it survives postbacks. When it is
    ''' non-empty, a startup script is registered that calls FnExecuteTasks for each task, then the
    ''' server-side pass runs, and then AsgnEntColintoStorage is called.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim StrToRegister As String
            ' In VB, a missing ViewState entry compares equal to "", so an absent task name skips
            ' all the work, just as an empty one does.
            If ViewState("ScrTaskName") <> "" Then
                StrToRegister = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Two different script keys are used because a second registration under an
                ' existing key is ignored. Calls from the page-init path (IsFromPB) and from later
                ' events can then each add their script in the same request.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", StrToRegister)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrToRegister)
                End If
                ' This is the server-side pass over the same task list. It runs after the client
                ' script has been registered, and AsgnEntColintoStorage follows it.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Function To Get XML To Get Caption From XML Message "

    ''' <summary>
    ''' Returns a fixed XML block in which each Table element pairs a page control name with its
    ''' display caption. PGCaption gives the page title. The text is a constant and does not depend
    ''' on dsFlds or the page mode.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>" & _
                      "  <Table>" & _
                          "    <PageCtlName>BusnDt</PageCtlName>" & _
                          "    <PageCtlCaption>BusnDt</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>CarryForward</PageCtlName>" & _
                          "    <PageCtlCaption>Carry Forward</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>Cr_AcctID</PageCtlName>" & _
                          "    <PageCtlCaption>Account ID</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>Cr_Amt</PageCtlName>" & _
                          "    <PageCtlCaption>Amount</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>Cr_BrID</PageCtlName>" & _
                          "    <PageCtlCaption>Branch ID</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>Cr_OprtnID</PageCtlName>" & _
                          "    <PageCtlCaption>Operation ID</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>CRDTDET</PageCtlName>" & _
                          "    <PageCtlCaption>CREDITDETAILS</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>CreditDetails</PageCtlName>" & _
                          "    <PageCtlCaption>CreditDetails</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>CyID</PageCtlName>" & _
                          "    <PageCtlCaption>Currency ID</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>DebitDetails</PageCtlName>" & _
                          "    <PageCtlCaption>DebitDetails</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>Dr_AcctID</PageCtlName>" & _
                          "    <PageCtlCaption>Account ID</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>Dr_OprtnID</PageCtlName>" & _
                          "    <PageCtlCaption>Operation ID</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>EndDt</PageCtlName>" & _
                          "    <PageCtlCaption>End Date</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>FailureProcess</PageCtlName>" & _
                          "    <PageCtlCaption>FailureProcess</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>Freeze</PageCtlName>" & _
                          "    <PageCtlCaption>Freeze</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>FreezeUpto</PageCtlName>" & _
                          "    <PageCtlCaption>Freeze Upto</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>FreqDet</PageCtlName>" & _
                          "    <PageCtlCaption>FreqDet</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>Frequency</PageCtlName>" & _
                          "    <PageCtlCaption>Frequency</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>InActive</PageCtlName>" & _
                          "    <PageCtlCaption>InActive</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>LstExecDt</PageCtlName>" & _
                          "    <PageCtlCaption>Last Execution Date</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>MaxTimes</PageCtlName>" & _
                          "    <PageCtlCaption>Maximum No.Of.Times</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>NxtExecDt</PageCtlName>" & _
                          "    <PageCtlCaption>Next Execution Date</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>OpBrid</PageCtlName>" & _
                          "    <PageCtlCaption>OpBrid</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>OprBrID</PageCtlName>" & _
                          "    <PageCtlCaption>Branch ID</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>PGCaption</PageCtlName>" & _
                          "    <PageCtlCaption>Standing Instruction Settings</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>ResetFailure</PageCtlName>" & _
                          "    <PageCtlCaption>Reset Failure</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>SeqNo</PageCtlName>" & _
                          "    <PageCtlCaption>Sequence No</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>SIDescr</PageCtlName>" & _
                          "    <PageCtlCaption>Description</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>SIID</PageCtlName>" & _
                          "    <PageCtlCaption>Standing Instruction ID</PageCtlCaption>" & _
                      "  </Table>" & _
                      "  <Table>" & _
                          "    <PageCtlName>StartDt</PageCtlName>" & _
                          "    <PageCtlCaption>Start Date</PageCtlCaption>" & _
                      "  </Table>" & _
                  "</DETAIL>"
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Function for Executing Server related task from DOT NET SECTION"
    ''' <summary>
    ''' Receives each task name from the server-side pass in FnSplitTaskGrp. It has no statements,
    ''' so that pass produces no effect on the server.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function
#End Region


End Class
