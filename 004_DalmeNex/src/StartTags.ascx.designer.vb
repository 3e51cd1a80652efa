Option Strict On
Option Explicit On


Partial Public Class StartTags
End Class
