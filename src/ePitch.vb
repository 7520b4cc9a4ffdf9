''' <summary>
''' Pitch-step action kinds, from pitch and bunts to windup, numbered 1 to 13.
''' </summary>
Public Enum ePitch
    Pitch = 1
    Bunt_H = 2
    Bunt_Sac = 3
    Bunt_Sqz = 4
    HR = 5
    Steal = 6
    Col3 = 7
    Col4 = 8
    Col5 = 9
    EndPlay = 10
    IBB = 11
    TBC = 12
    Windup = 13
End Enum
