Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel

Partial Public NotInheritable Class FileSearcher

    ''' <summary>
    ''' Zero means matching by the Like patterns titlePattern and classPattern. Any other value
    ''' means matching that handle only.
    ''' </summary>
    Private Shared searchHandle As Integer = 0
    ''' <summary>
    ''' Like pattern that each window's text is tested against. The public search functions set it,
    ''' and it is set back to Nothing after each search.
    ''' </summary>
    Private Shared titlePattern As String
    Private Shared classPattern As String

    ''' <summary>
    ''' The list is filled during enumeration and cleared at the start of each search, not at the
    ''' end, so the view returned by a search still sees its entries.
    ''' </summary>
    Private Shared results As New List(Of SearchResult)
    ''' <summary>
    ''' When True, MatchWindow also passes each top-level window to AddMatch, so windows below it
    ''' are tested too.
    ''' </summary>
    Private Shared searchAll As Boolean

    ''' <summary>
    ''' EnumWindows calls this once for each top-level window, and the Boolean it returns decides
    ''' whether enumeration goes on.
    ''' </summary>
    Private Delegate Function EnumWindowsCallback(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean
    Private Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsCallback, ByVal lParam As Integer) As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    ''' <summary>
    ''' These ANSI entry points write into a String buffer that the caller supplies, so callers pass
    ''' a pre-filled buffer together with its capacity.
    ''' </summary>
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer

    ''' <summary>
    ''' Walks the windows reached from hwnd through GetWindow and tests each one the same way
    ''' MatchWindow does. In pattern mode it recurses into each of them, so matches are collected
    ''' depth first at every level below the starting window. The starting window itself is not
    ''' tested here.
    ''' </summary>
    Private Shared Sub AddMatch(ByVal hwnd As Integer)

        Dim buffer As String
        Dim title As String
        Dim className As String
        Dim length As Integer

        hwnd = GetWindow(hwnd, 5)
        While hwnd <> 0

            If searchHandle = 0 Then
                ' The buffer is pre-filled with 1024 spaces to give the API room, and only the
                ' first length characters are real text. For example, a title "Calculator" gives
                ' length 10, and Substring(0, 10) returns exactly "Calculator", which matches the
                ' pattern "Calc*".
                buffer = Space(1024)
                length = GetWindowText(hwnd, buffer, 1024)
                title = buffer.Substring(0, length)
                buffer = Space(1024)
                length = GetClassName(hwnd, buffer, 1024)
                className = buffer.Substring(0, length)

                ' And does not short-circuit, so both Like comparisons are always evaluated. A
                ' window is added only when both its title and its class match.
                If title Like titlePattern And className Like classPattern Then _
                    results.Add(New SearchResult(hwnd))

                ' The recursion runs before stepping to the next sibling, so a window's
                ' descendants are listed ahead of its later siblings.
                AddMatch(hwnd)

            Else

                If searchHandle = hwnd Then _
                    results.Add(New SearchResult(hwnd))
            End If

            ' Moves to the next window. The loop ends when GetWindow returns 0.
            hwnd = GetWindow(hwnd, 2)

        End While

    End Sub

    ''' <summary>
    ''' Always returns True. When searchAll is set, it also calls AddMatch for the same value.
    ''' </summary>
    Private Shared Function MatchWindow(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean

        Dim buffer As String
        Dim title As String
        Dim className As String
        Dim length As Integer

        If searchHandle = 0 Then
            buffer = Space(1024)
            length = GetWindowText(hwnd, buffer, 1024)
            title = buffer.Substring(0, length)
            buffer = Space(1024)
            length = GetClassName(hwnd, buffer, 1024)
            className = buffer.Substring(0, length)

            If title Like titlePattern And className Like classPattern Then _
                results.Add(New SearchResult(hwnd))

            If searchAll Then
                AddMatch(hwnd)
            End If

        Else
            If searchHandle = hwnd Then _
                results.Add(New SearchResult(hwnd))
        End If

        ' Returning True lets EnumWindows carry on through every top-level window.
        Return True

    End Function

    Partial Public NotInheritable Class SearchResult
        Protected _handle As IntPtr
    End Class

    Public Shared Function CreateResult(ByVal handle As Integer) As SearchResult
        Return New SearchResult(handle)
    End Function


    ''' <summary>
    ''' The returned collection is a read-only view over the shared results list, so the next search
    ''' empties collections already handed out. All state is static, so searches must not overlap.
    ''' </summary>
    Public Shared Function FindWindows(ByVal className As String, ByVal title As String) As ReadOnlyCollection(Of SearchResult)

        searchHandle = 0
        classPattern = className
        titlePattern = title
        searchAll = False

        results.Clear()
        ' EnumWindows runs MatchWindow synchronously, so results is complete when this call
        ' returns.
        EnumWindows(AddressOf MatchWindow, 0)
        Dim r As New ReadOnlyCollection(Of SearchResult)(results)

        ' The patterns are reset so the caller's strings are not held between searches. searchAll
        ' keeps its value until the next search sets it.
        searchHandle = 0
        titlePattern = Nothing
        classPattern = Nothing

        Return r
    End Function

    ''' <summary>
    ''' Same as FindWindows except that searchAll is True.
    ''' </summary>
    Public Shared Function FindWindowsRecursive(ByVal className As String, ByVal title As String) As ReadOnlyCollection(Of SearchResult)

        searchHandle = 0
        classPattern = className
        titlePattern = title
        ' With this set, child windows at every depth below each top-level window are tested as
        ' well, not only the top-level windows.
        searchAll = True

        results.Clear()
        EnumWindows(AddressOf MatchWindow, 0)
        Dim r As New ReadOnlyCollection(Of SearchResult)(results)

        searchHandle = 0
        titlePattern = Nothing
        classPattern = Nothing

        Return r
    End Function

End Class
