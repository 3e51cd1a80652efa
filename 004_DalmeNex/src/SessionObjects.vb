' The user types that Login stores in Session("ses_object_type").
Public Class SessionObjects
    Public Class My
        Public Enum Enum_ObjectType
            Employee = 1
            ClientEmployee = 2
        End Enum
    End Class
End Class
