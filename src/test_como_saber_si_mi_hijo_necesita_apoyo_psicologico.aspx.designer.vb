Option Strict On
Option Explicit On

Partial Public Class TEST_test_como_saber_si_mi_hijo_necesita_apoyo_psicologico
End Class
