''' <summary>
''' Declares a single parameterless procedure, MainSub, whose body is empty.
''' </summary>
Public Class MainClass

    Sub MainSub()

    End Sub

End Class
