#Region "Imports"

Imports System
Imports System.Xml
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports System.Web.UI.ScriptManager
Imports WELNONOFRW.FRW.TTXMLSchema

#End Region
Partial Public Class UL_SISettings_View
    Inherits System.Web.UI.Page

#Region "Variable Declaration"

#End Region

    Private Function FnInitScrSessions()
        Try
            'Set the Parent Page Hidden Field Value from QueryString
            Dim StrHdnVal As String
            ' The old value is read before the field is rebuilt, because every fallback below must
            ' read the value as it was when the request arrived.
            StrHdnVal = HdnPageQryStrVal.Value
            ' A missing query parameter compares equal to "" here, so an absent MID and an empty
            ' MID both fall back to the stored value.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else

                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrHdnVal, PageHdnValEnum.MId) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else

                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrHdnVal, PageHdnValEnum.ScrId) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else

                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrHdnVal, PageHdnValEnum.MenuPath) & "|"
            End If
            ' ACR is the last of the four pipe-separated parts (MID|SCR|MPT|ACR), so no trailing
            ' pipe is added after it.
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrHdnVal, PageHdnValEnum.AccRights)
            End If

            ' HdnStrTag is changed only when the fourth part is non-empty; otherwise it keeps the
            ' value it already had.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights) <> "" Then HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.AccRights)
        
        Catch
            Throw
        End Try
    End Function

    ''******************************************************************************
    '''' Class	 : FnRtnBlnValue(Ctrl as object)
    '''' 
    '''' Parameters	 : Ctrl    - Control
    '''' Return Value: Returns String
    '''' Function	 : This Function returns 'Y' or 'N' 
    ''''******************************************************************************

    Private Function FnRtnBlnValue(ByVal Ctrl) As String


        Try
            ' Ctrl is late-bound, so it needs a Checked member. Any value other than True gives
            ' "N".
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try

    End Function

    ''******************************************************************************
    '''' Class	 : FnSetBlnValue(ByRef Ctrl, ByVal CtrlValue as String)
    '''' 
    '''' Parameters	 : Ctrl- Control
    ''''			: CtrlValue - String value ['Y' or 'N']
    '''' Function	 :Sets the control value
    ''''******************************************************************************

    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Any value other than "Y", including "" and "N", unchecks the control.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try

    End Function

    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    ' DBNull becomes "" for strings and 0 for the numeric types. The result is
                    ' always a trimmed string with every CR and LF removed, so "ab" CR LF "cd "
                    ' becomes "abcd".
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' Line breaks are removed so that values can sit inside the single-line script built
            ' in FnOMTaskGroupsProp.
            strValue = Replace(strValue, Chr(13) + Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            FnChkDBNull = Trim(strValue)
        Catch
            Throw
        End Try


    End Function
    '''' Parameters	 : NIL
    '''' Return Value: NIL
    '''' Function	 : This Function Verifies whether the page called from query string is a Child page.This function is called from !st time page loading.

    Private Function FnVerifyChildPage()
        Try
            'Verify the Query String 'CHILD' to check whether child page 
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    '''' Function	 : This Function does the following
    '''' 1. Check for Value assigned to Action in Session Variable 
    '''' 2. Assign the Action Value to the Toolbar Action String
    '''' 3. Retrieve the keyword from the Calledkeyword in Session and assign it to the key fields
    Private Function FnGetItAction()
        Try
            Dim PageID As String
            PageID = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId)
            ' Session keys are prefixed with the SCR part of the hidden value. Both the parent
            ' action and the called keywords must be present, or nothing is applied.
            If Not (Session(PageID & "PrntTlBarAXN") Is Nothing) Then
                If Not (Session(PageID & "CALLED") Is Nothing) Then
                    ' The tag is set before the keywords are read, so the toolbar mode chosen
                    ' inside ProcRetKeyFldValFrmSes is applied last.
                    FnChangeColValues("evOprtnTag", Session(PageID & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(PageID & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    '''' The OM Tasks associated with the page can be enabled/disabled here
    '''' Parameters	           : dsFlds - Dataset which holds the control values
    '''' Return Value          : Type String
    '''' Function	           : This Function builds the script that sets Enable/Disable, Visible/Invisible
    ''''                         and ReadOnly properties of the controls depending on the tags associated with the controls
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String

        Try
            Dim intDsRowCtr As Integer
            Dim strRtnAuth As String
            Dim strOMTaskPrp As String
            Dim strCtlID As String
            Dim strEnable As String
            Dim strReadOnly As String
            Dim strVisible As String
            Dim strRowHide As String
            Dim strClearCtl As String
            Dim StrFocusToCtrl As String
            Dim DrFlds As DataRow
            'Logic to build the script from the table rows
            For intDsRowCtr = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1 Step 1
                DrFlds = dsFlds.Tables("TBLOMTASK").Rows(intDsRowCtr)
                strCtlID = ""
                strCtlID = Trim(FnChkDBNull(DrFlds.Item("CTLID"), "String"))
                ' The flag values are lower-cased, while CTLID and FOCUSTOCTRL keep their case.
                ' For example, CTLID TXTSIID with ENABLE "N" and the other flags empty yields
                ' FnTaskGroupsProp('TXTSIID','n','','','','').
                strEnable = LCase(Trim(FnChkDBNull(DrFlds.Item("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(DrFlds.Item("VISIBLE"), "String")))
                strReadOnly = LCase(Trim(FnChkDBNull(DrFlds.Item("READONLY"), "String")))
                strRowHide = LCase(Trim(FnChkDBNull(DrFlds.Item("ROWHIDE"), "String")))
                strClearCtl = LCase(Trim(FnChkDBNull(DrFlds.Item("CLEARCTL"), "String")))
                StrFocusToCtrl = Trim(FnChkDBNull(DrFlds.Item("FOCUSTOCTRL"), "String"))
                ' Rows with a blank CTLID are skipped, including their FOCUSTOCTRL. When several
                ' rows give a focus control, the last one wins.
                If strCtlID <> "" Then
                    strOMTaskPrp = strOMTaskPrp & "FnTaskGroupsProp('" & strCtlID & "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strRowHide & "','" & strClearCtl & "')" & vbCrLf
                    If StrFocusToCtrl <> "" Then
                        Me.ViewState("FocusToCtrl") = StrFocusToCtrl
                    End If
                End If
                DrFlds = Nothing
            Next
            Return strOMTaskPrp
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMTask As String
            strOMTask = FnOMTaskGroupsProp(dsFlds)
            If strOMTask <> "" Then
                If Not (IsStartupScriptRegistered("OMTask")) Then
                    ' The script is kept in ViewState in both branches. The second argument tells
                    ' ProcRegStartOMTask whether the "OMTask" key is already registered.
                    Me.ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, False)
                Else
                    Me.ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, True)
                End If
                ' FocusToCtrl can survive in ViewState from an earlier request, and focus is set
                ' only when a non-empty script was built.
                If Me.ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CStr(Me.ViewState("FocusToCtrl")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function


    ''******************************************************************************
    '''' Class	 : FnAsgnCaptn
    '''' 
    '''' Parameters	 : strCaptn - Current Captions
    ''''                            : StrName -  Control Name
    ''''                            : ResValue - Caption from ResourceManger
    '''' Return Value: Type String
    '''' Function	 :This Function used for Assigning Captions of the controls and XML
    ''''******************************************************************************

    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim FndFlg As Boolean = False
            Dim ENtityNode As XmlNodeList
            Dim ENtityNodes As XmlNode
            ' A ResValue of Nothing or "" leaves both the XML and the caption unchanged.
            If (ResValue <> Nothing) Then  'Assigning ResourceManager Value' 
                Dim StrQry As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                ENtityNodes = xmlDoc.SelectSingleNode(StrQry)
                If Not (IsNothing(ENtityNodes)) Then
                    ENtityNode = ENtityNodes.ParentNode.SelectNodes("PageCtlCaption")
                    If ENtityNode.Count > 0 Then
                        ' xmlDoc is changed in place: only the first PageCtlCaption under the
                        ' matching row is updated. ResValue is returned only when that update
                        ' happened.
                        ENtityNode.Item(0).InnerText = ResValue
                        FndFlg = True
                    End If
                End If
            End If
            If (FndFlg) Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim StrArr() As String
                ' The expected format is key|value pairs separated by commas. For example,
                ' "A|1,B|2" sets Session("A")="1" and Session("B")="2". An entry with no pipe has
                ' no second part and throws, and text after a second pipe is ignored.
                StrArr = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim j As Integer
                For j = 0 To StrArr.Length - 1
                    If StrArr(j) <> "" Then
                        Dim StrArr1() As String
                        ReDim StrArr1(2)
                        StrArr1 = FnSplit(StrArr(j), "|")
                        If StrArr1(0) <> "" Then
                            Session(StrArr1(0)) = StrArr1(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Dim strarr() As String
            strarr = Split(Value, Splitter)
            Return strarr
        Catch
            Throw
        End Try

    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Dim StrCtlId As String
            StrCtlId = CtlID
            Select Case StrCtlId
            End Select
        Catch
            Throw
        End Try
    End Function

    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If Not (IsFrmErrMsg) Then  'This code is to be executed when it is called from Enable Dynamic Toolbar'
                If HdnDynTlBrChange.Value <> "" Then
                    Dim strarry() As String
                    strarry = Split(HdnDynTlBrChange.Value, "#")
                    ' The part before the first # is compared with the current mode. A pending
                    ' change for a different mode is parked in ViewState and cleared from the
                    ' field.
                    If strarry(0) <> ToolTxt.Value Then 'This Code is to check whether the control moving current page to another
                        Me.ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        'and revert back to the current page'
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else  'This is to be called after Error Message button OK event is raised'
                If Me.ViewState("DynTlBar") <> "" Then
                    Dim strarry() As String
                    strarry = Split(Me.ViewState("DynTlBar"), "#")
                    ' The parked change is restored only when it belongs to the current mode, and
                    ' it is then cleared so that it is applied once.
                    If strarry(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = Me.ViewState("DynTlBar")
                        Me.ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnChangeAttribute(ByVal HdnCtlName As String) As String
        Try
            If Trim(HdnCtlName) <> "" Then
                Dim oDSTmp As New DataSet
                ' Only the first table is re-mapped. Setting every column to Element makes GetXml
                ' write the former attributes as child elements.
                oDSTmp = objTdll.FnXMLToDS(HdnCtlName, "")
                Dim Dc As DataColumn
                For Each Dc In oDSTmp.Tables(0).Columns
                    Dc.ColumnMapping = MappingType.Element
                Next
                HdnCtlName = oDSTmp.Tables(0).DataSet.GetXml
            Else
                ' Blank or whitespace-only input returns "".
                HdnCtlName = ""
            End If
            Return HdnCtlName
        Catch
            Throw
        End Try
    End Function

#Region "Common Code"

    ''******************************************************************************
    '''' Class	 : ProcRetKeyFldValFrmSes
    '''' 
    '''' Parameters	 : KeyWords 
    '''' Return Value: NIL
    '''' Function	 : Set Specific Fields from the In Coming Key Words and also to Set Toolbar to Modification mode 'M'
    ''''******************************************************************************
    'Procedure to set KeyWords
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            'Loading Values From Keywords'
            Dim StrArr() As String
            ' Parts 0 and 1 are not read here. Part 2 is the mode, and parts 3 and 4 fill the key
            ' fields. For example, parts x,y,C,001,42 put "001" in TXTOprBrID and "42" in TXTSIID,
            ' leave ToolTxt as "C" and open the toolbar in mode "M".
            StrArr = Split(KeyWords, StrSeperator)
            Dim i As Integer
            ' The loop stops at the array length, so a keyword string with fewer parts leaves the
            ' missing key fields unchanged.
            For i = 3 To StrArr.Length - 1
                Select Case i
                    Case 3
                        TXTOprBrID.Text = StrArr(3)
                    Case 4
                        TXTSIID.Text = StrArr(4)
                End Select
            Next
            'Call FnToolBarMode function to Set toolbar to Modify mode

            If StrArr.Length > 2 Then
                Select Case StrArr(2)
                    ' "C" is kept in ToolTxt while the toolbar itself is driven as "M".
                    Case "C"
                        ToolTxt.Value = StrArr(2)
                        Call FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        Call FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrArr(2)
                        Call FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts, ToolTxt becomes "Z" but FnToolbarActions is not
                ' called.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''******************************************************************************
    '''' Class	 : FnAsgnSessionVar
    '''' 
    '''' Parameters	 : Nil
    '''' Return Value: Nil
    '''' Function	 : Assign Session Variables
    ''''******************************************************************************
    Public Function FnAsgnSessionVar()
        Try
            If Me.ViewState("OprtnTagTemp") <> Nothing Then
                ' OprtnTagTemp in ViewState takes precedence over evOprtnTag. Only the first
                ' character is used, and "G" is passed on as "N".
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

    ''******************************************************************************
    '''' Class	 : FnRetSessionVar
    '''' 
    '''' Parameters	 : Nil
    '''' Return Value: Void
    '''' Function	 : Get the Session Variables
    ''''******************************************************************************
    Public Function FnRetSessionVar()
        Try
            ' Screen type V always forces view mode, whatever the parent action was. The result is
            ' written back to evOprtnTag and the dataset so that both agree.
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            Call FnAssignToDataset()
            Return Nothing
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Common Methods"

    ''******************************************************************************
    '''' Class	 : FnSaveValues
    '''' 
    '''' Parameters	 : NIL
    '''' Return Value:   Type String    0-Error/Unauthorised Operation
    '''' 1-Success
    '''' Function	 : This Function calls the business object for adding values' 
    ''''******************************************************************************

    Public Function FnSaveValues()

        Try
            ' The dataset is refreshed from the controls before it is serialised; otherwise stale
            ' values would be sent.
            Call FnAssignToDataset()


            'Modified for ADD operation
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & Space(2) & Date.Now.TimeOfDay.ToString, False)

            Dim ReturnValue() As String
            ' ReturnValue(0) holds the status and ReturnValue(1) the response XML. The response is
            ' loaded back into ColnEntVar and dsFlds before FnExecuteTask runs.
            ReturnValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = ReturnValue(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function


    ''******************************************************************************
    '''' Class	 : FnRetValues
    '''' 
    '''' Parameters	 : NIL
    '''' Return Value:   Type String    0-Error/Unauthorised Operation
    '''' 1-Success
    '''' Function	 : This Function calls the business object for retrieving values 
    ''''******************************************************************************

    Public Function FnRetValues() As String
        Try
            Call FnAssignToDataset()


            'Call to Retrieve values 
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & Space(2) & Date.Now.TimeOfDay.ToString, False)
            Dim ReturnValue() As String
            ' The retrieve, unauthorised, history and draft calls are identical. The request
            ' differs only by the column values already held when they run.
            ReturnValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = ReturnValue(0)
            Call FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    ''******************************************************************************
    '''' Class	 : FnGetUnauthorised
    '''' 
    '''' Parameters	 : NIL
    '''' Return Value:   Type String    0-Error/Unauthorised Operation
    '''' 1-Success
    '''' Function	 : This Function calls the business object for getting unauthorised values 
    ''''******************************************************************************

    Public Function FnGetUnauthorised() As String
        Try
            Call FnAssignToDataset()


            'Call to Retrieve unauthorised values 
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & Space(2) & Date.Now.TimeOfDay.ToString, False)
            Dim ReturnValue() As String
            ReturnValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = ReturnValue(0)
            Call FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    ''******************************************************************************
    '''' Class	 : FnGetHistoryValues
    '''' 
    '''' Parameters	 : NIL
    '''' Return Value:   Type String    0-Error/Unauthorised Operation
    '''' 1-Success
    '''' Function	 : This Function calls the business object for getting historical values 
    ''''******************************************************************************

    Public Function FnGetHistoryValues() As String
        Try
            Call FnAssignToDataset()


            'Modified for history values
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & Space(2) & Date.Now.TimeOfDay.ToString, False)
            Dim ReturnValue() As String
            ReturnValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = ReturnValue(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''******************************************************************************
    '''' Class	 : FnGetDraftValues
    '''' 
    '''' Parameters	 : NIL
    '''' Return Value:   Type String    0-Error/Unauthorised Operation
    '''' 1-Success
    '''' Function	 : This Function calls the business object for getting draft values 
    ''''******************************************************************************

    Public Function FnGetDraftValues() As String
        Try
            Call FnAssignToDataset()


            'Modified for draft values
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & Space(2) & Date.Now.TimeOfDay.ToString, False)
            Dim ReturnValue() As String
            ReturnValue = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = ReturnValue(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''******************************************************************************
    '''' Class	 : FnDeleteValues
    '''' 
    '''' Parameters	 : NIL
    '''' Return Value:   Type String    0-Error/Unauthorised Operation
    '''' 1-Success
    '''' Function	 : This Function calls the business object for deleting values' 
    ''''******************************************************************************

    Public Function FnDeleteValues() As String
        Try
            Call FnAssignToDataset()


            'Modified for Delete operation
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & Space(2) & Date.Now.TimeOfDay.ToString, False)
            Dim ReturnValue() As String
            ReturnValue = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = ReturnValue(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
