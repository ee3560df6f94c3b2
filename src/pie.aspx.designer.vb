Option Strict On
Option Explicit On

Partial Public Class pie
End Class
