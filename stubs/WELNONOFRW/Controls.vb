'-----------------------------------------------------------------------------------------------------
' STAND-IN: replaces the maker's control assemblies (WELNONOFRW Grid, TTtext, TTDateWeb), not available.
' Grid: renders its rows from the grid XML <GRID><ROW><col>..</col>..</ROW>..</GRID> and posts that XML
' back in a hidden field, so rows added in the browser (WELNONOFRW.js) reach GetGridXml.
'-----------------------------------------------------------------------------------------------------
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Xml

Namespace WELNONOFRW.FRW
    Public Class Grid
        Inherits WebControl
        Implements IPostBackDataHandler

#Region "Properties"
        '//Grid columns and the entry controls that feed them: "Column:ControlID,Column:ControlID,..."
        Public Property Columns() As String
            Get
                Return CStr(ViewState("Columns"))
            End Get
            Set(ByVal Value As String)
                ViewState("Columns") = Value
            End Set
        End Property

        '//Column whose values are summed into GetTotXml
        Public Property TotColumn() As String
            Get
                Return CStr(ViewState("TotColumn"))
            End Get
            Set(ByVal Value As String)
                ViewState("TotColumn") = Value
            End Set
        End Property

        Public Property GetGridXml() As String
            Get
                Return CStr(ViewState("GridXml"))
            End Get
            Set(ByVal Value As String)
                ViewState("GridXml") = Value
            End Set
        End Property

        Public Property GetTotXml() As String
            Get
                Return CStr(ViewState("TotXml"))
            End Get
            Set(ByVal Value As String)
                ViewState("TotXml") = Value
            End Set
        End Property

        Public Property GetDelRows() As String
            Get
                Return CStr(ViewState("DelRows"))
            End Get
            Set(ByVal Value As String)
                ViewState("DelRows") = Value
            End Set
        End Property

        Public Property GetRecCnt() As Integer
            Get
                Return CInt(If(ViewState("RecCnt"), 0))
            End Get
            Set(ByVal Value As Integer)
                ViewState("RecCnt") = Value
            End Set
        End Property
#End Region

        Public Sub ClearGrid()
            Try
                GetGridXml = ""
                GetTotXml = ""
                GetDelRows = ""
                GetRecCnt = 0
            Catch
                Throw
            End Try
        End Sub

        Private Function FnGetRows() As XmlNodeList
            Dim XDoc As New XmlDocument
            Try
                If Trim(GetGridXml) = "" Then Return Nothing
                XDoc.LoadXml(GetGridXml)
                Return XDoc.SelectNodes("/*/ROW")
            Catch
                Throw
            End Try
        End Function

        Private Function FnColNames() As String()
            Dim StrCols() As String
            Dim i As Integer
            Try
                StrCols = Split(If(Columns, ""), ",")
                For i = 0 To StrCols.Length - 1
                    StrCols(i) = Split(StrCols(i), ":")(0).Trim
                Next
                Return StrCols
            Catch
                Throw
            End Try
        End Function

#Region "Postback"
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim XRows As XmlNodeList
            Dim XRow As XmlNode
            Dim DblTot As Double
            Try
                GetGridXml = postCollection(postDataKey)
                GetDelRows = postCollection(postDataKey & "_DEL")
                XRows = FnGetRows()
                GetRecCnt = If(IsNothing(XRows), 0, XRows.Count)
                GetTotXml = ""
                If GetRecCnt > 0 And TotColumn <> "" Then
                    For Each XRow In XRows
                        If Not IsNothing(XRow(TotColumn)) Then DblTot += Val(XRow(TotColumn).InnerText)
                    Next
                    GetTotXml = "<TOT><" & TotColumn & ">" & DblTot.ToString(CultureInfo.InvariantCulture) & "</" & TotColumn & "></TOT>"
                End If
                Return False
            Catch
                Throw
            End Try
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
#End Region

#Region "Render"
        Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute("data-cols", If(Columns, ""))
            writer.AddAttribute("data-tot", If(TotColumn, ""))
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            Dim StrCols() As String = FnColNames()
            Dim XRows As XmlNodeList = FnGetRows()
            Dim StrCol As String
            Dim i As Integer
            writer.Write("<input type=""hidden"" id=""" & ClientID & "_XML"" name=""" & UniqueID & """ value=""" & HttpUtility.HtmlAttributeEncode(If(GetGridXml, "")) & """ />")
            writer.Write("<input type=""hidden"" id=""" & ClientID & "_DEL"" name=""" & UniqueID & "_DEL"" value=""" & HttpUtility.HtmlAttributeEncode(If(GetDelRows, "")) & """ />")
            writer.Write("<table id=""" & ClientID & "_TBL"" class=""gridtbl""><tr>")
            For Each StrCol In StrCols
                writer.Write("<th>" & HttpUtility.HtmlEncode(StrCol) & "</th>")
            Next
            writer.Write("<th></th></tr>")
            If Not IsNothing(XRows) Then
                For i = 0 To XRows.Count - 1
                    writer.Write("<tr>")
                    For Each StrCol In StrCols
                        writer.Write("<td>" & HttpUtility.HtmlEncode(If(IsNothing(XRows(i)(StrCol)), "", XRows(i)(StrCol).InnerText)) & "</td>")
                    Next
                    If Enabled Then
                        writer.Write("<td><a href=""#"" onclick=""FnGridDelRow('" & ClientID & "'," & i & ");return false;"">X</a></td>")
                    Else
                        writer.Write("<td></td>")
                    End If
                    writer.Write("</tr>")
                Next
            End If
            writer.Write("</table>")
        End Sub
#End Region
    End Class
End Namespace

Namespace TTtext.FRW
    '//Text box of the framework; NumericValue is its number, DBNull when it holds none
    Public Class TTtext
        Inherits TextBox

        Public ReadOnly Property NumericValue() As Object
            Get
                Dim DblVal As Double
                If Double.TryParse(Text.Trim, NumberStyles.Float, CultureInfo.InvariantCulture, DblVal) Then Return DblVal
                Return DBNull.Value
            End Get
        End Property
    End Class
End Namespace

Namespace TTDateWeb.TTControl
    '//Date box of the framework: a text box holding a date written in DateFormat (set by the application)
    Public Class TTDateWeb
        Inherits TextBox

        Public Shared Property DateFormat() As String = "dd/MM/yyyy"

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute("placeholder", DateFormat)
        End Sub
    End Class
End Namespace
