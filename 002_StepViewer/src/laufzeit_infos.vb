''' <summary>
''' The window for additional runtime infos (Setting: infobox = 1): Form3 writes the counts of each
''' conversion into TextBox1.
''' </summary>
Public Class laufzeit_infos

End Class
