#Region "Imports"
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
#End Region

Partial Public Class UL_SISettings_View
	Inherits System.Web.UI.Page

End Class
