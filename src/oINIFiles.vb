Module oINIFiles
    ' Reads one value of an INI file. Section and key names are compared without regard to case;
    ' a missing file, section or key gives the default.
    Public Function GetINIString(ByVal sekce As String, ByVal klic As String, ByVal vychozi As String, ByVal soubor As String) As String
        If Not IO.File.Exists(soubor) Then Return vychozi
        Dim v_sekci As Boolean = False
        For Each radek As String In IO.File.ReadAllLines(soubor)
            radek = radek.Trim
            If radek.StartsWith("[") Then
                v_sekci = String.Compare(radek.Trim("["c, "]"c), sekce, True) = 0
            ElseIf v_sekci AndAlso radek.Contains("=") Then
                Dim i As Integer = radek.IndexOf("=")
                If String.Compare(radek.Substring(0, i).Trim, klic, True) = 0 Then Return radek.Substring(i + 1).Trim
            End If
        Next
        Return vychozi
    End Function
End Module
