''' <summary>
''' Web Forms page class whose Load handler is empty, adding no server-side logic.
''' </summary>
Public Class testDinamico
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
