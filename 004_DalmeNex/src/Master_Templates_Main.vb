' The class of the main master page template. The pages use no master page; Preference only
' declares a field of this type.
Public Class Master_Templates_Main
    Inherits System.Web.UI.MasterPage
End Class
