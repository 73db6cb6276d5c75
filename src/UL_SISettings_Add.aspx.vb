' Declares the server controls of an ASP.NET Web Forms page as protected WithEvents fields, so
' code in the page class can reach each control by a typed name and attach handlers with Handles
' clauses. The page framework fills each field with the control whose ID in the markup matches the
' field name, so renaming a field or a markup ID without the other leaves that field Nothing at
' run time. The class holds no logic of its own: every member is a control reference.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports Orend
Imports TTDateWeb
Imports TTExptionHandler


Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles on these fields stay attached even if a field
    ''' is later given a new control instance, because Visual Basic rewires them on each assignment.
    ''' </summary>
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs post their Value back with the form on every round trip, so values written
    ''' here on the server or by client script survive between requests without session state.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Table cells and labels in this group are output-only areas of the page; assigning their text
    ''' on the server has no effect on posted data.
    ''' </summary>
    Protected WithEvents LBLCmpName As System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' HtmlInputButton is a plain HTML button, so a click reaches the server only if a ServerClick
    ''' handler or client script posts the form.
    ''' </summary>
    Protected WithEvents btnAddToGRDCRDTDET As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BTNFrequency As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The drop-down list and check boxes post their selection and checked state with the form, and
    ''' the server reads them through these fields after the postback.
    ''' </summary>
    Protected WithEvents CBOCyID As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CHKCarryForward As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKFreeze As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKInActive As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKResetFailure As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Text boxes with the DTXT prefix are TextBox controls whose Text comes back from the browser
    ''' on each postback, so server code reads user edits here.
    ''' </summary>
    Protected WithEvents DTXTCr_AcctID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTCr_BrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTCr_OprtnID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTDr_AcctID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTDr_OprtnID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTOprBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTSIID As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Grid is a control type from one of the imported namespaces rather than
    ''' System.Web.UI.WebControls, and it is declared WithEvents like the standard controls.
    ''' </summary>
    Protected WithEvents GRDCRDTDET As Grid
    Protected WithEvents HDNBusnDt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNFreqDet As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOpBrid As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Despite the LBL prefix, these two fields are TextBox controls, so their Text is posted back
    ''' and can be edited unless the markup or code marks them read-only.
    ''' </summary>
    Protected WithEvents LBLLstExecDt As System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLNxtExecDt As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Several labels repeat an input control's name with an L prefix, for example LCBOCyID beside
    ''' CBOCyID, but some such as LMULSIDescr have no field of the bare name in this class.
    ''' </summary>
    Protected WithEvents LBTNFrequency As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOCyID As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKCarryForward As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKFreeze As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKInActive As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKResetFailure As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLLstExecDt As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLNxtExecDt As System.Web.UI.WebControls.Label

    Protected WithEvents LMULSIDescr As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDEndDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDFreezeUpto_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDStartDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNCr_Amt As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNMaxTimes As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCr_AcctID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCr_BrID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCr_OprtnID As System.Web.UI.WebControls.Label

End Class
