'-----------------------------------------------------------------------------------------------------
' STAND-IN: part of the replacement for the maker's framework assembly WELNONOFRW.
' clsXMLMessage: one XML message <MESSAGE><ENTITY>..</ENTITY><DETAIL>..</DETAIL><ERRMSG>..</ERRMSG></MESSAGE>
' carrying the entity variables, the screen dataset and the error message, both ways.
'-----------------------------------------------------------------------------------------------------
Imports System.IO
Imports System.Xml

Namespace WELNONOFRW.FRW.TTXMLMessage
    Public Class clsXMLMessage
        Public Function FuncSetXMLString(ByVal ColnEntVar() As Collection, ByVal dsFlds As DataSet, ByVal StrErrMsg As String) As String
            Dim XDoc As New XmlDocument
            Dim XRoot, XEntity, XVar As XmlElement
            Dim ColnVar As Collection
            Dim XFrag As XmlDocumentFragment
            Try
                XRoot = XDoc.AppendChild(XDoc.CreateElement("MESSAGE"))
                XEntity = XRoot.AppendChild(XDoc.CreateElement("ENTITY"))
                If Not IsNothing(ColnEntVar) Then
                    For Each ColnVar In ColnEntVar
                        If IsNothing(ColnVar) Then Continue For
                        XVar = XEntity.AppendChild(XDoc.CreateElement("VAR"))
                        XVar.SetAttribute("NAME", CStr(ColnVar("NAME")))
                        XVar.InnerText = If(IsNothing(ColnVar("INNERTEXT")), "", CStr(ColnVar("INNERTEXT")))
                    Next
                End If
                XFrag = XDoc.CreateDocumentFragment()
                XFrag.InnerXml = If(IsNothing(dsFlds), "<DETAIL />", dsFlds.GetXml()) & If(StrErrMsg = "", "<ERRMSG />", StrErrMsg)
                XRoot.AppendChild(XFrag)
                Return XDoc.OuterXml
            Catch
                Throw
            End Try
        End Function

        Public Function FuncGetXMLString(ByVal StrXml As String, ByRef ColnEntVar() As Collection, ByRef dsFlds As DataSet, ByRef StrRtnErrMsg As String, ByVal StrDetXmlSchema As String) As Integer
            Dim XDoc As New XmlDocument
            Dim XVars As XmlNodeList
            Dim XDetail As XmlNode
            Dim i As Integer
            Try
                XDoc.LoadXml(StrXml)
                XVars = XDoc.SelectNodes("MESSAGE/ENTITY/VAR")
                ReDim ColnEntVar(XVars.Count - 1)
                For i = 0 To XVars.Count - 1
                    ColnEntVar(i) = New Collection
                    ColnEntVar(i).Add(XVars(i).InnerText, "INNERTEXT")
                    ColnEntVar(i).Add(XVars(i).Attributes("NAME").Value, "NAME")
                Next
                dsFlds = New DataSet
                If StrDetXmlSchema <> "" Then dsFlds.ReadXmlSchema(New StringReader(StrDetXmlSchema))
                XDetail = XDoc.SelectSingleNode("MESSAGE/*[2]")
                If Not IsNothing(XDetail) Then
                    dsFlds.ReadXml(New StringReader(XDetail.OuterXml), If(StrDetXmlSchema <> "", XmlReadMode.IgnoreSchema, XmlReadMode.Auto))
                End If
                StrRtnErrMsg = XDoc.SelectSingleNode("MESSAGE/ERRMSG").OuterXml
                Return XVars.Count
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
