Partial Class TEST_test_coodependencia
    Inherits System.Web.UI.Page

End Class
