Partial Class TEST_test_alcoholismo
    Inherits System.Web.UI.Page

End Class
