Module MouseEventsAcordes

    Public Sub EventoDownAcordes()

        ' Without a later EventoUpAcordes the button stays pressed.
        Call NativeMethodsAcordes.mouse_event(NativeMethodsAcordes.MouseEventFlags.MOUSEEVENTF_LEFTDOWN, 0, 0, 0, Nothing)

    End Sub

    Public Sub EventoUpAcordes()

        Call NativeMethodsAcordes.mouse_event(NativeMethodsAcordes.MouseEventFlags.MOUSEEVENTF_LEFTUP, 0, 0, 0, Nothing)

    End Sub

End Module
