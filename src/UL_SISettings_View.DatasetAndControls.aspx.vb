' Mirrors the page's form fields in the shared dataset dsFlds, so that page state can be kept as
' data and put back into the controls later. FnInitDataset builds five named tables with one row
' each. FnAssignToDataset copies control values into row 0 of those tables, and FnRetriveFromDs
' copies them back, so both methods must use the same table and column names. Both look tables up
' by name, so dsFlds must already contain these tables (normally through FnInitDataset) before
' either is called. The other methods blank, enable or disable groups of controls and set focus,
' and none of them touches dsFlds.
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Services
Imports System.Collections.Generic
Imports TSBusLayer
Imports System.Web
Imports TTUTils

Partial Public Class UL_SISettings_View
    Inherits System.Web.UI.Page

#Region "Page Specific Functions "
    '//Function To Initialize the global dataset that is used for having the pages field definitions
    Function FnInitDataset()
        Try
            Dim drTable As DataRow
            ' A new DataSet replaces whatever dsFlds held, so any values from an earlier call are
            ' discarded.
            dsFlds = New DataSet()

            dsFlds.DataSetName = "DETAIL"


            dsFlds.Tables.Add("SI_tTskSIHdr")
            ' The row is added before any columns exist. Each column added afterwards extends that
            ' row with a DBNull cell, so every table starts with exactly one row whose cells are
            ' all DBNull.
            drTable = dsFlds.Tables("SI_tTskSIHdr").NewRow
            dsFlds.Tables("SI_tTskSIHdr").Rows.Add(drTable)

            Dim dcCol As DataColumnCollection
            dcCol = dsFlds.Tables("SI_tTskSIHdr").Columns
            With dcCol
                ' Most header fields come in pairs, a D-prefixed column next to a plain one, each
                ' filled from the control with the matching prefix. InActive is a String column
                ' because checkbox state is stored through FnRtnBlnValue.
                .Add("DOprBrID", Type.GetType("System.String"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("DSIID", Type.GetType("System.String"))
                .Add("SIID", Type.GetType("System.String"))
                .Add("CyID", Type.GetType("System.String"))
                .Add("SIDescr", Type.GetType("System.String"))
                .Add("DDr_OprtnID", Type.GetType("System.String"))
                .Add("Dr_OprtnID", Type.GetType("System.String"))
                .Add("DDr_AcctID", Type.GetType("System.String"))
                .Add("Dr_AcctID", Type.GetType("System.String"))
                .Add("InActive", Type.GetType("System.String"))
            End With


            ' TBLCONTROL holds hidden-field values plus the GRDCRDTDET grid state: grid XML,
            ' totals XML, deleted rows and record count.
            dsFlds.Tables.Add("TBLCONTROL")
            drTable = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drTable)
            dcCol = dsFlds.Tables("TBLCONTROL").Columns
            With dcCol
                .Add("OpBrid", Type.GetType("System.String"))
                .Add("FreqDet", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("CRDTDET_GrdXml", Type.GetType("System.String"))
                .Add("CRDTDET_TotXml", Type.GetType("System.String"))
                .Add("CRDTDET_DelRows", Type.GetType("System.String"))
                ' This is the only non-string column, and FnRetriveFromDs reads it back with the
                ' "Int32" type name to match.
                .Add("CRDTDET_GridRecCnt", Type.GetType("System.Int32"))
                .Add("Frequency", Type.GetType("System.String"))
            End With




            ' These are the credit-side and scheduling fields. As in the header, the
            ' checkbox-backed columns (Freeze, CarryForward, ResetFailure) are strings.
            dsFlds.Tables.Add("SI_tTskSIDetl")
            drTable = dsFlds.Tables("SI_tTskSIDetl").NewRow
            dsFlds.Tables("SI_tTskSIDetl").Rows.Add(drTable)

            dcCol = dsFlds.Tables("SI_tTskSIDetl").Columns
            With dcCol
                .Add("DCr_BrID", Type.GetType("System.String"))
                .Add("Cr_BrID", Type.GetType("System.String"))
                .Add("DCr_OprtnID", Type.GetType("System.String"))
                .Add("Cr_OprtnID", Type.GetType("System.String"))
                .Add("DCr_AcctID", Type.GetType("System.String"))
                .Add("Cr_AcctID", Type.GetType("System.String"))
                .Add("Cr_Amt", Type.GetType("System.String"))
                .Add("SeqNo", Type.GetType("System.String"))
                .Add("StartDt", Type.GetType("System.String"))
                .Add("EndDt", Type.GetType("System.String"))
                .Add("LstExecDt", Type.GetType("System.String"))
                .Add("NxtExecDt", Type.GetType("System.String"))
                .Add("Freeze", Type.GetType("System.String"))
                .Add("FreezeUpto", Type.GetType("System.String"))
                .Add("CarryForward", Type.GetType("System.String"))
                .Add("MaxTimes", Type.GetType("System.String"))
                .Add("ResetFailure", Type.GetType("System.String"))
            End With
            ' TBLCONTROLDEF carries four hidden-field values, copied to and from HDN_HDU_PK_ID,
            ' HDN_URL, HdnDynTlBrChange and HDNDisableAll.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drTable = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTable)
            dcCol = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dcCol
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))


            End With
            ' TBLOMTASK is only given columns and a row here. Neither copy method writes its cells
            ' directly; the whole dataset is handed to ProcClearOMTaskDS or FnGetOMTaskGroup
            ' instead.
            dsFlds.Tables.Add("TBLOMTASK")
            drTable = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drTable)
            dcCol = dsFlds.Tables("TBLOMTASK").Columns

            With dcCol
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            ' A bare Throw rethrows the original exception with its stack trace intact, so callers
            ' see where the failure really happened.
            Throw
        End Try
    End Function
    '//Dataset Assign
    Function FnAssignToDataset()
        Try
            ' Copies the current control values into row 0 of each table, overwriting what the row
            ' held before.
            Dim drHeader As DataRow
            Dim drTaskDetl As DataRow
            Dim drOMHdr As DataRow
            Dim drControlDef As DataRow
            Dim drOMTask As DataRow
            ' With zero rows, Rows(0) would throw, so a blank row is added first. Tables built by
            ' FnInitDataset already have one row, so this only matters when rows were removed or
            ' dsFlds was built some other way.
            If dsFlds.Tables("SI_tTskSIHdr").Rows.Count <= 0 Then
                drHeader = dsFlds.Tables("SI_tTskSIHdr").NewRow
                dsFlds.Tables("SI_tTskSIHdr").Rows.Add(drHeader)
            End If
            With dsFlds.Tables("SI_tTskSIHdr").Rows(0)
                .Item("DOprBrID") = DTXTOprBrID.Text
                .Item("OprBrID") = TXTOprBrID.Text
                .Item("DSIID") = DTXTSIID.Text
                .Item("SIID") = TXTSIID.Text
                .Item("CyID") = VLBCyID.Text
                ' The description is stored encoded and decoded again in FnRetriveFromDs. Changing
                ' one side without the other would alter text on its round trip.
                .Item("SIDescr") = objEncoder.Encode(MULSIDescr.Text)
                .Item("DDr_OprtnID") = DVLBDr_OprtnID.Text
                .Item("Dr_OprtnID") = VLBDr_OprtnID.Text
                .Item("DDr_AcctID") = DVLBDr_AcctID.Text
                .Item("Dr_AcctID") = VLBDr_AcctID.Text
                ' Checkbox state is written through FnRtnBlnValue and read back through
                ' FnSetBlnValue, which keeps the column a String.
                .Item("InActive") = FnRtnBlnValue(CHKInActive)
            End With


            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drOMHdr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drOMHdr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OpBrid") = HDNOpBrid.Value
                .Item("FreqDet") = HDNFreqDet.Value
                .Item("BusnDt") = HDNBusnDt.Value
                ' The grid state is captured through four grid members and restored through the
                ' same four members in FnRetriveFromDs, so it round-trips as three strings and a
                ' count.
                .Item("CRDTDET_GrdXml") = GRDCRDTDET.GetGridXml
                .Item("CRDTDET_TotXml") = GRDCRDTDET.GetTotXml
                .Item("CRDTDET_DelRows") = GRDCRDTDET.GetDelRows
                .Item("CRDTDET_GridRecCnt") = GRDCRDTDET.GetRecCnt
            End With

            If dsFlds.Tables("SI_tTskSIDetl").Rows.Count <= 0 Then
                drTaskDetl = dsFlds.Tables("SI_tTskSIDetl").NewRow
                dsFlds.Tables("SI_tTskSIDetl").Rows.Add(drTaskDetl)
            End If
            With dsFlds.Tables("SI_tTskSIDetl").Rows(0)
                .Item("DCr_BrID") = DVLBCr_BrID.Text
                .Item("Cr_BrID") = VLBCr_BrID.Text
                .Item("DCr_OprtnID") = DVLBCr_OprtnID.Text
                .Item("Cr_OprtnID") = VLBCr_OprtnID.Text
                .Item("DCr_AcctID") = DVLBCr_AcctID.Text
                .Item("Cr_AcctID") = VLBCr_AcctID.Text
                .Item("Cr_Amt") = VLBCr_Amt.Text
                .Item("SeqNo") = VLBSeqNo.Text
                .Item("StartDt") = VLBStartDt.Text
                .Item("EndDt") = VLBEndDt.Text
                .Item("LstExecDt") = VLBLstExecDt.Text
                .Item("NxtExecDt") = VLBNxtExecDt.Text
                .Item("Freeze") = FnRtnBlnValue(CHKFreeze)
                .Item("FreezeUpto") = VLBFreezeUpto.Text
                .Item("CarryForward") = FnRtnBlnValue(CHKCarryForward)
                .Item("MaxTimes") = VLBMaxTimes.Text
                .Item("ResetFailure") = FnRtnBlnValue(CHKResetFailure)
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If
            ' The row is ensured first, so TBLOMTASK has at least one row when the whole dataset
            ' is passed to ProcClearOMTaskDS.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
    '''DatSet to Screen Controls
    Function FnRetriveFromDs()
        Try
            ' The status-bar labels are filled from FnRtnColValue by name before any table row is
            ' read.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim drHeader As DataRow
            Dim drTaskDetl As DataRow
            Dim drOMHdr As DataRow
            Dim drControlDef As DataRow
            Dim drOMTask As DataRow
            ' This is the same missing-row guard as in FnAssignToDataset. On an empty table a
            ' blank row is added, so the controls are filled from DBNull cells instead of the
            ' index failing.
            If dsFlds.Tables("SI_tTskSIHdr").Rows.Count <= 0 Then
                drHeader = dsFlds.Tables("SI_tTskSIHdr").NewRow
                dsFlds.Tables("SI_tTskSIHdr").Rows.Add(drHeader)
            End If
            With dsFlds.Tables("SI_tTskSIHdr").Rows(0)
                ' Each cell goes through FnChkDBNull with a type name that matches its column type
                ' before it reaches a control: "String" here and "Int32" for the grid record
                ' count.
                DTXTOprBrID.Text = FnChkDBNull(.Item("DOprBrID"), "String")
                TXTOprBrID.Text = FnChkDBNull(.Item("OprBrID"), "String")
                DTXTSIID.Text = FnChkDBNull(.Item("DSIID"), "String")
                TXTSIID.Text = FnChkDBNull(.Item("SIID"), "String")
                VLBCyID.Text = FnChkDBNull(.Item("CyID"), "String")
                ' Decode reverses the Encode applied to this column in FnAssignToDataset.
                MULSIDescr.Text = objEncoder.Decode(FnChkDBNull(.Item("SIDescr"), "String"))
                DVLBDr_OprtnID.Text = FnChkDBNull(.Item("DDr_OprtnID"), "String")
                VLBDr_OprtnID.Text = FnChkDBNull(.Item("Dr_OprtnID"), "String")
                DVLBDr_AcctID.Text = FnChkDBNull(.Item("DDr_AcctID"), "String")
                VLBDr_AcctID.Text = FnChkDBNull(.Item("Dr_AcctID"), "String")
                FnSetBlnValue(CHKInActive, FnChkDBNull(.Item("InActive"), "String"))
            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drOMHdr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drOMHdr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNOpBrid.Value = FnChkDBNull(.Item("OpBrid"), "String")
                HDNFreqDet.Value = FnChkDBNull(.Item("FreqDet"), "String")
                HDNBusnDt.Value = FnChkDBNull(.Item("BusnDt"), "String")
                GRDCRDTDET.GetGridXml = FnChkDBNull(.Item("CRDTDET_GrdXml"), "String")
                GRDCRDTDET.GetTotXml = FnChkDBNull(.Item("CRDTDET_TotXml"), "String")
                GRDCRDTDET.GetDelRows = FnChkDBNull(.Item("CRDTDET_DelRows"), "String")
                GRDCRDTDET.GetRecCnt = FnChkDBNull(.Item("CRDTDET_GridRecCnt"), "Int32")
            End With

            If dsFlds.Tables("SI_tTskSIDetl").Rows.Count <= 0 Then
                drTaskDetl = dsFlds.Tables("SI_tTskSIDetl").NewRow
                dsFlds.Tables("SI_tTskSIDetl").Rows.Add(drTaskDetl)
            End If
            With dsFlds.Tables("SI_tTskSIDetl").Rows(0)
                DVLBCr_BrID.Text = FnChkDBNull(.Item("DCr_BrID"), "String")
                VLBCr_BrID.Text = FnChkDBNull(.Item("Cr_BrID"), "String")
                DVLBCr_OprtnID.Text = FnChkDBNull(.Item("DCr_OprtnID"), "String")
                VLBCr_OprtnID.Text = FnChkDBNull(.Item("Cr_OprtnID"), "String")
                DVLBCr_AcctID.Text = FnChkDBNull(.Item("DCr_AcctID"), "String")
                VLBCr_AcctID.Text = FnChkDBNull(.Item("Cr_AcctID"), "String")
                VLBCr_Amt.Text = FnChkDBNull(.Item("Cr_Amt"), "String")
                VLBSeqNo.Text = FnChkDBNull(.Item("SeqNo"), "String")
                VLBStartDt.Text = FnChkDBNull(.Item("StartDt"), "String")
                VLBEndDt.Text = FnChkDBNull(.Item("EndDt"), "String")
                VLBLstExecDt.Text = FnChkDBNull(.Item("LstExecDt"), "String")
                VLBNxtExecDt.Text = FnChkDBNull(.Item("NxtExecDt"), "String")
                FnSetBlnValue(CHKFreeze, FnChkDBNull(.Item("Freeze"), "String"))
                VLBFreezeUpto.Text = FnChkDBNull(.Item("FreezeUpto"), "String")
                FnSetBlnValue(CHKCarryForward, FnChkDBNull(.Item("CarryForward"), "String"))
                VLBMaxTimes.Text = FnChkDBNull(.Item("MaxTimes"), "String")
                FnSetBlnValue(CHKResetFailure, FnChkDBNull(.Item("ResetFailure"), "String"))
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If
            ' dsFlds is passed to FnGetOMTaskGroup last, after every field control has been filled
            ' and TBLOMTASK is known to have at least one row.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function
    '''Screen controls to Blank
    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnClearCtls()
        Try
            ' Blanks the non-key data controls, the hidden fields and the grid. The SIID key boxes
            ' are cleared separately by FnClearKeyCtls. dsFlds is left unchanged until a later
            ' FnAssignToDataset copies the blanks into it.
            VLBCyID.Text = ""
            ' Decoding an empty string mirrors how FnRetriveFromDs fills the description box from
            ' a stored value.
            MULSIDescr.Text = objEncoder.Decode("")
            HDNOpBrid.Value = ""
            HDNFreqDet.Value = ""
            HDNBusnDt.Value = ""
            DVLBDr_OprtnID.Text = ""
            VLBDr_OprtnID.Text = ""
            DVLBDr_AcctID.Text = ""
            VLBDr_AcctID.Text = ""
            FnSetBlnValue(CHKInActive, False)
            GRDCRDTDET.ClearGrid()
            DVLBCr_BrID.Text = ""
            VLBCr_BrID.Text = ""
            DVLBCr_OprtnID.Text = ""
            VLBCr_OprtnID.Text = ""
            DVLBCr_AcctID.Text = ""
            VLBCr_AcctID.Text = ""
            VLBCr_Amt.Text = ""
            VLBSeqNo.Text = ""
            VLBStartDt.Text = ""
            VLBEndDt.Text = ""
            VLBLstExecDt.Text = ""
            VLBNxtExecDt.Text = ""
            FnSetBlnValue(CHKFreeze, False)
            VLBFreezeUpto.Text = ""
            FnSetBlnValue(CHKCarryForward, False)
            VLBMaxTimes.Text = ""
            FnSetBlnValue(CHKResetFailure, False)
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function
    '''Screen key controls to Blank
    Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnClearKeyCtls()
        Try
            ' Only the D-prefixed and plain SIID boxes are cleared here; the branch ID boxes keep
            ' their values.
            DTXTSIID.Text = ""
            TXTSIID.Text = ""
        Catch
            Throw
        End Try
    End Function
    '''Focus to First Control
    Function FnFocusToFirstCtl()
        Try
            ' Child and standalone pages both start at VLBCyID, and focus moves only when that
            ' control is enabled; otherwise focus stays where it was.
            If IsChildPage Then
                If VLBCyID.Enabled Then SetFocus("VLBCyID")
            Else
                If VLBCyID.Enabled Then SetFocus("VLBCyID")

            End If


        Catch
            Throw
        End Try
    End Function
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableCtls(ByVal Enabled As Boolean)
        ' Toggles the editable data controls together. Server controls take Enabled, while the
        ' HTML buttons btnAddToGRDCRDTDET and BTNFrequency take Disabled, hence the Not.
        ' D-prefixed and key controls are left alone, so the key boxes are governed only by
        ' FnEnableKeyCtls.
        Try
            VLBCyID.Enabled = Enabled
            MULSIDescr.Enabled = Enabled
            VLBDr_OprtnID.Enabled = Enabled
            VLBDr_AcctID.Enabled = Enabled
            CHKInActive.Enabled = Enabled
            GRDCRDTDET.Enabled = Enabled
            btnAddToGRDCRDTDET.Disabled = Not Enabled
            VLBCr_BrID.Enabled = Enabled
            VLBCr_OprtnID.Enabled = Enabled
            VLBCr_AcctID.Enabled = Enabled
            VLBCr_Amt.Enabled = Enabled
            BTNFrequency.Disabled = Not Enabled
            VLBSeqNo.Enabled = Enabled
            VLBStartDt.Enabled = Enabled
            VLBEndDt.Enabled = Enabled
            VLBLstExecDt.Enabled = Enabled
            VLBNxtExecDt.Enabled = Enabled
            CHKFreeze.Enabled = Enabled
            VLBFreezeUpto.Enabled = Enabled
            CHKCarryForward.Enabled = Enabled
            VLBMaxTimes.Enabled = Enabled
            CHKResetFailure.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
            ' BTNFrequency is also set by FnEnableCtls, so whichever of the two runs last decides
            ' its state.
            BTNFrequency.Disabled = Not Enabled

        Catch
            Throw
        End Try
    End Function
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            ' Only the plain key text boxes are toggled; their D-prefixed counterparts keep their
            ' current state.
            TXTOprBrID.Enabled = Enabled
            TXTSIID.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

            ' The TTF-prefixed controls are HTML controls switched through Disabled, so the flag
            ' is inverted: Enabled = True gives Disabled = False.
            TTFTXTOprBrID.Disabled = Not Enabled
            TTFTXTSIID.Disabled = Not Enabled


            ' The class attribute is removed before a new one is added, so each control ends up
            ' with a single class value: "find" when enabled and "finddisabled" otherwise.
            TTFTXTOprBrID.Attributes.Remove("Class")
            TTFTXTSIID.Attributes.Remove("Class")

            If Enabled = True Then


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
    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
