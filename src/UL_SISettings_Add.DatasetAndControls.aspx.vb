' Keeps the page's form state in the shared dsFlds DataSet, named DETAIL, whose five tables each
' carry a single row: a header table, a detail table, and tables for control values, control
' definitions and task flags. FnInitDataset builds the schema. FnAssignToDataset copies control
' values into row 0 of each table, and FnRetriveFromDs copies them back and also fills the status
' labels. The clear and enable methods reset or toggle the non-key controls and the key controls
' as separate groups. dsFlds must already hold these named tables, as built by FnInitDataset,
' before the assign and retrieve methods run, because both look tables up by name.
Imports System.Data.SqlClient
Imports TTDateWeb
Imports OM_STINSTRN

Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page
#Region "Function To Initialise Dataset"
    ''' <summary>
    ''' Creates a fresh dsFlds, replacing any previous instance, and gives each table one row. The
    ''' row is added before the columns, so every column in that row starts as DBNull, and the
    ''' retrieve path meets those values through FnChkDBNull. Nearly all columns are strings,
    ''' including dates and check-box flags. Only the grid record count (Int32) and the amount and
    ''' maximum-times columns (Double) are numeric.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            Dim dr_Loop As DataRow
            Dim dc_Loop As DataColumnCollection
            ' Each D-prefixed column sits next to its plain counterpart and is filled from the
            ' matching DTXT control, while the plain one comes from the TXT control.
            dsFlds.Tables.Add("SI_tTskSIHdr")
            '.TABLE Structure
            dr_Loop = dsFlds.Tables("SI_tTskSIHdr").NewRow
            dsFlds.Tables("SI_tTskSIHdr").Rows.Add(dr_Loop)
            dc_Loop = dsFlds.Tables("SI_tTskSIHdr").Columns
            With dc_Loop
                .Add("DOprBrID", System.Type.GetType("System.String"))
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("DSIID", System.Type.GetType("System.String"))
                .Add("SIID", System.Type.GetType("System.String"))
                .Add("CyID", System.Type.GetType("System.String"))
                .Add("SIDescr", System.Type.GetType("System.String"))
                .Add("DDr_OprtnID", System.Type.GetType("System.String"))
                .Add("Dr_OprtnID", System.Type.GetType("System.String"))
                .Add("DDr_AcctID", System.Type.GetType("System.String"))
                .Add("Dr_AcctID", System.Type.GetType("System.String"))
                .Add("InActive", System.Type.GetType("System.String"))
            End With

            'Table to store Control data
            dsFlds.Tables.Add("TBLCONTROL")
            ' TBLCONTROL holds page state rather than record fields: hidden-field values and the
            ' GRDCRDTDET grid split into its XML, totals XML, deleted rows and record count.
            dr_Loop = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr_Loop)
            dc_Loop = dsFlds.Tables("TBLCONTROL").Columns
            With dc_Loop
                .Add("OpBrid", System.Type.GetType("System.String"))
                .Add("FreqDet", System.Type.GetType("System.String"))
                .Add("BusnDt", System.Type.GetType("System.String"))
                .Add("CRDTDET_GrdXml", System.Type.GetType("System.String"))
                .Add("CRDTDET_TotXml", System.Type.GetType("System.String"))
                .Add("CRDTDET_DelRows", System.Type.GetType("System.String"))
                .Add("CRDTDET_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("Frequency", System.Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("SI_tTskSIDetl")
            '.TABLE Structure
            dr_Loop = dsFlds.Tables("SI_tTskSIDetl").NewRow
            dsFlds.Tables("SI_tTskSIDetl").Rows.Add(dr_Loop)
            dc_Loop = dsFlds.Tables("SI_tTskSIDetl").Columns
            With dc_Loop
                .Add("DCr_BrID", System.Type.GetType("System.String"))
                .Add("Cr_BrID", System.Type.GetType("System.String"))
                .Add("DCr_OprtnID", System.Type.GetType("System.String"))
                .Add("Cr_OprtnID", System.Type.GetType("System.String"))
                .Add("DCr_AcctID", System.Type.GetType("System.String"))
                .Add("Cr_AcctID", System.Type.GetType("System.String"))
                .Add("Cr_Amt", System.Type.GetType("System.Double"))
                .Add("SeqNo", System.Type.GetType("System.String"))
                .Add("StartDt", System.Type.GetType("System.String"))
                .Add("EndDt", System.Type.GetType("System.String"))
                .Add("LstExecDt", System.Type.GetType("System.String"))
                .Add("NxtExecDt", System.Type.GetType("System.String"))
                .Add("Freeze", System.Type.GetType("System.String"))
                .Add("FreezeUpto", System.Type.GetType("System.String"))
                .Add("CarryForward", System.Type.GetType("System.String"))
                .Add("MaxTimes", System.Type.GetType("System.Double"))
                .Add("ResetFailure", System.Type.GetType("System.String"))
            End With

            'Table to store Control definition data
            dsFlds.Tables.Add("TBLCONTROLDEF")
            ' TBLCONTROLDEF mirrors four hidden fields one to one, so they are saved and restored
            ' with the rest of the form.
            dr_Loop = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr_Loop)
            dc_Loop = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dc_Loop
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With
            ' TBLOMTASK holds per-control flags. This file only makes sure it has a row and hands
            ' the whole dataset to ProcClearOMTaskDS and FnGetOMTaskGroup.
            dsFlds.Tables.Add("TBLOMTASK")
            dr_Loop = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr_Loop)
            dc_Loop = dsFlds.Tables("TBLOMTASK").Columns
            With dc_Loop
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch
            ' A bare Throw rethrows the original exception with its stack trace, so failures reach
            ' the caller unchanged; every method in this file follows the same pattern.
            Throw
        End Try
    End Function
