'-----------------------------------------------------------------------------------------------------
' STAND-IN: part of the replacement for the maker's framework assembly WELNONOFRW.
' StrManip: resource texts from tblResource and XML to DataSet; Encoder: reversible text encoding.
'-----------------------------------------------------------------------------------------------------
Imports System.IO
Imports System.Configuration

Namespace WELNONOFRW.FRW.TTDeveloper
    Public Class StrManip
        '//Resource text in the asked language, else in the default language, else Nothing
        Public Function FNReadResource(ByVal StrKey As String, ByVal StrLang As String, ByVal StrResType As String) As String
            Dim objVal As Object
            Try
                objVal = TTDataAccess.FnExecute("SELECT ResValue FROM tblResource WHERE ResKey = @Key AND ResType = @Type AND LangId IN (@Lang, @DefLang) ORDER BY (LangId = @Lang) DESC LIMIT 1", True, _
                    "Key", StrKey, "Type", StrResType, "Lang", If(StrLang, ""), "DefLang", If(ConfigurationManager.AppSettings("DefLangId"), "EN"))
                If IsNothing(objVal) OrElse IsDBNull(objVal) Then Return Nothing
                Return CStr(objVal)
            Catch
                Throw
            End Try
        End Function

        '//Reads the XML into a DataSet, with the schema first when one is given
        Public Function FnXMLToDS(ByVal StrXml As String, ByVal StrSchema As String) As DataSet
            Dim dsRet As New DataSet
            Try
                If StrSchema <> "" Then dsRet.ReadXmlSchema(New StringReader(StrSchema))
                If StrXml <> "" Then dsRet.ReadXml(New StringReader(StrXml), If(StrSchema <> "", XmlReadMode.IgnoreSchema, XmlReadMode.Auto))
                Return dsRet
            Catch
                Throw
            End Try
        End Function
    End Class

    Public Class Encoder
        Public Function Encode(ByVal StrText As String) As String
            Try
                Return Uri.EscapeDataString(If(StrText, ""))
            Catch
                Throw
            End Try
        End Function

        Public Function Decode(ByVal StrText As String) As String
            Try
                Return Uri.UnescapeDataString(If(StrText, ""))
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
