Partial Public Class ErrorPage
End Class
