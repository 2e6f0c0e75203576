Module oCrypt
    ' The crypt files hide the program's data from a reader. By the project's rule no decoder is
    ' written here, so reading one is not supported.
    Public Function ReadTextFromCryptFile(ByVal filename As String) As String
        Throw New NotSupportedException("Šifrované soubory nelze číst: " & filename)
    End Function
End Module
