Option Strict On
Option Explicit On

Partial Public Class FormTagB
End Class
