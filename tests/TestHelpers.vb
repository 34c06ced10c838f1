' WinForms under Mono wants one UI thread at a time: the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestHelpers

    Private Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal fd As Integer, ByVal fd2 As Integer) As Integer
    Private Declare Function creat Lib "libc" (ByVal path As String, ByVal mode As Integer) As Integer
    Private Declare Function close Lib "libc" (ByVal fd As Integer) As Integer

    ' What the user32 stand-in writes on the process's native standard error while action runs,
    ' its lines joined with "|".
    Public Function NativeStandardError(ByVal action As Action) As String
        Dim file As String = Path.Combine(NewTempFolder(), "stderr.txt")
        Dim saved As Integer = dup(2)
        Dim fd As Integer = creat(file, &O644)
        dup2(fd, 2) : close(fd)
        Try
            action()
        Finally
            dup2(saved, 2) : close(saved)
        End Try
        Dim text As String = ""
        For Each line As String In IO.File.ReadAllLines(file)
            If line.StartsWith("user32: ") Then text &= line & "|"
        Next
        Return text
    End Function

    ' Raises a control's event as the user would, through its protected On* method.
    Public Sub Raise(ByVal c As Control, ByVal name As String, Optional ByVal e As EventArgs = Nothing)
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' A fresh folder under the temp folder for one test's files.
    ''' </summary>
    Public Function NewTempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "albeto-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Runs the message loop until condition holds or the time runs out.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal milliseconds As Integer = 5000) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not condition()
            If watch.ElapsedMilliseconds > milliseconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return True
    End Function

End Module
