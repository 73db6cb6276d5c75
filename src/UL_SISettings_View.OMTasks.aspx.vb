Imports System
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Data
Imports System.Web.UI.WebControls
Imports TTDateWeb.clsTTDate
Imports WELNONO.TTRegion

Partial Public Class UL_SISettings_View
    Inherits System.Web.UI.Page

#Region "Global Variables declaration"

#End Region

#Region " Public/Protected Functions "

#Region "Get or Set Controls in View Page"
    ''' <summary>
    ''' Acts only when SetXml is True: it copies column CtlName of the first row of table TableName
    ''' in dsFlds into the hidden Hdnxml field. With SetXml False nothing is read or written.
    ''' CtlName is used as a column name, so it must match a column of that table.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean) 'Get or Set Datas Fron Grid and TextBox Control in Xml Format

        Try
            ' Rows(0) throws when the table has no rows, and CStr throws on a DBNull value. Both
            ' are rethrown to the caller.
            If SetXml = True Then Me.Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0)(CtlName))
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Puts dsFlds into a blank state. For each of the five tables it makes sure a row 0 exists,
    ''' then clears named columns of that row. Rows after row 0 are left as they are. A column name
    ''' missing from a table makes Item throw.
    ''' </summary>
    Public Function FnClearDataset()
        Dim DtRow As DataRow
        Dim DtRow2 As DataRow
        Dim DtRow3 As DataRow
        Dim DtRow4 As DataRow
        Dim DtRows As DataRow

        Try
            ' Adding a row to an empty table is what lets the Rows(0) access below succeed.
            If dsFlds.Tables("SI_tTskSIHdr").Rows.Count <= 0 Then
                DtRow = dsFlds.Tables("SI_tTskSIHdr").NewRow
                dsFlds.Tables("SI_tTskSIHdr").Rows.Add(DtRow)
            End If
            ' Each key field is cleared together with its D-prefixed pair, such as DOprBrID and
            ' OprBrID, so neither keeps a stale value.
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
                DtRow2 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DtRow2)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OpBrid") = ""
                .Item("FreqDet") = ""
                .Item("BusnDt") = ""
                .Item("CRDTDET_GrdXml") = ""
                .Item("CRDTDET_TotXml") = ""
                .Item("CRDTDET_DelRows") = ""
                ' The grid record count is the one value reset to 0 rather than to an empty
                ' string.
                .Item("CRDTDET_GridRecCnt") = 0
                .Item("Frequency") = ""
            End With
            If dsFlds.Tables("SI_tTskSIDetl").Rows.Count <= 0 Then
                DtRow3 = dsFlds.Tables("SI_tTskSIDetl").NewRow
                dsFlds.Tables("SI_tTskSIDetl").Rows.Add(DtRow3)
            End If
            With dsFlds.Tables("SI_tTskSIDetl").Rows(0)
                .Item("DCr_BrID") = ""
                .Item("Cr_BrID") = ""
                .Item("DCr_OprtnID") = ""
                .Item("Cr_OprtnID") = ""
                .Item("DCr_AcctID") = ""
                .Item("Cr_AcctID") = ""
                .Item("Cr_Amt") = ""
                .Item("SeqNo") = ""
                .Item("StartDt") = ""
                .Item("EndDt") = ""
                .Item("LstExecDt") = ""
                .Item("NxtExecDt") = ""
                .Item("Freeze") = ""
                .Item("FreezeUpto") = ""
                .Item("CarryForward") = ""
                .Item("MaxTimes") = ""
                .Item("ResetFailure") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DtRow4 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DtRow4)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' TBLOMTASK only gets its row here. Its columns are cleared by ProcClearOMTaskDS,
            ' which works on the same dsFlds.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DtRows = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(DtRows)
            End If
            Call ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Switches the page between key entry and non-key entry. True enables the non-key and sub
    ''' controls and disables the key ones; False does the reverse. On a child page the parent
    ''' frame's controls are all disabled whatever the argument is. Focus then moves to the first
    ''' non-key or first key control, unless IsSetFocus is False.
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
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Focus moves to the branch ID box only while it is enabled. So after key controls have been
    ''' disabled, the call leaves focus where it was.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If Me.TXTOprBrID.Enabled = True Then SetFocus("TXTOprBrID")
            Else
                If Me.TXTOprBrID.Enabled = True Then SetFocus("TXTOprBrID")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the page to the server in a fixed order. FnAssignToDataset copies the page into
    ''' dsFlds, evDateTime is stamped, and FuncSetXMLString serialises dsFlds for FnSetToDB. The XML
    ''' in retVal(1) is loaded back into dsFlds, and retVal(0) is returned. FnExecuteTask must come
    ''' last because it reads evTaskName from the reloaded dataset.
    ''' </summary>
    Public Function FnExecuteValues()
        Dim retVal() As String

        Try
            Call FnAssignToDataset()
            ' The stamp is the formatted date, two spaces and TimeSpan text. For example, 2:03:27
            ' pm gives the date followed by "  14:03:27" and any fractional seconds.
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            retVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(retVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = retVal(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Takes the same steps as FnExecuteValues, including the FnSetToDB call, and returns retVal(0)
    ''' in the same way.
    ''' </summary>
    Public Function FnPrintValues()
        Dim retVal() As String

        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            retVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(retVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = retVal(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Follows the same round trip, but sends the data to FnCallFrmUIEvent together with the
    ''' control name and event name. The server can then respond to one UI event, and any tasks it
    ''' names are run afterwards.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String

        Dim retVal() As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            retVal = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(retVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = retVal(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Skips FnAssignToDataset, so FnInitPage receives dsFlds as it stands, for instance just after
    ''' FnClearDataset, rather than what the page controls hold.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Dim retVal() As String

        Try
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            retVal = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(retVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = retVal(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits a "|"-separated task list. With FnName set it builds one JavaScript call per task, so
    ''' "A|B" with "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With FnName
    ''' empty it passes each task to FnExeCuteServerTasks, and the result stays Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim i As Integer
        Dim strArry() As String
        Dim ItmCnt As Integer

        Try
            strArry = Split(Value, "|")
            ItmCnt = strArry.Length - 1
            For i = 0 To ItmCnt
                If FnName <> "" Then
                    ' The result starts as Nothing, which the & operator treats as an empty
                    ' string, so the first call is appended without a leading gap.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & strArry(i) & "');"
                Else
                    Call FnExeCuteServerTasks(strArry(i))
                End If
            Next
            Return FnSplitTaskGrp
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads evTaskName after the server reply has been loaded and keeps it in ViewState. An empty
    ''' name skips everything. Otherwise it registers the client calls, runs the same tasks through
    ''' FnSplitTaskGrp with an empty name, then calls AsgnEntColintoStorage.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim ScriptName As String
        Try

            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                ScriptName = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Separate script keys let a postback's default tasks and a later task list both
                ' be registered in one request. A second registration under the same key is
                ' ignored.
                If IsFromPB = False Then
                    Me.RegisterStartupScript("ExecuteTask", ScriptName)
                Else
                    Me.RegisterStartupScript("DefaultExecuteTask", ScriptName)
                End If
                Call FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                Call AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns fixed XML with a DETAIL root and one Table element per control, pairing PageCtlName
    ''' with its default caption, sorted by name. The captions match the default texts in
    ''' ProcAsgnValToCaptn; for example, SIID gives Standing Instruction ID. It also lists names
    ''' that have no label there, such as BusnDt, FreqDet, OpBrid and CRDTDET.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try

            Dim strScreenCpation As String
            strScreenCpation = "<DETAIL>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>BusnDt</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CarryForward</PageCtlName>    <PageCtlCaption>CarryForward</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Cr_AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Cr_Amt</PageCtlName>    <PageCtlCaption>Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Cr_BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Cr_OprtnID</PageCtlName>    <PageCtlCaption>Operation ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CRDTDET</PageCtlName>    <PageCtlCaption>CREDITDETAILS</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CreditDetails</PageCtlName>    <PageCtlCaption>CreditDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DebitDetails</PageCtlName>    <PageCtlCaption>DebitDetails</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Dr_AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Dr_OprtnID</PageCtlName>    <PageCtlCaption>Operation ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>EndDt</PageCtlName>    <PageCtlCaption>End Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FailureProcess</PageCtlName>    <PageCtlCaption>FailureProcess</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Freeze</PageCtlName>    <PageCtlCaption>Freeze</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FreezeUpto</PageCtlName>    <PageCtlCaption>Freeze Upto</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FreqDet</PageCtlName>    <PageCtlCaption>FreqDet</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Frequency</PageCtlName>    <PageCtlCaption>Frequency</PageCtlCaption>  </Table>  <Table>    <PageCtlName>InActive</PageCtlName>    <PageCtlCaption>InActive</PageCtlCaption>  </Table>  <Table>    <PageCtlName>LstExecDt</PageCtlName>    <PageCtlCaption>LstExecDt</PageCtlCaption>  </Table>  <Table>    <PageCtlName>MaxTimes</PageCtlName>    <PageCtlCaption>MaxTimes</PageCtlCaption>  </Table>  <Table>    <PageCtlName>NxtExecDt</PageCtlName>    <PageCtlCaption>NxtExecDt</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OpBrid</PageCtlName>    <PageCtlCaption>OpBrid</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Standing Instruction Settings</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ResetFailure</PageCtlName>    <PageCtlCaption>ResetFailure</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SeqNo</PageCtlName>    <PageCtlCaption>Sequence No</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SIDescr</PageCtlName>    <PageCtlCaption>Description</PageCtlCaption>  </Table>  <Table>    <PageCtlName>SIID</PageCtlName>    <PageCtlCaption>Standing Instruction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>StartDt</PageCtlName>    <PageCtlCaption>Start Date</PageCtlCaption>  </Table></DETAIL>"
            FnXMLforCaption = strScreenCpation

        Catch
            Throw
        End Try
    End Function

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function
#End Region

#End Region

End Class
