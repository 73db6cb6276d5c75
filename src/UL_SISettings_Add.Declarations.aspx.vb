' Declares the page's event-wired HTML buttons and XML control, plus the helper objects, dataset,
' flags and page-name strings it holds for each request. All non-control fields are created when
' the page object is built, and their initializers run in the order they are declared here.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTExceptionHandler
Imports OM_STINSTRN
Imports TTDateWeb.TTDate

Partial Public Class UL_SISettings_Add
    Inherits System.Web.UI.Page

#Region " Machine Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' WithEvents lets handler methods bind to these buttons' events through Handles clauses.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region " Class Objects & Variables Definitions "

    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This line must stay below objUIFunctions, because field initializers run in declaration
    ''' order. Placed above it, this initializer would call FnGetDelimiter on Nothing.
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so it holds well-formed XML from the start.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Private objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As New WELNONO.SAM.ClsSecurity
    Private ObjTHEMEPROCBS As New clsWELNONO
    Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    Dim objOMan As New OM_SITskSettings
    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_SISettings_View.aspx"
    Dim StrAddPageName As String = "UL_SISettings_Add.aspx"
#End Region


End Class
