Partial Class TEST_test_agorafobia
    Inherits System.Web.UI.Page

End Class
