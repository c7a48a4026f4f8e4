Namespace Cylaza.Mediware.CAS.Domain
    Public Class GenFunction
        ''' <summary>
        ''' Sends the user to the sign-in page when the session holds no HoCode.
        ''' </summary>
        Public Sub CheckSession()
            If System.Web.HttpContext.Current.Session("HoCode") Is Nothing Then
                System.Web.HttpContext.Current.Response.Redirect("~/Login.aspx")
            End If
        End Sub
    End Class
End Namespace
