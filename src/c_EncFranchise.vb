' Holds franchise, park and team records as public fields with no methods, so calling code reads
' and writes the fields directly. A c_EncFranchise owns its EncFranchiseTeam list, its
' c_EncYearLog list and one c_EncFranchiseRecord (declared with the other records), all created
' when the object is constructed, so none of them is Nothing on a new instance.
Imports System.Collections.ObjectModel
<Serializable> Friend Class c_EncPark
    ''' <summary>
    ''' PName(1) declares upper bound 1, so the array has two slots, indices 0 and 1.
    ''' </summary>
    Public PName(1) As String
    Public City As String
End Class
Public Class c_EncFilter
    Public Type As Integer
    Public Sort As Integer
    Public Pos As Integer
    Public Franchise As Integer
End Class
<Serializable> Public Class c_EncFranchiseList
    Public RName As String
    Public MName As String
    Public StartY As Long
    Public EndY As Long
    Public FName As String
    Public FsName As String
    ''' <summary>
    ''' The three colour fields are 64-bit Long values, while c_EncFranchise stores its colours the
    ''' same way.
    ''' </summary>
    Public ForeColour As Long
    Public BackColour As Long
    Public HighColour As Long
End Class
<Serializable> Public Class c_EncParksList
    Public PName As String
    Public CName As String
    Public StartY As Long
    Public EndY As Long
    Public NewName As String
End Class
<Serializable> Public Class EncFranchiseTeam
    Public Name As String
    Public Year As Integer
End Class
<Serializable> Public Class c_EncFranchise
    Public TeamData As New Collection(Of EncFranchiseTeam)
    Public Name As String
    Public FullName As String
    Public RealBColor As Long
    Public RealHColor As Long
    Public LogoTeam As String
    Public Nickname As String
    Public BColour As Long
    Public HColour As Long
    Public sName As String
    Public BatStatR As Integer 'Right
    Public PitchStatR As Integer
    Public BatStatP As Integer 'Played
    Public PitchStatP As Integer
    ''' <summary>
    ''' StartY and EndY are Integer here but Long in c_EncFranchiseList and c_EncParksList, so
    ''' copying between them narrows the value.
    ''' </summary>
    Public StartY As Integer
    Public EndY As Integer
    ''' <summary>
    ''' TeamStatBNew and TeamStatPNew hold plain Integer values, unlike the same-named fields in
    ''' c_EncUID, which hold c_EncIndex entries.
    ''' </summary>
    Public TeamStatBNew As New Collection(Of Integer)
    Public TeamStatPNew As New Collection(Of Integer)
    Public YearLog As New Collection(Of c_EncYearLog)
    Public Record As New c_EncFranchiseRecord
    Public Playoffs As Integer
    Public Pennants As Integer
    Public Champs As Integer
End Class
