''' <summary>AVC levels; each value is the level_idc byte that the sequence parameter set holds.</summary>
''' <remarks>Names are "H" and two digits: AvcProfileTable.LevelName turns "H41" into "4.1".</remarks>
Public Enum AVCLevelsEnum As Byte
    Unknown = 0
    H10 = 10
    H11 = 11
    H12 = 12
    H13 = 13
    H20 = 20
    H21 = 21
    H22 = 22
    H30 = 30
    H31 = 31
    H32 = 32
    H40 = 40
    H41 = 41
    H42 = 42
    H50 = 50
    H51 = 51
    H52 = 52
    H60 = 60
    H61 = 61
    H62 = 62
End Enum

''' <summary>AVC profiles that AvcProfileTable lists; each value is the profile_idc byte.</summary>
Public Enum AVCProfilesEnum
    Unknown = 0
    Baseline = 66
    Main = 77
    Extended = 88
    High = 100
End Enum
