' The user types that Login stores in Session("ses_object_type").
Public Class SessionObjects
    Public Class My
        Public Enum Enum_ObjectType
            Employee = TTS.Utilities.object_type_employee
            ClientEmployee = TTS.Utilities.object_type_client_employee
        End Enum
    End Class
End Class
