Partial Class encabezado
    Inherits System.Web.UI.Page

End Class
