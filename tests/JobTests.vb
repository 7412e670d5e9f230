' Each test drives Form1 as the program shows it; they share the registry and the app folder, so
' they stay in this one class and run one after another.
Public Class JobTests
    Private Shared ReadOnly AppDir As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The trailing separator is trimmed first, because otherwise GetParent would return the app
    ''' folder itself; for example "/a/bin/" becomes "/a/bin", whose parent is "/a", giving
    ''' "/a/DemoAddin.vsto".
    ''' </summary>
    Private Shared ReadOnly Manifest As String = Path.Combine(Directory.GetParent(AppDir.TrimEnd(Path.DirectorySeparatorChar)).FullName, "DemoAddin.vsto")
    Private Shared ReadOnly RepairExe As String = Path.Combine(AppDir, "DeepRepair.exe")
    ''' <summary>
    ''' Both registry paths are opened under HKEY_CURRENT_USER, so the tests need no elevated
    ''' rights.
    ''' </summary>
    Private Const AddinKey As String = "Software\Microsoft\Office\Excel\Addins\DemoAddin"
    Private Const DisabledItems As String = "Software\Microsoft\Office\16.0\Excel\Resiliency\DisabledItems"

    ' Clicks the button and closes each message box from a timer; returns each box's button count.
    Private Shared Function Click(buttonName As String) As List(Of Integer)
        Dim boxes As New List(Of Integer)
        ' PerformClick runs the click handler on this thread, and a message box's modal loop keeps
        ' pumping messages, so the timer can close each box and let the click return.
        Using form As New AddinRepair.Form1(), timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' ToArray takes a snapshot because closing a box changes
                                       ' OpenForms during the loop; the button count tells a
                                       ' one-button notice apart from a two-button question.
                                       For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot form).ToArray()
                                           boxes.Add(box.Controls.OfType(Of Button).Count())
                                           box.Close()
                                       Next
                                   End Sub
            ' The form is shown because PerformClick does nothing on a control that cannot be
            ' selected.
            form.Show()
            timer.Start()
            ' Find searches nested containers too; index 0 throws if no button has that name.
            CType(form.Controls.Find(buttonName, True)(0), Button).PerformClick()
        End Using
        Return boxes
    End Function

    ' A repair program of the test's own that leaves a mark beside itself when started.
    Private Shared Function PlaceRepairProgram() As String
        ' The script touches a file named after itself plus ".ran", so a run leaves
        ' "DeepRepair.exe.ran"; the old mark is deleted so an earlier run cannot pass the check.
        File.WriteAllText(RepairExe, "#!/bin/sh" & vbLf & "touch ""$0.ran""" & vbLf)
        Process.Start("chmod", "+x " & RepairExe).WaitForExit()
        File.Delete(RepairExe & ".ran")
        Return RepairExe & ".ran"
    End Function

    ''' <summary>
    ''' Polls 50 times at 100 ms, so it gives up after about five seconds.
    ''' </summary>
    Private Shared Function WaitFor(file As String) As Boolean
        For i = 1 To 50
            If IO.File.Exists(file) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindow()
        Using app = Process.Start(Path.Combine(AppDir, "AddinRepair.exe"))
            ' WaitForExit returns False if the process is still running after three seconds; the
            ' process is then killed.
            Assert.False(app.WaitForExit(3000))
            app.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub Button1RegistersTheAddinAndClearsDisabledItems()
        ' The empty file is enough for the manifest to exist, and the seeded DisabledItems value
        ' shows whether the key is removed.
        File.WriteAllText(Manifest, "")
        Registry.CurrentUser.CreateSubKey(DisabledItems).SetValue("1", New Byte() {65, 0})
        Try
            Assert.Equal({1}, Click("Button1"))
            Using key = Registry.CurrentUser.OpenSubKey(AddinKey)
                Assert.Equal("DemoAddin", key.GetValue("Description"))
                Assert.Equal("DemoAddin", key.GetValue("FriendlyName"))
                Assert.Equal(RegistryValueKind.DWord, key.GetValueKind("LoadBehavior"))
                Assert.Equal(3, key.GetValue("LoadBehavior"))
                ' Expects the file URL of the manifest with the "|vstolocal" suffix.
                Assert.Equal("file:///" & Manifest & "|vstolocal", key.GetValue("Manifest"))
            End Using
            Assert.Null(Registry.CurrentUser.OpenSubKey(DisabledItems))
        Finally
            File.Delete(Manifest)
            ' Passing False makes the cleanup not throw when the key was never created.
            Registry.CurrentUser.DeleteSubKeyTree(AddinKey, False)
        End Try
    End Sub

    <Fact>
    Public Sub Button1WithoutTheManifestWritesNothing()
        File.Delete(Manifest)
        Registry.CurrentUser.DeleteSubKeyTree(AddinKey, False)
        Assert.Equal({1}, Click("Button1"))
        Assert.Null(Registry.CurrentUser.OpenSubKey(AddinKey))
    End Sub

    <Fact>
    Public Sub Button2StartsTheRepairProgram()
        Dim mark = PlaceRepairProgram()
        Try
            ' A successful launch shows no box, and the process starts asynchronously, so the test
            ' waits for the mark.
            Assert.Empty(Click("Button2"))
            Assert.True(WaitFor(mark))
        Finally
            File.Delete(RepairExe)
            File.Delete(mark)
        End Try
    End Sub

    <Fact>
    Public Sub Button2WithoutTheProgramAsksToDownloadAndStartsNothing()
        File.Delete(RepairExe)
        Assert.Equal({2}, Click("Button2"))
    End Sub

    <Fact>
    Public Sub WithoutConfigNeitherJobRuns()
        Dim config = Path.Combine(AppDir, "config.xml")
        ' The config is moved aside and restored in Finally, so the tests that run after this one
        ' still find it.
        File.Move(config, config & ".off")
        Registry.CurrentUser.DeleteSubKeyTree(AddinKey, False)
        File.WriteAllText(Manifest, "")
        Dim mark = PlaceRepairProgram()
        Try
            Assert.Equal({1}, Click("Button1"))
            Assert.Null(Registry.CurrentUser.OpenSubKey(AddinKey))
            Assert.Equal({1}, Click("Button2"))
            ' This check waits the full five seconds, because no mark should appear.
            Assert.False(WaitFor(mark))
        Finally
            File.Move(config & ".off", config)
            File.Delete(Manifest)
            File.Delete(RepairExe)
        End Try
    End Sub

    <Fact>
    Public Sub DelForbidenBakRemovesOnlyTheAddinsValues()
        Using key = Registry.CurrentUser.CreateSubKey(DisabledItems)
            ' Values are stored as UTF-16 bytes, so the search has to match text inside binary
            ' data.
            key.SetValue("mine", Text.Encoding.Unicode.GetBytes("c:\x\DemoAddin.vsto"), RegistryValueKind.Binary)
            key.SetValue("other", Text.Encoding.Unicode.GetBytes("c:\x\Other.dll"), RegistryValueKind.Binary)
        End Using
        Try
            ' A lower-case name still matches "DemoAddin", and the call should return 1 as a Short
            ' and leave "other" untouched.
            Assert.Equal(1S, New AddinRepair.Form1().DelForbiden_bak("demoaddin"))
            Using key = Registry.CurrentUser.OpenSubKey(DisabledItems)
                Assert.Equal({"other"}, key.GetValueNames())
            End Using
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(DisabledItems, False)
        End Try
    End Sub
End Class
