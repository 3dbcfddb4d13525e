' The helper's commands, each run as its users run it: Helper.exe as a process with its arguments,
' HOME pointed at a fresh folder, the result read on disk. The stand-in string table makes each
' command its id's number, the program file 606 and the update package 648 beside Helper.exe.
<TestFixture>
Public Class CommandTests

    Private ReadOnly folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly program As String = Path.Combine(folder, "606")
    Private ReadOnly package As String = Path.Combine(folder, "648")
    Private home, shortcut, runValues As String

    <SetUp>
    Public Sub FreshHome()
        home = Path.Combine(Path.GetTempPath(), "home-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(home)
        shortcut = Path.Combine(home, "Desktop", "666.url")
        runValues = Path.Combine(home, ".mono/registry/CurrentUser/software/microsoft/windows/currentversion/run/values.xml")
    End Sub

    <TearDown>
    Public Sub RemoveFiles()
        For Each file In Directory.GetFiles(folder, "6*")
            IO.File.Delete(file)
        Next
        Directory.Delete(home, True)
    End Sub

    ' Runs Helper.exe and hands back what it logged.
    Private Function Run(ParamArray args As String()) As String
        Dim info As New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(folder, "Helper.exe")}.Concat(args).Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardError = True
        info.EnvironmentVariables("HOME") = home
        Using helper = Process.Start(info)
            Dim log = helper.StandardError.ReadToEnd()
            helper.WaitForExit()
            Assert.That(helper.ExitCode, [Is].EqualTo(0))
            Return log
        End Using
    End Function

    ' A script that stands for a program: it adds a line of its arguments to <script>.ran.
    Private Sub WriteScript(path As String)
        IO.File.WriteAllText(path, "#!/bin/sh" & vbLf & "echo ""$@"" >> ""$0.ran""" & vbLf)
        Process.Start("chmod", "+x " & path).WaitForExit()
    End Sub

    ' The lines the script at path has written once it has run.
    Private Function Ran(path As String) As String()
        Dim deadline = DateTime.Now.AddSeconds(10)
        While Not IO.File.Exists(path & ".ran") AndAlso DateTime.Now < deadline
            Threading.Thread.Sleep(100)
        End While
        Threading.Thread.Sleep(300)
        Return IO.File.ReadAllLines(path & ".ran")
    End Function

    <Test>
    Public Sub NoCommandAnd950StartTheProgram()
        WriteScript(program)
        Run()
        Run("950", "a", "b")
        Assert.That(Ran(program), [Is].EqualTo({"", "a b"}))
    End Sub

    <Test>
    Public Sub MissingProgramIsLoggedAndNothingStarts()
        Assert.That(Run("950", "a"), Does.Contain(program))
        Assert.That(IO.File.Exists(program & ".ran"), [Is].False)
    End Sub

    <Test>
    Public Sub Command774RegistersAnd796Unregisters()
        Run("774")
        Assert.That(IO.File.ReadAllText(runValues), Does.Contain("name=""666""").And.Contain("&quot;" & program & "&quot;"))
        Run("898")
        Run("796")
        Assert.That(IO.File.ReadAllText(runValues), Does.Not.Contain("666"))
        Assert.That(IO.File.Exists(shortcut), [Is].False)
    End Sub

    <Test>
    Public Sub Command788DeletesTheSettings()
        Dim settings = Path.Combine(home, ".mono", "registry", "CurrentUser", "software", "666")
        Directory.CreateDirectory(Path.Combine(settings, "window"))
        IO.File.WriteAllText(Path.Combine(settings, "values.xml"), "<values><value name=""a"" type=""string"">b</value></values>")
        Run("788")
        Assert.That(Directory.Exists(settings), [Is].False)
    End Sub

    <Test>
    Public Sub Command898MakesTheShortcutAnd928SetsItsIcon()
        Run("898")
        Assert.That(IO.File.ReadAllLines(shortcut), [Is].EqualTo({"[InternetShortcut]", "URL=file:///" & program, "IconFile=" & program, "IconIndex=0"}))
        Run("928", shortcut)
        Assert.That(IO.File.ReadAllLines(shortcut), [Is].EqualTo({"[InternetShortcut]", "URL=file:///" & program, "IconFile=" & program, "IconIndex=-1"}))
    End Sub

    <Test>
    Public Sub Command928OnNoFileChangesNothing()
        Assert.That(Run("928", shortcut), Does.Contain(shortcut))
        Assert.That(IO.File.Exists(shortcut), [Is].False)
    End Sub

    <Test>
    Public Sub Command812RepairsShortcutAndStartValue()
        Run("812")
        Assert.That(IO.File.Exists(shortcut), [Is].True)
        Assert.That(IO.File.ReadAllText(runValues), Does.Contain("name=""666"""))
    End Sub

    <Test>
    Public Sub Command804RunsThePackageAnd820DeletesIt()
        WriteScript(package)
        Run("804")
        Assert.That(Ran(package), [Is].EqualTo({""}))
        Run("820")
        Assert.That(IO.File.Exists(package), [Is].False)
    End Sub

    <Test>
    Public Sub SilentWindowRunsThePackageOnlyFor868()
        WriteScript(package)
        Dim skin = UpdateWindowTests.MakeSkin(home)
        Run("850", "/notify", skin, "Version 2", "Ready", "Fixes", "1")
        Run("868", "/notify", skin, "Version 2", "Ready", "Fixes", "1")
        Assert.That(Ran(package), [Is].EqualTo({""}))
    End Sub

End Class
