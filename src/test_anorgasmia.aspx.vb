Partial Class TEST_test_anorgasmia
    Inherits System.Web.UI.Page

End Class
