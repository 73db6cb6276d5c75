' Declares the server-side fields of a Web Forms page: the HTML and web controls it reaches by
' name, plus helper objects and strings created each time the page class is built. The only
' executable code is field initialization and an empty constructor. ASP.NET constructs a new page
' object for every request, so every helper and string here is rebuilt on each round trip and
' nothing survives a postback. Field initializers run top to bottom, and the delimiter string
' depends on the UI-functions helper declared just before it, which fixes their relative order.
#Region "Imports"

Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports WELNONOFRW.FRW.IO
Imports WELNONOFRW.FRW.DOC
Imports WELNONO.SAM.ClsSecurity
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
Imports WELNONOFRW.FRW.TTXMLMessage

#End Region

Partial Class UL_SISettings_View
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Each WithEvents field lets methods attach to that control's events with a Handles clause.
    ''' The page binds a field to a control only when the field name matches the control's id in the
    ''' markup, so renaming one side alone breaks that binding.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Xml web controls render an XML document, optionally through an XSLT transform, from a source
    ''' assigned at run time.
    ''' </summary>
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' HtmlInputHidden values are posted back with the form, so these fields carry values between
    ''' client script and server code across round trips.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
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
    Protected WithEvents btnAddToGRDCRDTDET As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Each CheckBox posts its Checked state back and has a Label declared below whose name is the
    ''' same stem prefixed with L, for example CHKFreeze and LCHKFreeze.
    ''' </summary>
    Protected WithEvents CHKCarryForward As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKFreeze As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKInActive As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKResetFailure As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DTXTOprBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTSIID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DVLBCr_AcctID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DVLBCr_BrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DVLBCr_OprtnID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DVLBDr_AcctID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DVLBDr_OprtnID As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Grid, like TTtext.FRW.TTtext below, is not a System.Web control type; its members and events
    ''' are defined outside this page.
    ''' </summary>
    Protected WithEvents GRDCRDTDET As Grid
    Protected WithEvents HDNBusnDt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOpBrid As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBTNFrequency As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKCarryForward As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKFreeze As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKInActive As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKResetFailure As System.Web.UI.WebControls.Label
    Protected WithEvents LMULSIDescr As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOprBrID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSIID As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCr_AcctID As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCr_Amt As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCr_BrID As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCr_OprtnID As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCyID As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBDr_AcctID As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBDr_OprtnID As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBEndDt As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBFreezeUpto As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBLstExecDt As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBMaxTimes As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBNxtExecDt As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSeqNo As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBStartDt As System.Web.UI.WebControls.Label
    Protected WithEvents MULSIDescr As System.Web.UI.WebControls.TextBox
    Protected WithEvents TTFTXTOprBrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTSIID As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Each TTtext field shares a stem with an HtmlInputButton prefixed TTF and with Labels
    ''' prefixed L and V, so TXTSIID goes with TTFTXTSIID, LTXTSIID and VTXTSIID.
    ''' </summary>
    Protected WithEvents TXTOprBrID As TTtext.FRW.TTtext
    Protected WithEvents TXTSIID As TTtext.FRW.TTtext
    Protected WithEvents VCHKResetFailure As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDCRDTDET As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The TextBoxes from here down follow the same stem pattern: a VLB name for the box, with LVLB
    ''' and VVLB Labels sharing its suffix, as in VLBCr_Amt, LVLBCr_Amt and VVLBCr_Amt.
    ''' </summary>
    Protected WithEvents VLBCr_AcctID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBCr_Amt As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBCr_BrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBCr_OprtnID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBCyID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBDr_AcctID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBDr_OprtnID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBEndDt As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBFreezeUpto As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBLstExecDt As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBMaxTimes As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBNxtExecDt As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSeqNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBStartDt As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTOprBrID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTSIID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCr_AcctID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCr_Amt As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCr_BrID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCr_OprtnID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCyID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBDr_AcctID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBDr_OprtnID As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBEndDt As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBFreezeUpto As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBMaxTimes As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBSeqNo As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBStartDt As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_DebitDetails As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_CreditDetails As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_FailureProcess As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These are HtmlGenericControl so that server code can reach the div elements, for instance to
    ''' set their attributes or visibility.
    ''' </summary>
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Declarations and Object Creation"

    ''' <summary>
    ''' This helper has to exist before the next field's initializer runs, because that initializer
    ''' calls it.
    ''' </summary>
    Private objUIFunctions As clsUIFunctions = New clsUIFunctions
    ''' <summary>
    ''' The delimiter is obtained by calling FnGetDelimiter on the helper above while the page is
    ''' being constructed. If this declaration were moved above objUIFunctions, the helper would
    ''' still be Nothing at that point and building the page would throw a NullReferenceException.
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    ''' <summary>
    ''' Starts as a DataSet with no tables, so any table has to be added before code reads from it.
    ''' </summary>
    Private dsXML As DataSet = New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so the value already has a
    ''' root element if it is parsed as XML.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Starts False for every request because the page object is new each time. A value set during
    ''' one request is lost on the next unless it is kept elsewhere, such as in a hidden field or
    ''' ViewState.
    ''' </summary>
    Private blnAllowOverride As Boolean = False
    ''' <summary>
    ''' Every helper from here down is created eagerly for each request, whether or not the request
    ''' uses it. A constructor failure in any of these classes therefore surfaces while the page
    ''' itself is being built.
    ''' </summary>
    Private objAudTrl As WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial = New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As SAM.ClsSecurity = New SAM.ClsSecurity
    Private ObjTHEMEPROCBS As clsWELNONO = New clsWELNONO
    Private objXmlMsg As New clsXMLMessage
    Private ObjOmMgr As New OM_MainPage

    ''' <summary>
    ''' Created with the other helpers, so it is available from the start of any request-handling
    ''' method.
    ''' </summary>
    Private objErr As WELNONOFRW.FRW.TTErrorHandler.ErrorHandler = New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler

    Private objTdll As WELNONOFRW.FRW.TTDeveloper.StrManip = New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objOMan As OM_SITskSettings = New OM_SITskSettings
    Private objEncoder As WELNONOFRW.FRW.TTDeveloper.Encoder = New WELNONOFRW.FRW.TTDeveloper.Encoder
    ''' <summary>
    ''' Like blnAllowOverride, this flag resets to False with every new page instance.
    ''' </summary>
    Private blnHasChildPage As Boolean = False

    ''' <summary>
    ''' Holds this page's own file name as a plain string, so renaming the .aspx file means updating
    ''' this value to match.
    ''' </summary>
    Private StrOpenPageName As String = "UL_SISettings_View.aspx"
    ''' <summary>
    ''' Names another .aspx page as a plain string; renaming that file requires updating this value
    ''' as well.
    ''' </summary>
    Private StrAddPageName As String = "UL_SISettings_Add.aspx"

#End Region

    ''' <summary>
    ''' The body is empty, but VB places all the field initializers above into this constructor
    ''' after the base Page constructor runs. Every helper and string therefore exists once
    ''' construction finishes, in the order the fields are declared.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
