Option Strict On
Option Explicit On

Partial Public Class encabezado
End Class
