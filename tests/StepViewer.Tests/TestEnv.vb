Imports System.Reflection

' The tests share the programs' globals and default forms: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Where the tests find the built programs (bin/ at the root) and the project's folders.</summary>
Public Module TestEnv
    Public ReadOnly Property RootDir As String
        Get
            Dim d = AppDomain.CurrentDomain.BaseDirectory
            Do While d IsNot Nothing AndAlso Not File.Exists(Path.Combine(d, "StepViewer.sln"))
                d = Path.GetDirectoryName(d.TrimEnd(Path.DirectorySeparatorChar))
            Loop
            Return d
        End Get
    End Property

    Public ReadOnly Property BinDir As String
        Get
            Return Path.Combine(RootDir, "bin")
        End Get
    End Property

    ''' <summary>A new empty folder for a test's files.</summary>
    Public Function NewTempDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "svtest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function
End Module
