Module MouseEventsAcordes

    Public Sub EventoDownAcordes()

        ' &H2 is the left-button-down flag; without a later EventoUpAcordes the button stays
        ' pressed.
        Call NativeMethodsAcordes.mouse_event(&H2, 0, 0, 0, Nothing)

    End Sub

    Public Sub EventoUpAcordes()

        ' &H4 is the left-button-up flag.
        Call NativeMethodsAcordes.mouse_event(&H4, 0, 0, 0, Nothing)

    End Sub

End Module
