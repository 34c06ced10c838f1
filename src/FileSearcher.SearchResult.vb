Partial Public NotInheritable Class FileSearcher
    Partial Public NotInheritable Class SearchResult
        ''' <summary>
        ''' The 32-bit value is wrapped in an IntPtr, so a handle wider than 32 bits cannot be
        ''' passed here.
        ''' </summary>
        Public Sub New(ByVal handle As Integer)
            _handle = New IntPtr(handle)
        End Sub

        Public ReadOnly Property Handle As IntPtr
            Get
                Return _handle
            End Get
        End Property
    End Class
End Class
