Partial Public NotInheritable Class ControlEffects

    Partial Public NotInheritable Class HoverColorEffect
        Private Sub HighlightBar()
        End Sub

        Private Sub ClearBar()
        End Sub
    End Class

    Partial Public NotInheritable Class ButtonStateEffect
        Private Sub MakeGradient()
        End Sub

        Private Sub MakeBusy()
        End Sub

        Private Sub MakeLeave()
        End Sub
    End Class

End Class
