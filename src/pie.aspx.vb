Partial Class pie
    Inherits System.Web.UI.Page

End Class
