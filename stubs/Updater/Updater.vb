' A stand-in for Updater.exe, the separate program that the update check starts from the program's
' folder; it is not part of this project. It only says what it was asked to update, and updates nothing.
Module Updater

    Sub Main(ByVal args As String())
        Console.WriteLine("Updater stand-in: asked to update " & String.Join(" ", args))
    End Sub

End Module
