Option Strict On
Option Explicit On

Partial Class encabezado
End Class
