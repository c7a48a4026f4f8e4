''' <summary>
''' Stand-in for the sign-in page of the larger hospital system, which is not part of this project:
''' it checks no password, puts the code it is given in Session("HoCode") and goes on to the dashboard.
''' </summary>
Public Class Login
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Request("HoCode") <> "" Then
            Session("HoCode") = Request("HoCode")
            Response.Redirect("IP-Dashboard.aspx")
        End If
    End Sub
End Class
