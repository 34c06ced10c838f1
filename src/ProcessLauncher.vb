Public NotInheritable Class ProcessLauncher

    ''' <summary>
    ''' Runs a given url in browser
    ''' </summary>
    ''' <param name="FULLPATH">The url to run.</param>
    ''' <remarks></remarks>
    Public Shared Sub LaunchProcess(ByVal FULLPATH As String)

        Dim arguments As String
        Dim fileName As String

        ' If the URL also contains arguments
        If InStr(FULLPATH, ResourceStrings.GetString(-1015028127)) Then
            ' Splitting on quotes puts the quoted path at element 1 and the rest at element 2.
            ' Input with only one quote throws here.
            fileName = FULLPATH.Split(""""c)(1)
            arguments = FULLPATH.Split(""""c)(2).Trim
            Process.Start(fileName, arguments)
        Else
            Process.Start(FULLPATH)
        End If

    End Sub

    ''' <summary>
    ''' Runs a given url in browser
    ''' </summary>
    ''' <param name="FULLPATH">The url to run.</param>
    ''' <remarks></remarks>
    Public Shared Sub LaunchProcessWithCredentials(ByVal FULLPATH As String, ByVal userName As String, ByVal passw As Security.SecureString, ByVal domain As String)
        Dim fileName As String
        Dim arguments As String

        ' read arguments
        If InStr(FULLPATH, ResourceStrings.GetString(-1015028127)) Then
            fileName = FULLPATH.Split(""""c)(1)
            arguments = FULLPATH.Split(""""c)(2).Trim
            ' With five arguments, Process.Start takes fileName, arguments, userName, password and
            ' domain.
            Process.Start(fileName, arguments, userName, passw, domain)
        Else
            Process.Start(FULLPATH, userName, passw, domain)
        End If
    End Sub

End Class
