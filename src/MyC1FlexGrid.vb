' Grid control derived from C1FlexGrid, with AutoResize switched on at construction.
Imports YCH.DataBase
Imports YCH.CommonClass
Imports YCH.Core.Configuration
Imports YCH.Core

Public Class MyC1FlexGrid
    Inherits C1.Win.C1FlexGrid.C1FlexGrid


    Public Sub New()
        MyBase.AutoResize = True
    End Sub

End Class
