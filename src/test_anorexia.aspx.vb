Partial Class TEST_test_anorexia
    Inherits System.Web.UI.Page

End Class
