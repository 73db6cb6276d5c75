' Runs the page's toolbar actions (cancel, clear, add, edit and view), writes startup scripts for
' focus, the toolbar, OM tasks and report windows, builds the child menu XML, and assigns control
' captions. The ViewState flags ClrKeyFlds and ClrNonKeyFlds are shared state: cancel, add, edit
' and view set them, and ProcClearAction reads them to decide which fields to empty. Add, edit and
' view also prefix HdnDynTlBrChange with the current ToolTxt value. Main page open must succeed in
' FnRetValues before storage is assigned and the view page is opened. Every procedure rethrows its
' exceptions unchanged.
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

#Region "Procedure used for cancel action"
    ''' <summary>
    ''' Resets the screen after a cancel by emptying the status bar, the matching dataset columns,
    ''' the controls, the dataset and the key controls, then calls FnShowNonKeyFlds(False, True).
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            ' Clear the status bar fields
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            ' Clear the Value XML Column in Dataset
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            ' Set the visibility of XML Control to false
            Xml2.Visible = False
            ' Both flags are set to True so that a later ProcClearAction empties key and non-key
            ' fields alike.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ' ReInitialize ViewState("FocusToCtrl") as Nothiing
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id followed by "PrntTlBarAXN", so each screen has its
            ' own entry, and only this screen's entry is cleared here.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure used for Clear Action"
    ''' <summary>
    ''' Each block runs only when its ViewState flag is True, and cancel, add, edit and view set
    ''' those flags. After add, for example, only the non-key block runs, so the key fields survive.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            'Clearing the values of Key Fields
            If ViewState("ClrKeyFlds") = True Then
                ' Clear the hidden fields 
                FnClearKeyCtls()
                ' Clear the Parent Screen ctl.
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' If a "focus" startup script is already registered, such as the one from
                ' SetFocus, it is kept and no new focus target is chosen.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If
            'Clearing the values of Non Key Fields

            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                ' Clear the Parent Screen ctls.
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstCtl()
                End If
            End If

            ' The dataset is cleared whatever the two flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure used for Edit Function"

    Private Sub ProcEditAction()
        Try

            ' Only a result of "-1" lets the edit continue. Any other result shows the message
            ' page for the trimmed toolbar action and leaves the screen unchanged.
            Select Case FnRetValues()
                Case "-1"
                Case Else
                    'Condition to call msg page
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
            End Select
            FnRetriveFromDs()
            ' The "D|Y:" marker is added only for modified records. With ToolTxt "E" and
            ' HdnDynTlBrChange "abc", a modified record gives "E#D|Y:abc" and any other record
            ' gives "E#abc".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            ' Both flags are set to False, so a clear after an edit keeps the loaded key and
            ' non-key values.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' When the hidden disable flag is "Y", the record loads but every control and
            ' sub-control stays disabled. The buttons were enabled just above.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If

        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure used for Add Function"

    ''' <summary>
    ''' Follows the same FnRetValues gate as edit, but empties the non-key controls before
    ''' FnRetriveFromDs. It sets ClrNonKeyFlds to True so a later clear empties the entered values
    ''' but keeps the keys.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Select Case FnRetValues()
                Case "-1"
                Case Else
                    'Condition to call msg page
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
            End Select
            If (IsChildPage = False) Then
                'Clear the Parent Screen ctls.
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure used for After Main Page Open"

    ''' <summary>
    ''' The screen only moves on to the view state when FnRetValues returns "-1". On any other
    ''' result, DoLdCMenu is set to "N" and the procedure stops after the message page.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrDefPB As String
            Dim strlang As String
            Dim ScrType, ScrID As String
            Dim RetVal As Object
            ScrType = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            ScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            strlang = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MenuPath)
            StrDefPB = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights)

            RetVal = FnRetValues()
            Select Case RetVal
                Case "-1"
                Case Else
                    'Condition to call msg page
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    '            ''Condition to set the ControlState as field values
                    ViewState("DoLdCMenu") = "N"
                    Exit Sub
            End Select
            ' Storage and session fields are assigned before ProcViewPgOpenAction, which then
            ' reads the record through FnRetriveFromDs.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            ProcViewPgOpenAction()

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure View Page"
    ''' <summary>
    ''' Puts the screen into read-only view mode. All input controls and sub-controls are disabled,
    ''' buttons stay enabled, and focus goes to txtGetIt.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ' ToolTxt is set to "V" first, so the prefix written into HdnDynTlBrChange below
            ' becomes "V#".
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            'Control focus are now handled through Server side
            SetFocus("txtGetIt")

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure ChangeToPreTBAction Page"

    ''' <summary>
    ''' Takes the screen type from ViewState("ScrType") when it is set. Otherwise it uses "Y" if the
    ''' page has a child page and "N" if not. The value is stored in HdnScrType and passed to
    ''' objTB.Build and objTB.fnChangeTBBtn in one startup script.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strScript As String
            Dim Scrtype As String
            If ViewState("ScrType") <> Nothing Then
                Scrtype = CStr(ViewState("ScrType"))
            Else
                If (blnHasChildPage = True) Then
                    Scrtype = "Y"
                Else
                    Scrtype = "N"
                End If
            End If
            HdnScrType.Value = Trim(Scrtype)
            strScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(Scrtype) & "');" & "objTB.fnChangeTBBtn('" & Trim(Scrtype) & "');" & "</SCRIPT>"
            ' A startup script key is emitted only once per request, so a second call in the same
            ' postback adds nothing.
            RegisterStartupScript("ChangeToPreTBAction", strScript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure Set Control to Focus"
#Region "Documentation"
    'Purpose        :   To setting up focus on the control
#End Region

    ''' <summary>
    ''' Registers a script that focuses the element with the given id only when that element is not
    ''' disabled. Because the key is always "focus", the first call in a request decides the focus
    ''' and later calls are ignored.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String
            strScript = "<SCRIPT language='javascript'>" & "if (document.getElementById('" & ctrl & "').disabled == false){" & "document.getElementById('" & ctrl & "').focus()" & "};" & "</SCRIPT>"
            RegisterStartupScript("focus", strScript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure for registering OM Task"
    ' To register the code for the OM Task in this page
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strScript As String

            ' The task group text is placed inside the script tags exactly as given. IsFromPB
            ' chooses the key, so one "OMTask" script and one "DefaultOMTask" script can both be
            ' emitted in the same request.
            strScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strScript)
            Else
                RegisterStartupScript("DefaultOMTask", strScript)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure for clearing the OM task Dataset"
    ''' <summary>
    ''' Blanks seven columns in every row of TBLOMTASK but keeps the rows themselves, so the table
    ''' shape is reused. An empty table skips the loop. A missing table fails on .Rows, and that
    ''' exception is rethrown.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(i)
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
            Next
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure to assign the caption values"
#Region "To assign the page control captions"
    ' <Comments>    
    ' To assign the caption values in the page
    ' </Comments>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Try

            Dim strXPath, strRecLableName As String
            Dim Nodes As XmlNodeList
            Dim Node As XmlNode
            Dim RecCount As Integer

            ' Each row name is the resource key: the first hidden value, "_" and the control name.
            strRecLableName = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            ' Bind the lable names
            For RecCount = 0 To DView.Count - 1
                ' Mid is 1-based, so skipping the prefix length plus 2 drops both the prefix and
                ' its separator. With prefix "M01" and Name "M01_SIID", Mid starts at 5 and gives
                ' "SIID", which builds the XPath DETAIL/Table[PageCtlName='SIID']/PageCtlName.
                strXPath = "DETAIL/Table" & "[" & "PageCtlName=" & "'" & Mid(DView(RecCount).Item("Name"), strRecLableName.Length + 2) & "'" & "]" & "/" & "PageCtlName"
                Node = xmlDoc.SelectSingleNode(strXPath)
                ' Rows with no matching control node are skipped. When a match is found, only the
                ' first PageCtlCaption sibling gets the row's Value.
                If Not IsNothing(Node) Then
                    Nodes = Node.ParentNode.SelectNodes("PageCtlCaption")
                    If Nodes.Count > 0 Then
                        Nodes.Item(0).InnerText = DView(RecCount).Item("Value")
                    End If
                End If

            Next
        Catch
            Throw
        End Try
    End Sub
#End Region

#End Region

#Region "Child Menus"

    ''' <summary>
    ''' Builds the child menu as nested XML and shows it in Xml2. The MID query string value wins
    ''' over the hidden page value. The first table becomes "menus" and each later table is nested
    ''' inside the table before it.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim dsMenu As New DataSet
            Dim ntblCount, cntMenu As Integer
            Dim strMID As String
            Dim strData As String
            Dim xmlDocData As New XmlDocument
            Dim DRel As DataRelation

            If (Request.QueryString("MID") <> "") Then
                strMID = Request.QueryString("MID")
            Else
                strMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            End If

            ' The first argument joins the user id, the screen id, today's date in
            ' Global_asax.DateFormat, two spaces and the current time of day.
            dsMenu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strMID, Session("evJobRole"))
            dsMenu.DataSetName = "menubars"

            'Added for Exit case : Check whether the there is only one row and 'exit' is displayed in the columns
            If dsMenu.Tables.Count > 0 Then
                dsMenu.Tables(0).TableName = "menus"
                ' A first column named "Exit" hides the menu and stops before any XML is built.
                If dsMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If dsMenu.Tables.Count > 1 Then
                'Blank dataset
                If dsMenu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsMenu.Tables(1).TableName = "items"
                ' Links column 0 of "menus" to column 0 of the first item table with constraints.
                ' Nested makes GetXml write each item inside its parent menu row.
                DRel = New DataRelation("items", dsMenu.Tables(0).Columns(0), dsMenu.Tables(1).Columns(0), True)
                dsMenu.Relations.Add(DRel)
                DRel.Nested = True
            End If

            ' Renames table 1 again, now to "items1". Each table is then linked through its column
            ' 1 to column 0 of the next table. With three tables, items1 column 1 links to items2
            ' column 0, and items2 gets no link.
            For ntblCount = 1 To dsMenu.Tables.Count - 1
                dsMenu.Tables(ntblCount).TableName = "items" + CStr(ntblCount)
                If (ntblCount + 1) <= (dsMenu.Tables.Count - 1) Then
                    DRel = New DataRelation("items" + CStr(ntblCount), dsMenu.Tables(ntblCount).Columns(1), dsMenu.Tables(ntblCount + 1).Columns(0), True)
                    dsMenu.Relations.Add(DRel)
                    DRel.Nested = True
                End If
            Next

            strData = dsMenu.GetXml

            If dsMenu.Tables.Count > 1 Then
                For ntblCount = 1 To dsMenu.Tables.Count - 1
                    ' Renames every numbered element tag back to "items" so all levels share one
                    ' tag, for example <items2> to <items>. The closing ">" is part of the search
                    ' text, so "<items1>" does not match "<items10>".
                    strData = Replace(Replace(strData, "<items" & CStr(ntblCount) & ">", "<items>"), "</items" & CStr(ntblCount) & ">", "</items>")
                Next
            End If

            ' With no tables, Xml2 keeps its current document and visibility.
            If dsMenu.Tables.Count > 0 Then
                xmlDocData.LoadXml(strData)
                Xml2.Document = xmlDocData
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Opens the report path in a popup window named "OpenReport". Reusing that name means later
    ''' reports load into the same window.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so the path survives inside the JavaScript string literal,
            ' for example C:\r\a.pdf becomes C:\\r\\a.pdf.
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim strScript As String
            strScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"

            RegisterStartupScript("OpenReport", strScript)
        Catch
            Throw
        End Try
    End Sub

#Region "Procedure used for assigning Values to Caption"
    ''' <summary>
    ''' Sets each label's text by passing FnAsgnCaptn the caption XML, an English default, the
    ''' control name and the resource read with key "&lt;MId&gt;_&lt;control name&gt;" and type
    ''' "CAPTION".
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try

            ' To retrieve the page title
            Dim StrScrID As String
            StrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            ' StrScrID holds the MId hidden value, the same prefix ProcAsgnCaptn strips from
            ' resource names.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Standing Instruction Settings", "PGCaption", objTdll.FNReadResource(StrScrID & "_PGCaption", strlang, "CAPTION"))

            ' To retrieve the Available control captions
            LTXTOprBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "OprBrID", objTdll.FNReadResource(StrScrID & "_OprBrID", strlang, "CAPTION"))


            LTXTSIID.Text = FnAsgnCaptn(xmlDoc, "Standing Instruction ID", "SIID", objTdll.FNReadResource(StrScrID & "_SIID", strlang, "CAPTION"))


            LMULSIDescr.Text = FnAsgnCaptn(xmlDoc, "Description", "SIDescr", objTdll.FNReadResource(StrScrID & "_SIDescr", strlang, "CAPTION"))

            LCHKInActive.Text = FnAsgnCaptn(xmlDoc, "InActive", "InActive", objTdll.FNReadResource(StrScrID & "_InActive", strlang, "CAPTION"))

            LTXTDr_OprtnID.Text = FnAsgnCaptn(xmlDoc, "Operation ID", "Dr_OprtnID", objTdll.FNReadResource(StrScrID & "_Dr_OprtnID", strlang, "CAPTION"))

            LTXTDr_AcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "Dr_AcctID", objTdll.FNReadResource(StrScrID & "_Dr_AcctID", strlang, "CAPTION"))

            LTXTCr_OprtnID.Text = FnAsgnCaptn(xmlDoc, "Operation ID", "Cr_OprtnID", objTdll.FNReadResource(StrScrID & "_Cr_OprtnID", strlang, "CAPTION"))

            LTXTCr_BrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "Cr_BrID", objTdll.FNReadResource(StrScrID & "_Cr_BrID", strlang, "CAPTION"))

            LTXTCr_AcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "Cr_AcctID", objTdll.FNReadResource(StrScrID & "_Cr_AcctID", strlang, "CAPTION"))

            LTTNCr_Amt.Text = FnAsgnCaptn(xmlDoc, "Amount", "Cr_Amt", objTdll.FNReadResource(StrScrID & "_Cr_Amt", strlang, "CAPTION"))

            LTXTSeqNo.Text = FnAsgnCaptn(xmlDoc, "Sequence No", "SeqNo", objTdll.FNReadResource(StrScrID & "_SeqNo", strlang, "CAPTION"))

            LCHKCarryForward.Text = FnAsgnCaptn(xmlDoc, "Carry Forward", "CarryForward", objTdll.FNReadResource(StrScrID & "_CarryForward", strlang, "CAPTION"))

            LTTNMaxTimes.Text = FnAsgnCaptn(xmlDoc, "Maximum No.Of.Times", "MaxTimes", objTdll.FNReadResource(StrScrID & "_MaxTimes", strlang, "CAPTION"))

            LCHKFreeze.Text = FnAsgnCaptn(xmlDoc, "Freeze", "Freeze", objTdll.FNReadResource(StrScrID & "_Freeze", strlang, "CAPTION"))

            LTTDFreezeUpto_TEXT.Text = FnAsgnCaptn(xmlDoc, "Freeze Upto", "FreezeUpto", objTdll.FNReadResource(StrScrID & "_FreezeUpto", strlang, "CAPTION"))

            LCHKResetFailure.Text = FnAsgnCaptn(xmlDoc, "Reset Failure", "ResetFailure", objTdll.FNReadResource(StrScrID & "_ResetFailure", strlang, "CAPTION"))

            LTTDStartDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Start Date", "StartDt", objTdll.FNReadResource(StrScrID & "_StartDt", strlang, "CAPTION"))

            LTTDEndDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "End Date", "EndDt", objTdll.FNReadResource(StrScrID & "_EndDt", strlang, "CAPTION"))

            LLBLLstExecDt.Text = FnAsgnCaptn(xmlDoc, "Last Execution Date", "LstExecDt", objTdll.FNReadResource(StrScrID & "_LstExecDt", strlang, "CAPTION"))

            LLBLNxtExecDt.Text = FnAsgnCaptn(xmlDoc, "Next Execution Date", "NxtExecDt", objTdll.FNReadResource(StrScrID & "_NxtExecDt", strlang, "CAPTION"))

            LBTNFrequency.Text = FnAsgnCaptn(xmlDoc, "Frequency", "Frequency", objTdll.FNReadResource(StrScrID & "_Frequency", strlang, "CAPTION"))

            LCBOCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "CyID", objTdll.FNReadResource(StrScrID & "_CyID", strlang, "CAPTION"))

            ' The GN_ group labels look up their resources without the "GN_" part, for example
            ' "_DebitDetails".
            LTXTGN_DebitDetails.Text = FnAsgnCaptn(xmlDoc, "DebitDetails", "DebitDetails", objTdll.FNReadResource(StrScrID & "_DebitDetails", strlang, "CAPTION"))

            LTXTGN_CreditDetails.Text = FnAsgnCaptn(xmlDoc, "CreditDetails", "CreditDetails", objTdll.FNReadResource(StrScrID & "_CreditDetails", strlang, "CAPTION"))

            LTXTGN_FailureProcess.Text = FnAsgnCaptn(xmlDoc, "FailureProcess", "FailureProcess", objTdll.FNReadResource(StrScrID & "_FailureProcess", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub
#End Region

End Class
