' Builds an XmlDocument from a file, decrypting its text through oCrypt before parsing.
Imports System.Xml
Module oXMLFiles

    Function GetXMLDocument(ByVal filename As String) As XmlDocument
        Dim tmp As XmlDocument
        tmp = New XmlDocument
        Dim s As String
        s = oCrypt.ReadTextFromCryptFile(filename)
        tmp.LoadXml(s)
        Return tmp
    End Function

End Module
