' Holds fixed byte tables grouped by AVC profile and turns profile and level enum values into
' display text. GetConstraintSets hands back the shared array itself, so a caller that changes its
' contents changes it for every later caller.
Imports GalroVia.H264LevelEditor

Friend NotInheritable Class AvcProfileData
    Public Shared ReadOnly SpsNalHeader As Byte() = New Byte() {103, 39, 1}
    Public Shared ReadOnly BaselineConstraints As Byte()() = New Byte()() {New Byte() {66, 224}, New Byte() {66, 192}}
    Public Shared ReadOnly MainConstraints As Byte()() = New Byte()() {New Byte() {77, 64}, New Byte() {77, 0}}
    Public Shared ReadOnly ExtendedConstraints As Byte()() = New Byte()() {New Byte() {88, 160}}
    Public Shared ReadOnly HighConstraints As Byte()() = New Byte()() {New Byte() {100, 0}}

    Public Shared Function ProfileName(profile As AVCProfilesEnum) As String
        Return profile.ToString()
    End Function

    Public Shared Function GetConstraintSets(profile As AVCProfilesEnum) As Byte()()
        Select Case profile
            Case AVCProfilesEnum.Baseline
                Return BaselineConstraints
            Case AVCProfilesEnum.Main
                Return MainConstraints
            Case AVCProfilesEnum.Extended
                Return ExtendedConstraints
            Case AVCProfilesEnum.High
                Return HighConstraints
            Case Else
                ' Any profile other than the four listed stops with an exception.
                Throw New NotImplementedException("")
        End Select
    End Function

    ''' <summary>
    ''' Uses the characters at index 1 and 2 of the enum name, so a name such as H41 gives "4.1".
    ''' Launcher reverses this when parsing -level.
    ''' </summary>
    Public Shared Function FormatLevel(level As AVCLevelsEnum) As String
        Dim s = level.ToString()
        Return s(1) & "." & s(2)
    End Function
End Class
