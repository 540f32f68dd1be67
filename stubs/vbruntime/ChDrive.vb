' Stand-in for one member of Visual Basic's run-time, ChDrive, which throws under Mono on Linux
' (there are no drive letters: the file system has one root). Compiled into both programs, where it
' takes the place of Microsoft.VisualBasic.FileSystem.ChDrive for their callers; ChDir still changes
' the folder.
Module VBRuntimeStandIn
    Public Sub ChDrive(ByVal Drive As String)
    End Sub
End Module
