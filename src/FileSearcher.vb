Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel

Partial Public NotInheritable Class FileSearcher

    ''' <summary>
    ''' Zero means matching by the Like patterns sgl and stl. Any other value means matching that
    ''' handle only.
    ''' </summary>
    Private Shared searchHandle As Integer = 0
    Private Shared sgl As String
    Private Shared stl As String

    Private Shared results As New List(Of SearchResult)
    Private Shared searchAll As Boolean

    Private Delegate Function EnumWindowsCallback(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean
    Private Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsCallback, ByVal lParam As Integer) As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer

    Private Shared Sub AddMatch(ByVal howoften As Integer)

        Dim howmuchstr As String
        Dim ex As String
        Dim ti As String
        Dim behind As Integer

        howoften = GetWindow(howoften, 5)
        While howoften <> 0

            If searchHandle = 0 Then
                howmuchstr = Space(1024)
                behind = GetWindowText(howoften, howmuchstr, 1024)
                ex = howmuchstr.Substring(0, behind)
                howmuchstr = Space(1024)
                behind = GetClassName(howoften, howmuchstr, 1024)
                ti = howmuchstr.Substring(0, behind)

                If ex Like sgl And ti Like stl Then _
                    results.Add(New SearchResult(howoften))

                AddMatch(howoften)

            Else

                If searchHandle = howoften Then _
                    results.Add(New SearchResult(howoften))
            End If

            howoften = GetWindow(howoften, 2)

        End While

    End Sub

    ''' <summary>
    ''' Always returns True. When searchAll is set, it also calls AddMatch for the same value.
    ''' </summary>
    Private Shared Function MatchWindow(ByVal howoften As Integer, ByVal prevPHANDLE As Integer) As Boolean

        Dim howmuchstr As String
        Dim ex As String
        Dim ti As String
        Dim behind As Integer

        If searchHandle = 0 Then
            howmuchstr = Space(1024)
            behind = GetWindowText(howoften, howmuchstr, 1024)
            ex = howmuchstr.Substring(0, behind)
            howmuchstr = Space(1024)
            behind = GetClassName(howoften, howmuchstr, 1024)
            ti = howmuchstr.Substring(0, behind)

            If ex Like sgl And ti Like stl Then _
                results.Add(New SearchResult(howoften))

            If searchAll Then
                AddMatch(howoften)
            End If

        Else
            If searchHandle = howoften Then _
                results.Add(New SearchResult(howoften))
        End If

        Return True

    End Function

    Partial Public NotInheritable Class SearchResult
        Protected _handle As IntPtr
    End Class

    Public Shared Function CreateResult(ByVal PHANDLE As Integer) As SearchResult
        Return New SearchResult(PHANDLE)
    End Function


    ''' <summary>
    ''' The returned collection is a read-only view over the shared results list, so the next search
    ''' empties collections already handed out. All state is static, so searches must not overlap.
    ''' </summary>
    Public Shared Function FindFiles(ByVal exename As String, ByVal title As String) As ReadOnlyCollection(Of SearchResult)

        searchHandle = 0
        stl = exename
        sgl = title
        searchAll = False

        results.Clear()
        EnumWindows(AddressOf MatchWindow, 0)
        Dim r As New ReadOnlyCollection(Of SearchResult)(results)

        searchHandle = 0
        sgl = Nothing
        stl = Nothing

        Return r
    End Function

    ''' <summary>
    ''' Same as FindFiles except that searchAll is True.
    ''' </summary>
    Public Shared Function FindFilesRecursive(ByVal exename As String, ByVal title As String) As ReadOnlyCollection(Of SearchResult)

        searchHandle = 0
        stl = exename
        sgl = title
        searchAll = True

        results.Clear()
        EnumWindows(AddressOf MatchWindow, 0)
        Dim r As New ReadOnlyCollection(Of SearchResult)(results)

        searchHandle = 0
        sgl = Nothing
        stl = Nothing

        Return r
    End Function

End Class
