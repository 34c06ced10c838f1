Partial Public NotInheritable Class ImageBinder
    Public Enum BindMode
        Image
        BackgroundImage
    End Enum
End Class

Public NotInheritable Class BoundControl
    Public Sub New(ByVal target As Object, ByVal autoStates As Boolean)
    End Sub
    Public Function States() As Object
        Return Nothing
    End Function
End Class
