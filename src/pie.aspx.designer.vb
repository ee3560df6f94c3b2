Option Strict On
Option Explicit On

Partial Class pie
End Class
