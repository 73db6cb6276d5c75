' Declares the server-control fields of a page class and its Init handler. Each Protected
' WithEvents field is bound by ASP.NET to the markup control whose ID matches its name, so
' renaming either side breaks that binding. WithEvents also lets Handles clauses attach to the
' control's events. Page_Init runs in the page's Init stage, before load and postback events, and
' calls InitializeComponent. Any exception there is published, turned into a message in session
' state and followed by a redirect to a shared error page.
Option Strict Off

Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports FRW = WELNONOFRW.FRW
Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field's declared type must be compatible with the control that the markup declares
    ''' under the same ID, whether a standard Label or TextBox, an HtmlInputButton, or one of the
    ''' TTDateWeb or TTtext types.
    ''' </summary>
    Protected WithEvents LTXTDr_AcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTDr_OprtnID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOprBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSeqNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTSIID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MULSIDescr As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TTDEndDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDFreezeUpto As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDStartDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTFTXTCr_AcctID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTCr_BrID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTCr_OprtnID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTDr_AcctID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTDr_OprtnID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTSIID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNCr_Amt As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNMaxTimes As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTCr_AcctID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTCr_BrID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTCr_OprtnID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTDr_AcctID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTDr_OprtnID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTOprBrID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTSeqNo As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTSIID As Global.TTtext.FRW.TTtext
    Protected WithEvents VBTNFrequency As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOCyID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCHKResetFailure As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VGRDCRDTDET As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VHDNFreqDet As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDEndDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDFreezeUpto_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDStartDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNCr_Amt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNMaxTimes As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCr_AcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCr_BrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCr_OprtnID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTDr_AcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTDr_OprtnID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTOprBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTSeqNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTSIID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_DebitDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_CreditDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGN_FailureProcess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' HtmlGenericControl stands for an HTML element with no more specific server class, so the
    ''' matching markup element needs runat="server" and this exact ID.
    ''' </summary>
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Dim at class level declares a Private field, and the Catch block passes it to GetErrMsg
    ''' together with the error number and description.
    ''' </summary>
    Dim strlang As String

    ''' <summary>
    ''' Handles Me.Init wires this method to the page's own Init event, so no explicit AddHandler is
    ''' needed.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            '------------------------------------------------------------
            'Do not delete or modify the following code.
            '------------------------------------------------------------
            InitializeComponent()
        Catch ex As Exception
            ' Entering a Catch block sets the Err object from the caught exception, so Err.Number
            ' and Err.Description on the next line describe ex.
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message goes into session state because the redirect starts a new request, and
            ' this page's fields do not carry over to it.
            Session.Item("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' With no endResponse argument, Redirect ends the current response by raising
            ' ThreadAbortException, so no later stage of this page runs. The path is
            ' root-relative.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
