''' <summary>
''' One section of an IniDocument: its name, its subsection and row names, and one cell for every
''' subsection and row pair.
''' </summary>
Public NotInheritable Class IniSection
    Public Property Name As String
    Public ReadOnly Property SubSection As New List(Of String)
    Public ReadOnly Property Row As New List(Of String)
    Private ReadOnly cells As New Dictionary(Of Point, IniCell)

    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub

    Public ReadOnly Property Item(ByVal subSection As Integer, ByVal row As Integer) As IniCell
        Get
            Dim key As New Point(subSection, row)
            If Not cells.ContainsKey(key) Then cells(key) = New IniCell
            Return cells(key)
        End Get
    End Property

    Public NotInheritable Class IniCell
        Public Property Value As String = String.Empty
    End Class
End Class
