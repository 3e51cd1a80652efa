Option Strict On
Option Explicit On

Partial Public Class FormTagD
End Class
