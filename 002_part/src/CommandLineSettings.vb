Public NotInheritable Class CommandLineSettings
    Private m_dict As New Generic.Dictionary(Of String, String)
    Private m_ci As Boolean = False

    ''' <summary>
    ''' When ci is True, keys are stored lowercased, with their "-", "--" or "/" prefix kept.
    ''' </summary>
    Public Sub New(Optional ci As Boolean = False)
        Try
            m_ci = ci
            Dim args = Environment.GetCommandLineArgs
            Dim last = args.GetLength(0) - 1
            ' Index 0 is the program's own path.
            For i = 1 To last
                Dim item = args(i)
                ' An argument that does not follow a key is ignored.
                If Not IsKey(item) Then
                    Continue For
                End If
                Dim key = item
                Dim val As String
                ' A key that is last, or is followed by another key, gets a Nothing value.
                If i = last OrElse _
                   (i < last AndAlso IsKey(args(i + 1))) Then
                    val = Nothing
                Else
                    ' The next argument is taken as this key's value, so the loop skips over it.
                    i += 1
                    val = args(i)
                End If
                'Add it to dictionary
                ' A repeated key keeps its last value.
                If m_ci Then
                    m_dict(key.ToLower) = val
                Else
                    m_dict(key) = val
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The names to exclude must include their prefix, because stored keys keep it.
    ''' </summary>
    Public Function ExcludeKeys(args() As String) As String()
        Dim l As New Generic.List(Of String)
        l.AddRange(m_dict.Keys)
        For Each arg In args
            If m_ci Then
                l.Remove(arg.ToLower)
            Else
                l.Remove(arg)
            End If
        Next

        Return l.ToArray
    End Function

    ''' <summary>
    ''' Checks if command line argument exist
    ''' </summary>
    ''' <param name="Key">Command line argument</param>
    ''' <returns>True if exist false otherwise</returns>
    ''' <remarks></remarks>
    Public Function HasKey(Key As String) As Boolean

        If m_ci Then
            Key = Key.ToLower
        End If

        'Check if key exist
        Return m_dict.ContainsKey(Key)
    End Function

    ''' <summary>
    ''' Check for existence of any of listed keys
    ''' </summary>
    ''' <param name="keys">List of keys</param>
    ''' <returns>True if any key exists</returns>
    ''' <remarks></remarks>
    Public Function HasAnyKey(keys() As String) As Boolean
        For Each key In keys
            If HasKey(key) Then Return True
        Next

        Return False
    End Function

    Public Function GetFirstValue(keys() As String) As String
        For Each key In keys
            If HasKey(key) Then Return GetValue(key, String.Empty, False)
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' Gets value of command line argument
    ''' </summary>
    ''' <typeparam name="T">Type of argument</typeparam>
    ''' <param name="key">Command line argument</param>
    ''' <param name="defaultValue">Default value if not exist</param>
    ''' <returns>Value of given argument</returns>
    ''' <remarks></remarks>
    Public Function GetValue(Of T)(key As String, defaultValue As T, asString As Boolean) As T
        'Check if dictionary is case insensitive
        Try
            If m_ci Then
                key = key.ToLower
            End If

            'Get or return default value
            If HasKey(key) Then
                Dim svalue = m_dict(key)

                ' When asString is True, an empty value is still passed to the converter instead
                ' of returning defaultValue.
                If Not svalue = String.Empty OrElse _
                   asString Then
                    Dim conv = System.ComponentModel.TypeDescriptor.GetConverter(GetType(T))
                    GetValue = CType(conv.ConvertFromInvariantString(svalue), T)
                Else
                    GetValue = defaultValue
                End If
            Else
                GetValue = defaultValue
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            GetValue = defaultValue
        End Try
    End Function

    Public Function GetCount() As Integer
        Return m_dict.Count
    End Function

    ''' <summary>
    ''' Any argument starting with "-" or "/" counts as a key, so such text can never be a value.
    ''' </summary>
    Private Shared Function IsKey(ByRef arg As String) As Boolean
        If arg.StartsWith("--") Then
            Return True
        ElseIf arg.StartsWith("-") Then
            Return True
        ElseIf arg.StartsWith("/") Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
