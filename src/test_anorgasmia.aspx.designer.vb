Option Strict On
Option Explicit On


Partial Class TEST_test_anorgasmia
End Class
