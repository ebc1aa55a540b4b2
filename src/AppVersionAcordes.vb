Imports System.Reflection

Friend Module AppVersionAcordes

    Friend Function GetFileVersion(Assembly As [Assembly]) As String

        ' versão do assembly
        On Error GoTo L0
        ' An absent attribute or a Nothing assembly raises an error, which jumps to L0 and returns
        ' Nothing.
        Return Assembly.GetCustomAttribute(Of AssemblyFileVersionAttribute)().Version
L0:
        Return Nothing

    End Function

End Module
