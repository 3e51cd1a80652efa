''' <summary>
''' Contains the SQL methods for the tblWorkingDayType table
''' </summary>
Public Class WorkingDayTypes
    Inherits BaseTable

    #Region " Class Variable(s) "

    #End Region

    #Region " Class Propertie(s) "

    #End Region

    #Region " Constructor(s) "

    ''' <summary>
    ''' Base New Method
    ''' </summary>
    Public Sub New()

         ' This class declares no query methods, so callers use only what BaseTable provides,
         ' built with a new WorkingDayType.
         MyBase.New(New WorkingDayType)

    End Sub

    #End Region

    #Region " Class Method(s) "

    #End Region

End Class
