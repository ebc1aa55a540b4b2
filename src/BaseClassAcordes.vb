Class BaseClassAcordes
    Implements IDisposable

    Private disposed As Boolean = False
    Private handle As Runtime.InteropServices.SafeHandle = New Microsoft.Win32.SafeHandles.SafeFileHandle(IntPtr.Zero, True)

    ''' <summary>Disposes objects.</summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose

        Me.Dispose(True)
        ' The resources are already released, so finalization is skipped.
        GC.SuppressFinalize(Me)

    End Sub

    Protected Overridable Overloads Sub Dispose(disposing As Boolean)

        ' A repeated Dispose call returns here, so the handle is released at most once.
        If disposed Then Return
        If disposing Then handle.Dispose()

        disposed = True

    End Sub

End Class
