Public Class Global_asax
    Inherits System.Web.HttpApplication

    ''' <summary>
    ''' Format of every date the screens show and send: business date, audit date and date boxes.
    ''' </summary>
    Public Shared DateFormat As String = "dd/MM/yyyy"

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            TTDateWeb.TTControl.TTDateWeb.DateFormat = DateFormat
        Catch
            Throw
        End Try
    End Sub
End Class
