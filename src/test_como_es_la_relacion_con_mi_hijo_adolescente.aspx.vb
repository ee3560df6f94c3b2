Partial Class TEST_test_como_es_la_relacion_con_mi_hijo_adolescente
    Inherits System.Web.UI.Page

End Class
