Imports System.Xml

' The client's lesson log: an XML file with a row for each lesson started.
Public Class TKlient
    Public Function GetDocFolder() As String
        Return "edu-learning"
    End Function

    Private Function log_soubor() As String
        Return GetAppDataPath() & "\" & GetDocFolder() & "\log_lekce.xml"
    End Function

    Private Function nacti_log(ByVal soubor As String) As XmlDocument
        Dim doc As New XmlDocument
        If IO.File.Exists(soubor) Then
            doc.LoadXml(IO.File.ReadAllText(soubor))
        Else
            doc.LoadXml("<log/>")
        End If
        Return doc
    End Function

    ' Adds a row and returns its id (from 1), or -1 when the log cannot be written.
    Public Function insert_log_lekce(ByVal id_lekce As Integer, ByVal stav As Integer) As Integer
        Try
            Dim soubor As String = log_soubor()
            Dim doc As XmlDocument = nacti_log(soubor)
            Dim radek As XmlElement = doc.CreateElement("lekce")
            Dim id As Integer = doc.DocumentElement.ChildNodes.Count + 1
            radek.SetAttribute("id", id)
            radek.SetAttribute("id_lekce", id_lekce)
            radek.SetAttribute("stav", stav)
            doc.DocumentElement.AppendChild(radek)
            IO.Directory.CreateDirectory(GetAppDataPath() & "\" & GetDocFolder())
            IO.File.WriteAllText(soubor, doc.OuterXml)
            Return id
        Catch
            Return -1
        End Try
    End Function

    ' Stores the task that the lesson of row id_log has reached.
    Public Sub update_log_lekce(ByVal stav As Integer, ByVal id_log As Integer)
        Dim soubor As String = log_soubor()
        Dim doc As XmlDocument = nacti_log(soubor)
        CType(doc.SelectSingleNode("/log/lekce[@id='" & id_log & "']"), XmlElement).SetAttribute("stav", stav)
        IO.File.WriteAllText(soubor, doc.OuterXml)
    End Sub

    ' The last stored task of the lesson, or 1 for a lesson not started yet.
    Public Function get_stav_lekce(ByVal id_lekce As Integer) As Integer
        Dim radky As XmlNodeList = nacti_log(log_soubor()).SelectNodes("/log/lekce[@id_lekce='" & id_lekce & "']")
        If radky.Count = 0 Then Return 1
        Return radky(radky.Count - 1).Attributes("stav").Value
    End Function

    ' The head of the error text of a task that is not done.
    Public Function get_error(ByVal id_lekce As Integer, ByVal ukol As Integer, ByVal lekce_dll As Object) As String
        Return get_localization_text(43) & " " & ukol & ": "
    End Function
End Class
