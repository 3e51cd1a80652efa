''' <summary>
''' Object types of the logged-in user, as Login stores them in Session("ses_object_type")
''' (Utilities.object_type_employee / object_type_client_employee).
''' </summary>
Public Class Enums

    Public Enum ObjectType As Byte
        EmployeeUser = Utilities.object_type_employee
        ClientEmployeeUser = Utilities.object_type_client_employee
    End Enum

    Public Enum eObject_Type As Byte
        Employee = Utilities.object_type_employee
        ClientEmployee = Utilities.object_type_client_employee
    End Enum

End Class