#End Region
#Region "Function To Assign To Dataset"
    ''' <summary>
    ''' Copies current control values into row 0 of each table, overwriting whatever an earlier call
    ''' or a retrieve left there. A table that has lost its rows gets a new one first. A table
    ''' missing from dsFlds makes the Tables lookup return Nothing, and the next member access
    ''' throws.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim dr_Loop As DataRow
            'Assign to tables and fields to the dataset (DS) 
            If dsFlds.Tables("SI_tTskSIHdr").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("SI_tTskSIHdr").NewRow
                dsFlds.Tables("SI_tTskSIHdr").Rows.Add(dr_Loop)
            End If
            With dsFlds.Tables("SI_tTskSIHdr").Rows(0)
                .Item("DOprBrID") = DTXTOprBrID.Text
                .Item("OprBrID") = TXTOprBrID.Text
                .Item("DSIID") = DTXTSIID.Text
                .Item("SIID") = TXTSIID.Text
                ' SelectedItem is Nothing when the list has no items, so this line needs CBOCyID
                ' to be populated.
                .Item("CyID") = CBOCyID.SelectedItem.Value
                ' The description is stored in encoded form, and FnRetriveFromDs passes it back
                ' through objEncoder.Decode, so both directions must use the same encoder.
                .Item("SIDescr") = objEncoder.Encode(MULSIDescr.Text)
                .Item("DDr_OprtnID") = DTXTDr_OprtnID.Text
                .Item("Dr_OprtnID") = TXTDr_OprtnID.Text
                .Item("DDr_AcctID") = DTXTDr_AcctID.Text
                .Item("Dr_AcctID") = TXTDr_AcctID.Text
                ' Check-box states go into string columns through FnRtnBlnValue and come back
                ' through FnSetBlnValue, so those two helpers must agree on the stored
                ' representation.
                .Item("InActive") = FnRtnBlnValue(CHKInActive)
            End With

            'Assign value to table to Store Control Values
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr_Loop)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("OpBrid") = HDNOpBrid.Value
                .Item("FreqDet") = HDNFreqDet.Value
                .Item("BusnDt") = HDNBusnDt.Value
                ' These four grid properties are read here and written back in FnRetriveFromDs,
                ' which is how the grid's rows, totals and pending deletions are rebuilt from the
                ' dataset.
                .Item("CRDTDET_GrdXml") = GRDCRDTDET.GetGridXml
                .Item("CRDTDET_TotXml") = GRDCRDTDET.GetTotXml
                .Item("CRDTDET_DelRows") = GRDCRDTDET.GetDelRows
                .Item("CRDTDET_GridRecCnt") = GRDCRDTDET.GetRecCnt

            End With

            If dsFlds.Tables("SI_tTskSIDetl").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("SI_tTskSIDetl").NewRow
                dsFlds.Tables("SI_tTskSIDetl").Rows.Add(dr_Loop)
            End If
            With dsFlds.Tables("SI_tTskSIDetl").Rows(0)
                .Item("DCr_BrID") = DTXTCr_BrID.Text
                .Item("Cr_BrID") = TXTCr_BrID.Text
                .Item("DCr_OprtnID") = DTXTCr_OprtnID.Text
                .Item("Cr_OprtnID") = TXTCr_OprtnID.Text
                .Item("DCr_AcctID") = DTXTCr_AcctID.Text
                .Item("Cr_AcctID") = TXTCr_AcctID.Text
                ' Amount and maximum times are taken as NumericValue into Double columns, while
                ' the dates are stored as the raw control text.
                .Item("Cr_Amt") = TTNCr_Amt.NumericValue
                .Item("SeqNo") = TXTSeqNo.Text
                .Item("StartDt") = TTDStartDt.Text
                .Item("EndDt") = TTDEndDt.Text
                .Item("LstExecDt") = LBLLstExecDt.Text
                .Item("NxtExecDt") = LBLNxtExecDt.Text
                .Item("Freeze") = FnRtnBlnValue(CHKFreeze)
                .Item("FreezeUpto") = TTDFreezeUpto.Text
                .Item("CarryForward") = FnRtnBlnValue(CHKCarryForward)
                .Item("MaxTimes") = TTNMaxTimes.NumericValue
                .Item("ResetFailure") = FnRtnBlnValue(CHKResetFailure)
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr_Loop)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr_Loop)
            End If
            ' TBLOMTASK is only given a row here; its values are left to ProcClearOMTaskDS, which
            ' receives the whole dataset.
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function to Retrieve from DataSet to fields"
    ''' <summary>
    ''' Reverse of FnAssignToDataset: fills the status labels, then copies row 0 of each table into
    ''' the controls, in the same table order. Every column passes through FnChkDBNull with the
    ''' expected type name. That includes DBNull values, such as those FnInitDataset leaves in a row
    ''' that was never assigned.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try

            ' The status labels come from FnRtnColValue, not from dsFlds, and are set before any
            ' table is read.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")


            Dim dr_Loop As DataRow
            'Assign to tables and fields to the dataset (DS) 
            If dsFlds.Tables("SI_tTskSIHdr").Rows.Count <= 0 Then
                ' Adding an empty row when the table has none lets the load go ahead, with every
                ' field then coming from a DBNull value.
                dr_Loop = dsFlds.Tables("SI_tTskSIHdr").NewRow
                dsFlds.Tables("SI_tTskSIHdr").Rows.Add(dr_Loop)
            End If
            With dsFlds.Tables("SI_tTskSIHdr").Rows(0)
                DTXTOprBrID.Text = FnChkDBNull(.Item("DOprBrID"), "String")
                TXTOprBrID.Text = FnChkDBNull(.Item("OprBrID"), "String")
                DTXTSIID.Text = FnChkDBNull(.Item("DSIID"), "String")
                TXTSIID.Text = FnChkDBNull(.Item("SIID"), "String")
                ' Clearing first ensures that only the stored value ends up selected, not that
                ' value plus whatever was selected before.
                CBOCyID.ClearSelection()
                ' The stored CyID must match one of the list's item values. FindByValue returns
                ' Nothing for a missing value, and setting Selected on it throws, which the Catch
                ' then rethrows.
                CBOCyID.Items.FindByValue(FnChkDBNull(.Item("CyID"), "String")).Selected = True
                ' Decode undoes the Encode applied on save, so the text box shows the plain
                ' description.
                MULSIDescr.Text = objEncoder.Decode(FnChkDBNull(.Item("SIDescr"), "String"))
                DTXTDr_OprtnID.Text = FnChkDBNull(.Item("DDr_OprtnID"), "String")
                TXTDr_OprtnID.Text = FnChkDBNull(.Item("Dr_OprtnID"), "String")
                DTXTDr_AcctID.Text = FnChkDBNull(.Item("DDr_AcctID"), "String")
                TXTDr_AcctID.Text = FnChkDBNull(.Item("Dr_AcctID"), "String")
                FnSetBlnValue(CHKInActive, FnChkDBNull(.Item("InActive"), "String"))
            End With

            'Assign value to table to Store Control Values
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr_Loop)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNOpBrid.Value = FnChkDBNull(.Item("OpBrid"), "String")
                HDNFreqDet.Value = FnChkDBNull(.Item("FreqDet"), "String")
                HDNBusnDt.Value = FnChkDBNull(.Item("BusnDt"), "String")
                ' Writing these properties restores the grid from the strings FnAssignToDataset
                ' saved. The record count is converted as Int32 to match its column.
                GRDCRDTDET.GetGridXml = FnChkDBNull(.Item("CRDTDET_GrdXml"), "String")
                GRDCRDTDET.GetTotXml = FnChkDBNull(.Item("CRDTDET_TotXml"), "String")
                GRDCRDTDET.GetDelRows = FnChkDBNull(.Item("CRDTDET_DelRows"), "String")
                GRDCRDTDET.GetRecCnt = FnChkDBNull(.Item("CRDTDET_GridRecCnt"), "Int32")
            End With

            If dsFlds.Tables("SI_tTskSIDetl").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("SI_tTskSIDetl").NewRow
                dsFlds.Tables("SI_tTskSIDetl").Rows.Add(dr_Loop)
            End If

            With dsFlds.Tables("SI_tTskSIDetl").Rows(0)
                DTXTCr_BrID.Text = FnChkDBNull(.Item("DCr_BrID"), "String")
                TXTCr_BrID.Text = FnChkDBNull(.Item("Cr_BrID"), "String")
                DTXTCr_OprtnID.Text = FnChkDBNull(.Item("DCr_OprtnID"), "String")
                TXTCr_OprtnID.Text = FnChkDBNull(.Item("Cr_OprtnID"), "String")
                DTXTCr_AcctID.Text = FnChkDBNull(.Item("DCr_AcctID"), "String")
                TXTCr_AcctID.Text = FnChkDBNull(.Item("Cr_AcctID"), "String")
                ' Double columns are written to the numeric controls' Text, whereas the save side
                ' reads NumericValue.
                TTNCr_Amt.Text = FnChkDBNull(.Item("Cr_Amt"), "Double")
                TXTSeqNo.Text = FnChkDBNull(.Item("SeqNo"), "String")
                TTDStartDt.Text = FnChkDBNull(.Item("StartDt"), "String")
                TTDEndDt.Text = FnChkDBNull(.Item("EndDt"), "String")
                LBLLstExecDt.Text = FnChkDBNull(.Item("LstExecDt"), "String")
                LBLNxtExecDt.Text = FnChkDBNull(.Item("NxtExecDt"), "String")
                FnSetBlnValue(CHKFreeze, FnChkDBNull(.Item("Freeze"), "String"))
                TTDFreezeUpto.Text = FnChkDBNull(.Item("FreezeUpto"), "String")
                FnSetBlnValue(CHKCarryForward, FnChkDBNull(.Item("CarryForward"), "String"))
                TTNMaxTimes.Text = FnChkDBNull(.Item("MaxTimes"), "Double")
                FnSetBlnValue(CHKResetFailure, FnChkDBNull(.Item("ResetFailure"), "String"))
            End With

            'Assign value to table to Store Control Values
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr_Loop)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr_Loop = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr_Loop)
            End If
            ' FnGetOMTaskGroup receives the whole dataset once TBLOMTASK is sure to have a row.
            FnGetOMTaskGroup(dsFlds)


        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Procedure call for clear Control data"
    Public Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Resets the non-key fields to blank or unchecked and empties the grid. TXTOprBrID and the
    ''' SIID fields are left alone, as are HDNOpBrid and HDNBusnDt; FnClearKeyCtls clears the SIID
    ''' pair separately.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            CBOCyID.ClearSelection()
            MULSIDescr.Text = objEncoder.Decode("")
            HDNFreqDet.Value = ""
            DTXTDr_OprtnID.Text = ""
            TXTDr_OprtnID.Text = ""
            DTXTDr_AcctID.Text = ""
            TXTDr_AcctID.Text = ""
            FnSetBlnValue(CHKInActive, False)

            ' Once ClearGrid has emptied GRDCRDTDET, the next FnAssignToDataset call stores the
            ' emptied grid state.
            GRDCRDTDET.ClearGrid()
            DTXTCr_BrID.Text = ""
            TXTCr_BrID.Text = ""
            DTXTCr_OprtnID.Text = ""
            TXTCr_OprtnID.Text = ""
            DTXTCr_AcctID.Text = ""
            TXTCr_AcctID.Text = ""
            TTNCr_Amt.Text = ""
            TXTSeqNo.Text = ""
            TTDStartDt.Text = ""
            TTDEndDt.Text = ""
            LBLLstExecDt.Text = ""
            LBLNxtExecDt.Text = ""
            FnSetBlnValue(CHKFreeze, False)
            TTDFreezeUpto.Text = ""
            FnSetBlnValue(CHKCarryForward, False)
            TTNMaxTimes.Text = ""
            FnSetBlnValue(CHKResetFailure, False)

            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Procedure call for KeyFields Clear Control data"
    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears only the SIID pair; TXTOprBrID and DTXTOprBrID keep their values.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            DTXTSIID.Text = ""
            TXTSIID.Text = ""
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Function call for Set Focus"
    ''' <summary>
    ''' Both branches apply the same rule: focus goes to CBOCyID only when it is enabled, and
    ''' otherwise no focus is set.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If CBOCyID.Enabled = True Then
                    SetFocus("CBOCyID")
                End If
            Else
                If CBOCyID.Enabled = True Then
                    SetFocus("CBOCyID")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable/Disable Parent Form Controls: "
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Enable/Disable Controls: "
    ''' <summary>
    ''' Toggles the editable non-key controls together. Most take Enabled directly, but the
    ''' add-to-grid and frequency buttons expose a Disabled property, so they get the negated flag.
    ''' The D-prefixed text boxes and the key fields are not touched; FnEnableKeyCtls handles
    ''' TXTOprBrID and TXTSIID.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            CBOCyID.Enabled = Enabled
            MULSIDescr.Enabled = Enabled
            TXTDr_OprtnID.Enabled = Enabled
            TXTDr_AcctID.Enabled = Enabled

            CHKInActive.Enabled = Enabled

            GRDCRDTDET.Enabled = Enabled
            btnAddToGRDCRDTDET.Disabled = Not Enabled
            TXTCr_BrID.Enabled = Enabled
            TXTCr_OprtnID.Enabled = Enabled
            TXTCr_AcctID.Enabled = Enabled
            TTNCr_Amt.Enabled = Enabled
            ' FnEnableBtnCtls also sets BTNFrequency, so whichever of the two runs last decides
            ' its state.
            BTNFrequency.Disabled = Not Enabled
            TXTSeqNo.Enabled = Enabled
            TTDStartDt.Enabled = Enabled
            TTDEndDt.Enabled = Enabled
            LBLLstExecDt.Enabled = Enabled
            LBLNxtExecDt.Enabled = Enabled
            CHKFreeze.Enabled = Enabled
            TTDFreezeUpto.Enabled = Enabled
            CHKCarryForward.Enabled = Enabled
            TTNMaxTimes.Enabled = Enabled
            CHKResetFailure.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable/Disable Parent Form Button Controls: "
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Enable/Disable Button Controls: "
    ''' <summary>
    ''' Only BTNFrequency is affected, using the same negation as FnEnableCtls.
    ''' </summary>
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
            BTNFrequency.Disabled = Not Enabled
        Catch
            Throw
        End Try
    End Function
#End Region


#Region "Enable/DisableParent Form KeyFields Controls: "
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Enable/Disable KeyFields Controls: "
    ''' <summary>
    ''' Kept apart from FnEnableCtls so the two key text boxes can be locked while the other fields
    ''' stay editable, or the reverse.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTOprBrID.Enabled = Enabled
            TXTSIID.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable/DisableParent Form SubKeyFields Controls: "
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
