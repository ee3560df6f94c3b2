Option Strict On
Option Explicit On


Partial Class TEST_test_depresion
End Class
