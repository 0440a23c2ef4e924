Imports System.Diagnostics
Imports System.IO
Imports System.Threading

''' <summary>
''' Starts the stand-in controller behind a pseudo-terminal named port, as the README's start
''' command does, and keeps what it logs of each request. With peer "STDIO", the test itself
''' answers on the port through Send.
''' </summary>
Public NotInheritable Class StandInController
    Implements IDisposable

    Public ReadOnly Port As String
    Private ReadOnly socat As Process
    Private ReadOnly lines As New Text.StringBuilder

    Public Sub New(port As String, Optional args As String = "", Optional peer As String = Nothing)
        Me.Port = port
        Dim testDir = AppDomain.CurrentDomain.BaseDirectory
        Dim config = New DirectoryInfo(testDir).Parent.Name
        Dim root = Path.GetFullPath(Path.Combine(testDir, "..", "..", "..", ".."))
        Dim controller = Path.Combine(root, "stubs", "Controller", "bin", config, "net10.0", "Controller.dll")
        Dim info As New ProcessStartInfo("socat", $"pty,raw,echo=0,link={port} ""{If(peer, $"EXEC:dotnet {controller} {args}")}""")
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.EnvironmentVariables.Remove("LD_PRELOAD")
        socat = Process.Start(info)
        AddHandler socat.ErrorDataReceived, Sub(sender, e)
                                                SyncLock lines
                                                    lines.AppendLine(e.Data)
                                                End SyncLock
                                            End Sub
        socat.BeginErrorReadLine()
        Assert.True(WaitFor(Function() File.Exists(port)), "no pseudo-terminal at " & port)
    End Sub

    Public Sub Send(ParamArray bytes As Byte())
        socat.StandardInput.BaseStream.Write(bytes, 0, bytes.Length)
        socat.StandardInput.BaseStream.Flush()
    End Sub

    Public ReadOnly Property Log As String
        Get
            SyncLock lines
                Return lines.ToString()
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Pumps the form's messages until condition holds, for up to ten seconds.
    ''' </summary>
    Public Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(10)
        While Not condition()
            If DateTime.Now > deadline Then Return False
            Windows.Forms.Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A plain kill lets socat remove its link and close the stand-in's input.
        Process.Start("kill", socat.Id.ToString()).WaitForExit()
        socat.WaitForExit()
    End Sub

End Class
