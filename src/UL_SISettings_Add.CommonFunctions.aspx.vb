Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Xml
Imports WELNONOFRW.FRW
Imports OM_STINSTRN
Imports System.Web.HttpServerUtility
Imports System.Reflection
Imports System.Diagnostics

Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page
#Region "Variables Declaration"
    ''Maintains the seperator value for this page
#End Region
#Region "Initial Script Sessions And Scrit type"
    ''' <summary>
    ''' Builds HdnPageQryStrVal as "MID|SCR|MPT|ACR". Each part comes from the query string when it
    ''' is present. Otherwise it comes from the hidden field's previous value, so the four values
    ''' survive postbacks that carry no query string.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            'Initializing the Page Query String Value
            Dim StrFrmName As String
            ' The old value is captured first because the next step overwrites HdnPageQryStrVal,
            ' and the fallback branches still need to read the earlier parts from it.
            StrFrmName = HdnPageQryStrVal.Value
            'Checking the Query String Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrFrmName, PageHdnValEnum.MId) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrFrmName, PageHdnValEnum.ScrId) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrFrmName, PageHdnValEnum.MenuPath) & "|"
            End If
            ' The access-rights part is last, so no "|" follows it. Example: MID=10, SCR=SI,
            ' MPT=P, ACR=AE gives "10|SI|P|AE".
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrFrmName, PageHdnValEnum.AccRights)
            End If
            ' HdnStrTag is changed only when the rebuilt value has a non-empty access-rights part.
            ' Otherwise it keeps whatever it held before.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights)
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "RETURNS BOOLEAN VALUE FOR CHECKBOX"
    ''' <summary>
    ''' Ctrl is late-bound, so any control with a Checked property works. Checked maps to "Y" and
    ''' unchecked to "N", the string form that the dataset columns store.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to Set Boolean Value"
    ''' <summary>
    ''' Only the exact string "Y" checks the box. Anything else unchecks it, including "y", "" and
    ''' the Boolean False passed by FnClearCtls, which converts to "False".
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "function to check database null value and replace it"
    ''' <summary>
    ''' Turns DBNull into "" for "String" and into 0 for the listed numeric type names. The type
    ''' name is trimmed and matched without regard to case. Non-null values pass through unchanged
    ''' to the clean-up below.
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' Line breaks are stripped and the result trimmed, so the value comes back as a
            ' single-line string. Example: " A" & vbCrLf & "B " gives "AB", and DBNull with
            ' "Double" gives "0".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Procedure to verify child page or not"
    ''' <summary>
    ''' A missing CHILD parameter means a top-level page. "YES" and "NO" must match exactly. Any
    ''' other value leaves IsChildPage as it already was.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ' Stored in ViewState so that later postbacks, which may lack the query string, can
            ' still tell a child page.
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " It will return the Action string "
    ''' <summary>
    ''' Session keys are prefixed with the screen ID taken from HdnPageQryStrVal, so
    ''' FnInitScrSessions must have run first. Both keys must be present before anything changes.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim strFrmName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            Dim StrPrntTlBarAXN As String
            Dim KeyWords As String
            If Not Session(strFrmName & "PrntTlBarAXN") Is Nothing Then
                StrPrntTlBarAXN = Session(strFrmName & "PrntTlBarAXN")
                If Not Session(strFrmName & "CALLED") Is Nothing Then
                    KeyWords = Session(strFrmName & "CALLED")
                    ' The parent toolbar action becomes the operation tag before the key fields
                    ' are loaded. ProcRetKeyFldValFrmSes then applies its own action from the
                    ' CALLED string.
                    FnChangeColValues("evOprtnTag", StrPrntTlBarAXN)
                    ProcRetKeyFldValFrmSes(KeyWords)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function to process the Task Group Properties of Form"
    ''' <summary>
    ''' Turns each TBLOMTASK row into one client-side FnTaskGroupsProp call, one per line. Rows with
    ''' an empty CTLID are skipped.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim RowCtr As Integer
            Dim TempStr As String
            For RowCtr = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim dr As DataRow
                Dim StrCtlID As String = ""
                Dim StrEnable As String
                Dim StrVisible As String
                Dim StrReadOnly As String
                Dim StrRowHide As String
                Dim StrClearCtl As String
                Dim StrFocusCtrl As String
                dr = dsFlds.Tables("TBLOMTASK").Rows(RowCtr)
                StrCtlID = Trim(FnChkDBNull(dr.Item("CTLID"), "String"))
                ' The flag columns are lower-cased, but CTLID and FOCUSTOCTRL keep their case,
                ' since they name controls.
                StrEnable = LCase(Trim(FnChkDBNull(dr.Item("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(dr.Item("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(dr.Item("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(dr.Item("ROWHIDE"), "String")))
                StrClearCtl = LCase(Trim(FnChkDBNull(dr.Item("CLEARCTL"), "String")))
                StrFocusCtrl = Trim(FnChkDBNull(dr.Item("FOCUSTOCTRL"), "String"))
                If Not StrCtlID = "" Then
                    ' Example: CTLID "TXTSIID", ENABLE "N", VISIBLE "Y" and the rest empty
                    ' produces FnTaskGroupsProp('TXTSIID','n','y','','','').
                    TempStr = TempStr & "FnTaskGroupsProp('" & StrCtlID & "','" _
                    & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" _
                    & StrRowHide & "','" & StrClearCtl & "')" & vbCrLf
                    ' When several rows name a focus target, the last non-empty one wins.
                    If Not StrFocusCtrl = "" Then
                        ViewState("FocusToCtrl") = StrFocusCtrl
                    End If
                End If
                dr = Nothing
            Next
            ' TempStr starts as Nothing. If no row qualifies, Nothing is returned, and callers
            ' comparing it with "" treat it as empty.
            Return TempStr
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function to get the OM call"
    ''' <summary>
    ''' Called at the end of FnRetriveFromDs. The generated script is kept in ViewState and
    ''' registered. When "OMTask" is already registered, the second argument True is passed to
    ''' ProcRegStartOMTask.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrTask As String
            StrTask = FnOMTaskGroupsProp(dsFlds)
            If StrTask <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrTask
                    ProcRegStartOMTask(StrTask)
                Else
                    ViewState("OMTaskGroup") = StrTask
                    ProcRegStartOMTask(StrTask, True)
                End If
                ' FocusToCtrl is only ever set, never cleared, so a target saved on an earlier
                ' postback still applies here.
                If ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CStr(ViewState("FocusToCtrl")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function to Assign Captions"
    ''' <summary>
    ''' Looks for the DETAIL/Table element whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption with ResValue. The XML document is changed in place.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim XmlNds As XmlNodeList
            Dim XmlNde As XmlNode
            Dim BlnAssgn As Boolean = False
            ' In VB, "" = Nothing is True, so an empty ResValue is skipped just like Nothing.
            If Not ResValue = Nothing Then
                Dim Strprop As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                XmlNde = xmlDoc.SelectSingleNode(Strprop)
                If Not IsNothing(XmlNde) Then
                    XmlNds = XmlNde.ParentNode.SelectNodes("PageCtlCaption")
                    If XmlNds.Count > 0 Then
                        XmlNds.Item(0).InnerText() = ResValue
                        BlnAssgn = True
                    End If
                End If
            End If
            ' The new caption is returned only if a node was actually updated. Otherwise the
            ' caller's original caption comes back unchanged.
            If BlnAssgn = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function to assign the Session values returned from OM "
    ''' <summary>
    ''' evOMSessionValue holds "Name|Value" pairs separated by commas. Example: "A|1,B|2" sets
    ''' Session("A") = "1" and Session("B") = "2". Empty entries, such as one left by a trailing
    ''' comma, are skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim IntCtr As Integer
            Dim IntCnt As Integer
            Dim StrSessVals() As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                StrSessVals = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                IntCnt = StrSessVals.Length - 1
                For IntCtr = 0 To IntCnt
                    If StrSessVals(IntCtr) <> "" Then
                        Dim StrSessVal(2) As String
                        StrSessVal = FnSplit(StrSessVals(IntCtr), "|")
                        ' Pairs with an empty name are ignored.
                        If StrSessVal(0) <> "" Then
                            Session(StrSessVal(0)) = StrSessVal(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function to split the string "
    ''' <summary>
    ''' A thin wrapper over the VB Split function. Callers use it for both the "," and "|"
    ''' separators.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim StrArr() As String = Split(Value, Splitter)
            Return StrArr
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function for control specific tasks "
    ''' <summary>
    ''' Only "CBOCyID" has a task, which reloads the currency list with the "CurrID" purpose. Any
    ''' other ID does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOCyID"
                    FnFillcombo(CBOCyID, "CurrID")
            End Select
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function to maintain the record modify status "
    ''' <summary>
    ''' HdnDynTlBrChange holds "mode#..." and its first segment is compared with the current toolbar
    ''' mode in ToolTxt.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrDynTlBar() As String
            Dim StrDynTlBarTmp() As String
            ' Normal path: a pending change whose mode differs from the current one is moved into
            ' ViewState and cleared from the hidden field. Example: hidden "M#..." while ToolTxt
            ' is "Z" is moved.
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrDynTlBar = Split(HdnDynTlBrChange.Value, "#")
                    If StrDynTlBar(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' Error path: a change held in ViewState is put back only when its mode equals the
                ' current mode again, and the ViewState copy is then emptied.
                If ViewState("DynTlBar") <> "" Then
                    StrDynTlBarTmp = Split(ViewState("DynTlBar"), "#")
                    If StrDynTlBarTmp(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function to fill the combo "
    ''' <summary>
    ''' Rebuilds a dropdown from the list returned for strPurpose. The request carries the whole
    ''' serialized form state, so the form values at the moment of the call go with it.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim dsCombo As DataSet
            Dim RowCtr As Integer
            Dim RowCnt As Integer
            Dim StrSelText As String = "<Select>"
            Dim StrSelValue As String = ""
            ' The time stamp is refreshed before serialization, so the request carries the current
            ' date and time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            dsCombo = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The previous selection is remembered before the items are cleared, so it can be
            ' chosen again after the reload.
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrSelText = ctrlName.SelectedItem.Text
                StrSelValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ' A "<Select>" item with an empty value always comes first.
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsCombo.Tables.Count > 0 Then
                With dsCombo.Tables(0)
                    If .Rows.Count > 0 Then
                        RowCnt = .Rows.Count - 1
                        For RowCtr = 0 To RowCnt
                            ' With two or more columns, column 0 is the text and column 1 the
                            ' value. A single column serves as both.
                            If .Columns.Count > 1 Then
                                ctrlName.Items.Add(New ListItem(.Rows(RowCtr)(0), .Rows(RowCtr)(1)))
                            Else
                                ctrlName.Items.Add(New ListItem(.Rows(RowCtr)(0), .Rows(RowCtr)(0)))
                            End If
                        Next
                    End If
                End With
            End If
            ' The earlier selection is found again by value. With no earlier selection the value
            ' is "", which matches the leading "<Select>" item.
            ctrlName.Items.FindByValue(FnChkDBNull(StrSelValue, "String")).Selected = True
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Function to change the attributes to elements "
    ''' <summary>
    ''' Rewrites the XML held in the string so that every column of its first table is written as a
    ''' child element, not as an attribute. Blank or whitespace input gives "".
    ''' </summary>
    Private Function FnChangeAttribute(ByVal HdnCtlName As String) As String
        Try
            Dim dsAttr As DataSet
            Dim dcCol As DataColumn
            If Trim(HdnCtlName) <> "" Then
                dsAttr = New DataSet
                dsAttr = objTdll.FnXMLToDS(HdnCtlName, "")
                For Each dcCol In dsAttr.Tables(0).Columns
                    dcCol.ColumnMapping = MappingType.Element
                Next
                ' GetXml serializes the entire dataset, not just the table whose columns were
                ' remapped.
                HdnCtlName = dsAttr.Tables(0).DataSet.GetXml()
            Else
                HdnCtlName = ""
            End If
            Return HdnCtlName
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to assign the Value to key Fileds "
    ''' <summary>
    ''' KeyWords is split on StrSeperator. Index 2 is the action code, 3 is the branch and 4 is the
    ''' SI ID. The loop starts at 3, so only the fields actually present are assigned.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim arrField() As String
            Dim indfld As Integer
            Dim lastFieldIndex As Integer
            Dim lastIndex As Integer
            arrField = Split(KeyWords, StrSeperator)
            lastIndex = arrField.Length - 1
            For lastFieldIndex = 3 To lastIndex
                Select Case lastFieldIndex
                    Case 3
                        TXTOprBrID.Text = arrField(3)
                    Case 4
                        TXTSIID.Text = arrField(4)
                End Select
            Next
            ' Example: parts "x", "y", "M", "BR1", "SI9" give TXTOprBrID "BR1", TXTSIID "SI9" and
            ' toolbar mode "M".
            If arrField.Length > 1 Then
                Select Case arrField(2)
                    ' "C" is kept in ToolTxt, but the toolbar is driven as "M".
                    Case "C"
                        ToolTxt.Value = arrField(2)
                        FnToolbarActions("M", True)
                    ' An empty action code becomes mode "Z".
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = arrField(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With a single part, ToolTxt becomes "Z" and no toolbar action runs.
                ToolTxt.Value = "Z"
            End If

        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to Assign the Session Variable for the PArent Page  "
    ''' <summary>
    ''' Passes the first letter of the operation tag to child pages through
    ''' Session("ParentPgAction"). ViewState OprtnTagTemp wins over evOprtnTag when it is set. "G"
    ''' maps to "N". Example: "GET" gives "N" and "MOD" gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If Me.ViewState("OprtnTagTemp") <> Nothing Then
                If Left(Me.ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(Me.ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Return Session var value to child page "
    ''' <summary>
    ''' A child page takes the parent's action, except view screens (StrScrType "V"), which stay
    ''' "V". The mode goes into evOprtnTag, and the controls are copied into the dataset.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Procedure to SAVE Values from OtherKyeDetails"
    ''' <summary>
    ''' The controls are copied into dsFlds first, so the serialized request holds the current
    ''' values. Element 1 of the reply is XML that is parsed back into ColnEntVar and dsFlds.
    ''' Element 0 is returned, and FnExecuteTask runs afterwards.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset() 'Assigning the values to dataset from columns collection
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim StrFinalValue() As String
            StrFinalValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFinalValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrFinalValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Assigning Values To Sub-Module Level Variables "
    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnFetchFrmDB. The reply replaces the values in
    ''' dsFlds, and a later FnRetriveFromDs call shows them in the controls.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset() 'Assigning the values to dataset from columns collection
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim StrFinalValue() As String
            StrFinalValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFinalValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrFinalValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The body matches FnRetValues line for line, so what comes back depends only on the values
    ''' already in ColnEntVar and the controls.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset() 'Assigning the values to dataset from columns collection
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim StrFinalValue() As String
            StrFinalValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFinalValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrFinalValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Assigning Values To History Level Page Fields "
    ''' <summary>
    ''' Same fetch sequence as FnRetValues. The result depends on the column values and controls set
    ''' beforehand.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset() 'Assigning the values to dataset from columns collection
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim StrFinalValue() As String
            StrFinalValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFinalValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrFinalValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Assigning Values To Draft Level Page Fields "
    ''' <summary>
    ''' Same fetch sequence again. Only the state prepared by the caller changes what is returned.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset() 'Assigning the values to dataset from columns collection
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim StrFinalValue() As String
            StrFinalValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFinalValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrFinalValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " DELETE Values "
    ''' <summary>
    ''' Same sequence through FnDeleteFrmDB. The reply XML is still parsed back into dsFlds, and
    ''' element 0 is returned.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset() 'Assigning the values to dataset from columns collection
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim StrFinalValue() As String
            StrFinalValue = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFinalValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrFinalValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
