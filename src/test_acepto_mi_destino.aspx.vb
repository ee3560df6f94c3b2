' Page code-behind whose Load handler has no statements, so loading adds no work here.
Partial Class TEST_test_acepto_mi_destino
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
