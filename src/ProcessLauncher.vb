Public NotInheritable Class ProcessLauncher

    ''' <summary>
    ''' Runs a given url in browser
    ''' </summary>
    ''' <param name="FULLPATH">The url to run.</param>
    ''' <remarks></remarks>
    Public Shared Sub LaunchProcess(ByVal FULLPATH As String)

        Dim myProcess As New Process
        Dim arguments As String
        Dim fullpath2 As String

        ' If the URL also contains arguments
        If InStr(FULLPATH, ResourceStrings.GetString(-1015028127)) Then
            ' Splitting on quotes puts the quoted path at element 1 and the rest at element 2.
            ' Input with only one quote throws here.
            fullpath2 = FULLPATH.Split(""""c)(1)
            arguments = FULLPATH.Split(""""c)(2).Trim
            Process.Start(fullpath2, arguments)
        Else
            Process.Start(FULLPATH)
        End If

    End Sub

    ''' <summary>
    ''' Runs a given url in browser
    ''' </summary>
    ''' <param name="FULLPATH">The url to run.</param>
    ''' <remarks></remarks>
    Public Shared Sub LaunchProcessWithCredentials(ByVal FULLPATH As String, ByVal Arguments As String, ByVal passw As Security.SecureString, ByVal domain As String)
        Dim Proc As New Process
        Dim fullpath2 As String
        Dim argumentss As String

        ' read arguments
        If InStr(FULLPATH, ResourceStrings.GetString(-1015028127)) Then
            fullpath2 = FULLPATH.Split(""""c)(1)
            argumentss = FULLPATH.Split(""""c)(2).Trim
            ' With five arguments, Process.Start takes fileName, arguments, userName, password and
            ' domain, so the Arguments parameter is used as the user name.
            Process.Start(fullpath2, argumentss, Arguments, passw, domain)
        Else
            Process.Start(FULLPATH, Arguments, passw, domain)
        End If
    End Sub

End Class
