Partial Class TEST_test_como_saber_si_mi_hijo_necesita_apoyo_psicologico
    Inherits System.Web.UI.Page

End Class
