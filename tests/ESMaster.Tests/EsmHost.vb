Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Starts the built ES Master (mono ESMaster.exe /PORT:n) in a temporary copy of its folder, plus
''' device stand-ins, and talks to its TCP command port on 127.0.0.1. Dispose stops them all.
''' </summary>
Public Class EsmHost
    Implements IDisposable

    ''' <summary>
    ''' Each host gets its own temporary copy of the build, and Dispose deletes it.
    ''' </summary>
    Public ReadOnly Folder As String
    Public ReadOnly Port As Integer
    Private ReadOnly m_Processes As New List(Of Process)

    ''' <summary>
    ''' Starting from the test binaries, the search walks up one directory at a time until it
    ''' reaches the one holding EnergyStation.sln.
    ''' </summary>
    Public Shared ReadOnly Property RepoDir As String
        Get
            Dim d As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(d, "EnergyStation.sln"))
                d = Path.GetDirectoryName(d)
            Loop
            Return d
        End Get
    End Property

    Public Shared Function FreePort(ip As String) As Integer
        ' Port 0 lets the system choose an unused port, which is read back before the listener
        ' stops.
        Dim l As New TcpListener(IPAddress.Parse(ip), 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    ''' <summary>Copies ES Master's build folder and writes the given ComSettings.ini into it.</summary>
    Public Sub New(comSettings As String)
        Folder = Path.Combine(Path.GetTempPath(), "esm-test-" & Guid.NewGuid().ToString("N"))
        Dim src As String = Path.Combine(RepoDir, "003_ESMaster", "src", "bin", "Debug")
        For Each f In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            ' Cutting off src and its separator keeps the relative path, so subfolders are rebuilt
            ' under Folder.
            Dim dest As String = Path.Combine(Folder, f.Substring(src.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(dest))
            File.Copy(f, dest)
        Next
        File.WriteAllText(Path.Combine(Folder, "ComSettings.ini"), comSettings)
        ' Both XDG variables point here, so this folder must exist.
        Directory.CreateDirectory(Path.Combine(Folder, "appdata"))
        Port = FreePort("127.0.0.1")
    End Sub

    Private Function Launch(exe As String, args As String, dir As String) As Process
        ' The exe path is quoted so that a folder with spaces stays one argument to mono.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & args)
        psi.WorkingDirectory = dir
        psi.UseShellExecute = False
        ' Output is redirected so that StartDevice can read the ready line and the error text.
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        ' MONO_IOMAP=all makes Mono tolerate differences in file-name case and path separators.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' Application data (ComSettings copy, user settings) stays inside the test folder.
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(Folder, "appdata")
        psi.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(Folder, "appdata")
        Dim p As Process = Process.Start(psi)
        ' Every launched process is recorded so that Dispose can kill it.
        m_Processes.Add(p)
        Return p
    End Function

    ''' <summary>Starts a device stand-in on ip:port and waits until it listens.</summary>
    Public Sub StartDevice(ip As String, devPort As Integer, model As String, serial As String)
        Dim exe As String = Path.Combine(RepoDir, "stubs", "EquoDevice", "bin", "Debug", "EquoDevice.exe")
        Dim p As Process = Launch(exe, String.Format("--ip {0} --port {1} --model {2} --serial {3}", ip, devPort, model, serial), Folder)
        Dim line As String = p.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.StartsWith("listening") Then Throw New Exception("device stand-in did not start: " & p.StandardError.ReadToEnd())
    End Sub

    ''' <summary>Starts ES Master and waits until it has connected the expected number of devices.</summary>
    Public Sub StartEsm(devices As Integer, Optional extraArgs As String = "")
        ' extraArgs is appended directly after the port number, so it must begin with its own
        ' space.
        Dim p As Process = Launch(Path.Combine(Folder, "ESMaster.exe"), "/PORT:" & Port & extraArgs, Folder)
        ' Asynchronous reads keep draining both pipes, so that ES Master never blocks on a full
        ' output buffer.
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        Dim limit As DateTime = DateTime.Now.AddSeconds(60)
        Do
            Thread.Sleep(500)
            If p.HasExited Then Throw New Exception("ES Master ended with " & p.ExitCode)
            Try
                ' Polling runs every 500 ms for up to 60 s. Socket and IO errors are ignored while
                ' the server is not yet listening. With devices=2 the loop ends on ":INFO:DEV 2".
                If Ask(":INFO:DEV?") = ":INFO:DEV " & devices Then Exit Do
            Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is IOException
            End Try
        Loop While DateTime.Now < limit
        If DateTime.Now >= limit Then Throw New TimeoutException("ES Master did not connect its devices")
    End Sub

    ''' <summary>The port the commands go to (Port unless changed).</summary>
    Public CommandPort As Integer

    Private Function Connect(timeoutMs As Integer) As TcpClient
        Dim c As New TcpClient()
        ' CommandPort stays 0 until a test sets it, so Port is used by default.
        c.Connect("127.0.0.1", If(CommandPort = 0, Port, CommandPort))
        c.ReceiveTimeout = timeoutMs
        Return c
    End Function

    ''' <summary>Sends a command that has no reply.</summary>
    Public Sub Tell(cmd As String)
        ' Each command opens and closes its own connection.
        Using c = Connect(5000)
            Dim b = Encoding.ASCII.GetBytes(cmd & vbCrLf)
            c.GetStream().Write(b, 0, b.Length)
            ' The pause gives the server time to read the command before the connection closes.
            Thread.Sleep(200)
        End Using
    End Sub

    ''' <summary>Sends a command and returns its text reply without CRLF ("" when the connection closes).</summary>
    Public Function Ask(cmd As String, Optional timeoutMs As Integer = 10000) As String
        Using c = Connect(timeoutMs)
            Dim s = c.GetStream()
            Dim b = Encoding.ASCII.GetBytes(cmd & vbCrLf)
            s.Write(b, 0, b.Length)
            Dim reply As New StringBuilder
            Do
                ' Bytes are read one at a time until the text ends in CRLF or the stream ends
                ' (-1), in which case the partial text is returned. For example, ":INFO:DEV 2" CR
                ' LF yields ":INFO:DEV 2".
                Dim ch As Integer = s.ReadByte()
                If ch < 0 Then Exit Do
                reply.Append(ChrW(ch))
            Loop Until reply.ToString().EndsWith(vbCrLf)
            Return reply.ToString().TrimEnd(ControlChars.Cr, ControlChars.Lf)
        End Using
    End Function

    ''' <summary>Sends a binary-reply command ("#6nnnnnn" + data) and returns the data.</summary>
    Public Function AskBinary(cmd As String) As Byte()
        Using c = Connect(10000)
            Dim s = c.GetStream()
            Dim b = Encoding.ASCII.GetBytes(cmd & vbCrLf)
            s.Write(b, 0, b.Length)
            ' The 8-byte header is "#6" plus six digits giving the data length. For example,
            ' "#6000072" means 72 bytes follow.
            Dim head = ReadExactly(s, 8)
            Dim text As String = Encoding.ASCII.GetString(head)
            If Not text.StartsWith("#6") Then Throw New Exception("unexpected reply " & text)
            Return ReadExactly(s, Integer.Parse(text.Substring(2)))
        End Using
    End Function

    Private Shared Function ReadExactly(s As Stream, n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim got As Integer = 0
        While got < n
            ' Read may return fewer bytes than asked, so the loop continues until n bytes arrive.
            ' A result of 0 means the peer closed the connection.
            Dim r As Integer = s.Read(buf, got, n - got)
            If r <= 0 Then Throw New EndOfStreamException()
            got += r
        End While
        Return buf
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In m_Processes
            Try
                ' Errors are swallowed per process, so one failure does not stop the rest of the
                ' cleanup or the folder delete.
                If Not p.HasExited Then p.Kill()
                p.WaitForExit(5000)
            Catch
            End Try
        Next
        Try
            ' The whole copied folder is deleted recursively, including appdata.
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
