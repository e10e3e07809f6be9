''' <summary>Static class containing all AVC profiles informations.</summary>
Friend NotInheritable Class AvcProfileTable

    ''' <summary>
    ''' Only the arrays returned by GetProfileData are shown in use; this header array is not read
    ''' by any code here.
    ''' </summary>
    Public Shared ReadOnly _spsNalHeader As Byte() = {&H67, &H27, &H1}

    Public Shared ReadOnly _baselineProfileData()() As Byte = _
        {New Byte() {&H42, &HE0}, New Byte() {&H42, &HC0}}

    Public Shared ReadOnly _mainProfileData()() As Byte = _
        {New Byte() {&H4D, &H40}, New Byte() {&H4D, &H0}}

    Public Shared ReadOnly _extendedProfileData()() As Byte = {New Byte() {&H58, &HA0}}

    Public Shared ReadOnly _highProfileData()() As Byte = {New Byte() {&H64, &H0}}

    ''' <summary>
    ''' The private constructor blocks instances, since every member is shared.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Statics"

    ''' <summary>
    ''' Enum.ToString gives the member name, or the number as text for a value with no named member.
    ''' </summary>
    Public Shared Function ProfileName(ByVal SeqParamValue As AVCProfilesEnum) As String
        Return SeqParamValue.ToString
    End Function

    ''' <summary>
    ''' The shared array itself is returned, so a caller that changes its bytes changes them for
    ''' every later caller.
    ''' </summary>
    Public Shared Function GetProfileData(ByVal SeqParamValue As AVCProfilesEnum) As Byte()()
        Select Case SeqParamValue
            Case AVCProfilesEnum.Baseline
                Return _baselineProfileData
            Case AVCProfilesEnum.Main
                Return _mainProfileData
            Case AVCProfilesEnum.Extended
                Return _extendedProfileData
            Case AVCProfilesEnum.High
                Return _highProfileData
            Case Else
                Throw New NotImplementedException("Unknown profile")
        End Select
    End Function

    ''' <summary>
    ''' Takes the second and third characters of the member name and joins them with a dot, so a
    ''' member named L31 would give 3.1. Names shorter than three characters make Substring throw.
    ''' </summary>
    Public Shared Function LevelName(ByVal SeqParamValue As AVCLevelsEnum) As String
        Dim tmp As String
        tmp = SeqParamValue.ToString
        Return tmp.Substring(1, 1) & "." & tmp.Substring(2, 1)
    End Function
#End Region

End Class
