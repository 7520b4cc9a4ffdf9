Partial Public Class w_Season
    Inherits System.Windows.Window

#Region "Introduction"

#End Region


#Region "Global Variables"

#End Region


#Region "Fielding"

#End Region

#Region "Pitching"

#End Region
#Region "iconsnew"

#Region "Dice"

#End Region
#End Region
#Region "Chart Book Forms"

#End Region
#Region "Tooltip"

#End Region
End Class
