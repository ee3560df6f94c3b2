Partial Class TEST_test_autoestima
    Inherits System.Web.UI.Page

End Class
