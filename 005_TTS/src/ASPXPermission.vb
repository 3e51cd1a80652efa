''' <summary>
''' Groups seven public Boolean flags for item actions and checks, each True until a caller changes
''' it.
''' </summary>
Public Class ASPXPermission
    Public bAddSaveItem As Boolean = True
    Public bEditUpdateItem As Boolean = True
    Public bDeleteItem As Boolean = True
    Public bSearchItem As Boolean = True
    Public bShowItem As Boolean = True
    Public bVerifyAuthentication As Boolean = True
    Public bDrilldownLinks As Boolean = True
End Class
