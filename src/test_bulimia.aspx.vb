Partial Class TEST_test_bulimia
    Inherits System.Web.UI.Page

End Class
