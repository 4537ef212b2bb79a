Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind of Default.aspx: shows the advanced editor's new text after a postback changed it.
''' </summary>
Public Class DefaultPage
    Inherits System.Web.UI.Page

    Protected Sub Advanced_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        CType(FindControl("Result"), Label).Text = Server.HtmlEncode(CType(sender, BravoFen.WYSIWYGEditor).Text)
    End Sub
End Class
