''' <summary>
''' Serializable holder of integer arrays, single integers and strings. Dice, WhichDice and ID each
''' have five elements, indexes 0 to 4.
''' </summary>
<System.Serializable()> _
Public Class c_Dice

    Public Dice(4) As Integer
    Public BPE2D6 As Integer
    ''' <summary>
    ''' Three elements each, indexes 0 to 2.
    ''' </summary>
    Public ErrorDice(2) As Integer
    Public RarePlayRoll(2) As Integer
    Public RarePlayRoll_Initial As Integer
    Public RerollFielder36 As Integer
    Public RerollFielder6 As Integer
    Public Col25155 As Integer
    Public FielderDieS As String
    Public PODice(3) As Integer
    Public RerollFielder361 As Integer
    Public FielderDie As Integer
    Public Dice_Other(2) As Integer

    Public WhichDice(4) As String
    Public ID(4) As Integer

End Class
