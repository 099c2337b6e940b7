''' <summary>
''' The registration check. No key scheme is known to this build, so no registration is ever found
''' valid and the program runs as its unregistered version.
''' </summary>
Public Class user_Class
    Public Shared Global_RegVersion As Boolean = False

    Public Shared Sub CheckKey()
        Global_RegVersion = False
    End Sub
End Class
