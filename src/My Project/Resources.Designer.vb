Namespace My.Resources

    ''' <summary>
    ''' The program's resources, read from Resources.resx.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Acordes_Musicais.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The text of Form1.vb, which the Code button shows.
        ''' </summary>
        Friend ReadOnly Property CodeFile() As String
            Get
                Return ResourceManager.GetString("CodeFile")
            End Get
        End Property

    End Module

End Namespace
