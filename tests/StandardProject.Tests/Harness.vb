' Test helper: runs the program in a process of its own (closing the form ends the process with
' End), restarts the directory stand-in with its data, and reads the directory.
Imports System.Diagnostics
Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Harness
    Public ReadOnly Server As String = If(Environment.GetEnvironmentVariable("ADSI_SERVER"), "127.0.0.1:3890")
    Public Const Testing As String = "OU=Testing,OU=Company,OU=Users,OU=Org,DC=corp,DC=example"
    Public Const ReadOnlyOu As String = "OU=ReadOnly,OU=Company,OU=Users,OU=Org,DC=corp,DC=example"

    Public Function UserPath(ByVal cn As String, Optional ByVal ou As String = Testing) As String
        Return "LDAP://" & Server & "/CN=" & cn & "," & ou
    End Function

    ' Starts the program with the command line, plays the script and returns what it printed.
    Public Function RunForm(ByVal commandLine As String, ByVal script As String) As String()
        Dim start As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StandardProject.Tests.exe") & """ " & commandLine) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("FORM_SCRIPT") = script
        Using driver As Process = Process.Start(start)
            Dim output As String = driver.StandardOutput.ReadToEnd()
            driver.WaitForExit()
            Return output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    Public Function Value(ByVal output As String(), ByVal name As String) As String
        Return output.First(Function(l) l.StartsWith(name & "=")).Substring(name.Length + 1)
    End Function

    Public Function Values(ByVal output As String(), ByVal name As String) As String()
        Return output.Where(Function(l) l.StartsWith(name & "=")).Select(Function(l) l.Substring(name.Length + 1)).ToArray()
    End Function

    ' Gives every test the directory's data as shipped.
    Public Sub ResetDirectory()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(folder, "stubs"))
            folder = Path.GetDirectoryName(folder.TrimEnd("/"c))
        End While
        Dim start As New ProcessStartInfo("bash", Path.Combine(folder, "stubs/directory/start.sh") & " " & Server.Split(":"c)(1)) With {.UseShellExecute = False}
        Using script As Process = Process.Start(start)
            script.WaitForExit()
            Assert.Equal(0, script.ExitCode)
        End Using
    End Sub

    ' An attribute's values in the directory, none when it is not set.
    Public Function Stored(ByVal cn As String, ByVal attribute As String, Optional ByVal ou As String = Testing) As String()
        Try
            Return CType(GetObject(UserPath(cn, ou)).GetEx(attribute), Object()).Select(Function(v) CStr(v)).ToArray()
        Catch ex As Runtime.InteropServices.COMException
            Return New String() {}
        End Try
    End Function
End Module
