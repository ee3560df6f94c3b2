Option Strict On
Option Explicit On


Partial Public Class TEST_test_agorafobia
End Class
