Imports System.Diagnostics

''' <summary>
''' A fresh folder holding melraZo.exe and stand-in drives (folders named "C:\"), where the console
''' program runs under Mono with its arguments, as a user runs it.
''' </summary>
Public Class ConsoleRun
    Public Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift-JIS")
    Public Shared ReadOnly Comp As String = Environment.MachineName
    Public ReadOnly Folder As String

    Public Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "melraZo_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "melraZo.exe"), Path.Combine(Folder, "melraZo.exe"))
    End Sub

    ''' <summary>Writes a file of the given text below the stand-in drive and returns its path.</summary>
    Public Function AddFile(drive As String, name As String, Optional text As String = "x") As String
        Return Put(Path.Combine(drive & ":\", name), text)
    End Function

    ''' <summary>Writes a file below the run's folder (Shift-JIS) and returns its path.</summary>
    Public Function Put(name As String, Optional text As String = "x") As String
        Dim wkPath As String = Path.Combine(Folder, name)
        Directory.CreateDirectory(Path.GetDirectoryName(wkPath))
        File.WriteAllText(wkPath, text, SJIS)
        Return wkPath
    End Function

    Public Sub WriteIni(logFile As Boolean, Optional keepDays As Integer = 31, Optional dateAdd As Boolean = False, Optional timeAdd As Boolean = False)
        Put("melraZo.exe.ini", "ログファイルの出力:" & logFile & vbCrLf & "ログファイルの保存期間:" & keepDays & vbCrLf &
            "調査結果ファイルの日付あり:" & dateAdd & vbCrLf & "調査結果ファイルの時間あり:" & timeAdd & vbCrLf)
    End Sub

    ''' <summary>Runs the program and returns the log it printed on the console.</summary>
    Public Function Run(ParamArray args() As String) As String
        ' Mono splits the argument line as a shell does, so a backslash is doubled to stay one.
        Dim psi As New ProcessStartInfo("mono", "melraZo.exe " & String.Join(" ", args).Replace("\", "\\")) With {
            .WorkingDirectory = Folder, .UseShellExecute = False, .RedirectStandardOutput = True,
            .StandardOutputEncoding = Text.Encoding.UTF8}
        psi.EnvironmentVariables("LANG") = "C.UTF-8"
        Using p As Process = Process.Start(psi)
            Run = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
    End Function

    ''' <summary>The rows of a list written by the program, each split at its tabs.</summary>
    Public Function ReadCsv(name As String, Optional enc As Text.Encoding = Nothing) As String()()
        Return File.ReadAllLines(Path.Combine(Folder, name), If(enc, SJIS)).Select(Function(l) l.Split(ControlChars.Tab)).ToArray()
    End Function

    Public Function ReadText(name As String) As String
        Return File.ReadAllText(Path.Combine(Folder, name), SJIS)
    End Function

    Public Function Files(folderName As String) As String()
        Return Directory.GetFiles(Path.Combine(Folder, folderName)).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function
End Class
