' Stand-in for SlimDX.D3DCompiler (HLSL compiler). A plain stand-in: Compile does not check HLSL;
' it keeps the source and, as a compiler would, opens each #include "X" through the Include
' object it is given (Include.Open / Include.Close) and inlines what that returns.
' Written from the callers in 001_DX11Engine; only the members they call.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace SlimDX.D3DCompiler

    <Flags>
    Public Enum ShaderFlags
        None = 0
    End Enum

    <Flags>
    Public Enum EffectFlags
        None = 0
    End Enum

    Public Enum IncludeType
        Local = 0
        System = 1
    End Enum

    Public Structure ShaderMacro
        Public Property Name As String
        Public Property Value As String
    End Structure

    ''' <summary>Opens the files named by #include directives.</summary>
    Public Interface Include
        Sub Open(type As IncludeType, fileName As String, parentStream As Stream, ByRef stream As Stream)
        Sub Close(stream As Stream)
    End Interface

    Public Class ShaderBytecode
        Inherits ComObject
        ''' <summary>The source with its includes inlined (the stand-in's "bytecode").</summary>
        Public ReadOnly Property Source As String

        Private Sub New(source As String)
            _Source = source
        End Sub

        Public Shared Function Compile(shaderSource As String, entryPoint As String, profile As String, shaderFlags As ShaderFlags, effectFlags As EffectFlags, defines() As ShaderMacro, include As Include) As ShaderBytecode
            If shaderSource Is Nothing Then Throw New ArgumentNullException(NameOf(shaderSource))
            Return New ShaderBytecode(ResolveIncludes(shaderSource, include, Nothing))
        End Function

        Private Shared Function ResolveIncludes(source As String, include As Include, parent As Stream) As String
            Return Regex.Replace(source, "^[ \t]*#include[ \t]*([""<])([^"">]+)["">].*$",
                Function(m)
                    If include Is Nothing Then Throw New CompilationException("Compile: #include """ & m.Groups(2).Value & """ without an Include handler.")
                    Dim s As Stream = Nothing
                    include.Open(If(m.Groups(1).Value = "<", IncludeType.System, IncludeType.Local), m.Groups(2).Value, parent, s)
                    If s Is Nothing Then Throw New CompilationException("Compile: cannot open include """ & m.Groups(2).Value & """.")
                    Try
                        Dim text = New StreamReader(s).ReadToEnd()
                        Return ResolveIncludes(text, include, s)
                    Finally
                        include.Close(s)
                    End Try
                End Function, RegexOptions.Multiline)
        End Function
    End Class

    Public Class CompilationException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ShaderSignature
        Inherits ComObject
        Public Shared Function GetInputSignature(bytecode As ShaderBytecode) As ShaderSignature
            Return New ShaderSignature()
        End Function
    End Class

End Namespace
