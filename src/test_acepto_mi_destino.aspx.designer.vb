Option Strict On
Option Explicit On


Partial Public Class TEST_test_acepto_mi_destino
End Class
