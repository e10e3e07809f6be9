''' <summary>Video-like files for the tests: filler bytes around the given stream bytes.</summary>
Friend NotInheritable Class TestFiles
    Public Shared ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "h264le-" & Path.GetRandomFileName())).FullName
    Public Const Lead As Integer = 100
    ''' <summary>A sequence parameter set's start: High profile, level 4.0.</summary>
    Public Shared ReadOnly High40 As Byte() = {&H67, &H64, &H0, &H28}

    ''' <summary>Lead filler bytes, the stream bytes, then tail filler bytes; gives the path.</summary>
    Public Shared Function Make(ByVal name As String, ByVal stream As Byte(), Optional ByVal tail As Integer = 100) As String
        Dim bytes As New List(Of Byte)(Enumerable.Repeat(CByte(&H11), Lead))
        bytes.AddRange(stream)
        bytes.AddRange(Enumerable.Repeat(CByte(&H11), tail))
        Dim file As String = Path.Combine(Folder, name)
        IO.File.WriteAllBytes(file, bytes.ToArray())
        Return file
    End Function
End Class
