''' <summary>
''' Registers an Excel VSTO add-in for the current user and clears Excel's disabled-items lists, or
''' launches a separate repair program. Registration reads the add-in name from config.xml and
''' expects the .vsto manifest in the folder above the application folder. It then writes the
''' add-in's Excel Addins registry entry and calls DelForbiden. The repair path reads an executable
''' name from config.xml and starts it from the application folder, offering a download page when it
''' is absent. Both paths stop with a message when the config value comes back empty.
''' </summary>
Public Class Form1

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim AddinName As String = GetAddinName()
        If (AddinName = "") Then
            MsgBox("无法完成，原因：读取配置失败")
            Exit Sub
        End If


        Try
            Dim appDir As String = AppDomain.CurrentDomain.BaseDirectory
            ' Trimming the trailing separator makes GetParent return the folder above the
            ' application folder: C:\App\Repair\ becomes C:\App\Repair, whose parent is C:\App.
            appDir = appDir.TrimEnd(System.IO.Path.DirectorySeparatorChar)
            appDir = IO.Directory.GetParent(appDir).FullName
            Dim manifest As String = IO.Path.Combine(appDir, AddinName & ".vsto")
            If (Not IO.File.Exists(manifest)) Then
                MsgBox("无法完成，原因：没有找到插件程序 " & manifest)
                Exit Sub
            End If

            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
            ' CreateSubKey opens the key when it already exists, so registering again overwrites
            ' the same four values instead of failing.
            Dim subkey As Microsoft.Win32.RegistryKey = key.CreateSubKey("Software\Microsoft\Office\Excel\Addins\" & AddinName, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            subkey.SetValue("Description", AddinName)
            subkey.SetValue("FriendlyName", AddinName)
            ' A DWORD LoadBehavior of 3 tells Office to load the add-in at startup and keep it
            ' loaded.
            subkey.SetValue("LoadBehavior", 3, Microsoft.Win32.RegistryValueKind.DWord)
            ' The |vstolocal suffix makes the VSTO runtime run the add-in from this path rather
            ' than from the ClickOnce cache.
            subkey.SetValue("Manifest", "file:///" & manifest & "|vstolocal")
            subkey.Close()

            Call DelForbiden(AddinName)
            MsgBox("已重新注册插件。 请重启Excel")
        Catch ex As Exception
            MsgBox("注册插件出错：" & Err.Description)
        End Try
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Any error below is skipped silently, so a failed Process.Start produces no message.
        On Error Resume Next

        Dim RepairExe As String = GetRepairExeName()

        If (RepairExe = "") Then
            MsgBox("无法完成，原因：读取配置失败")
            Exit Sub
        End If


        Dim appDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Unlike the manifest, the repair executable is looked for in the application folder
        ' itself, not its parent.
        Dim repairExePath As String = IO.Path.Combine(appDir, RepairExe)

        If (Not IO.File.Exists(repairExePath)) Then
            If (MsgBox("没有找到修复程序,是否马上下载修复程序? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                Process.Start("http://www.addin-studio.example/WebService/app.aspx?action=needEnvSetup")
            End If

            Exit Sub
        End If
        Diagnostics.Process.Start(repairExePath)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Diagnostics.Process.Start("http://www.addin-studio.example")
    End Sub


    ''' <summary>
    ''' For each listed Office version that has a Resiliency\DisabledItems key under the current
    ''' user, deletes that whole key, removing every item Excel disabled.
    ''' </summary>
    Function DelForbiden(ByVal addinName As String) As Int16
        On Error Resume Next
        Dim nCount As Integer = 0

        Dim vers As String()
        vers = New String() {"12.0", "14.0", "15.0", "16.0"}

        Dim ver As String

        For Each ver In vers
            Dim regk As Microsoft.Win32.RegistryKey
            regk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & ver & "\Excel\Resiliency\DisabledItems")
            If regk Is Nothing Then
                Continue For
            End If

            ' The read-only handle only tests for presence. The parent is reopened writable
            ' because DeleteSubKey needs write access on it.
            regk.Close()
            Dim keydi As Microsoft.Win32.RegistryKey
            keydi = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & ver & "\Excel\Resiliency", True)
            keydi.DeleteSubKey("DisabledItems")
            keydi.Close()
            keydi = Nothing
        Next
        Return nCount


    End Function

    ''' <summary>
    ''' Scans each DisabledItems value, decodes its binary data as UTF-16 and deletes only values
    ''' whose text contains the add-in name, compared in lower case. It returns how many values it
    ''' deleted.
    ''' </summary>
    Function DelForbiden_bak(ByVal addinName As String) As Int16
        On Error Resume Next
        Dim nCount As Integer = 0


        Dim vers As String()
        vers = New String() {"12.0", "14.0", "15.0", "16.0"}

        Dim sValueNames As String()
        Dim ver As String


        Dim sAddin As String
        sAddin = addinName
        sAddin = sAddin.ToLower()

        For Each ver In vers
            Dim regk As Microsoft.Win32.RegistryKey
            regk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & ver & "\Excel\Resiliency\DisabledItems", True)
            If regk Is Nothing Then
                Continue For
            End If

            sValueNames = regk.GetValueNames()
            If sValueNames Is Nothing Then
                Continue For
            End If


            Dim v As String
            For Each v In sValueNames
                Dim bt As Byte()
                bt = regk.GetValue(v)

                Dim sv As String
                sv = System.Text.Encoding.Unicode.GetString(bt)
                If sv.ToLower().IndexOf(sAddin) >= 0 Then
                    regk.DeleteValue(v)
                    nCount = nCount + 1


                End If

            Next
            regk.Close()
        Next
        Return nCount


    End Function
End Class
