Partial Class TEST_test_depresion
    Inherits System.Web.UI.Page

End Class
