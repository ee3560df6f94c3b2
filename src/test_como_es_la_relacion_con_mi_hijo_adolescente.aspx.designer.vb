Option Strict On
Option Explicit On


Partial Public Class TEST_test_como_es_la_relacion_con_mi_hijo_adolescente
End Class
