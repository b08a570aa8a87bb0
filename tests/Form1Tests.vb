Imports System.Reflection

' Drives the real Form1 through its buttons, keys, drops and answers to its message boxes.
' 設定.ini and 説明.html go where the program looks: Application.StartupPath, here the test host's folder.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own empty folder, made unique by a new Guid, so a scan sees only the
    ''' files that test writes.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    ''' <summary>
    ''' Form1 reads and writes its settings at this path, so the constructor and Dispose delete it
    ''' and each test starts either with no settings or with what Start writes.
    ''' </summary>
    Private ReadOnly ini As String = Path.Combine(Application.StartupPath, "設定.ini")
    Private form As Form1

    Public Sub New()
        Directory.CreateDirectory(dir)
        File.Delete(ini)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing first lets Form1's close handler write its settings, and the ini is deleted only
        ' after that so the written file does not outlive the test.
        If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Close()
        File.Delete(ini)
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>a1-a3 and b1-b2 are copies; c has a's size but not its content, d a size of its own, z1 and z2 zero bytes.</summary>
    Private Sub MakeFiles()
        ' Sizes are a 4 bytes, b 2, c 4, d 6 and z 0, so a scan of these nine files should report
        ' two groups holding five files.
        For Each n In {"a1.jpg", "a2.jpg", "a3.jpg"} : File.WriteAllText(Path.Combine(dir, n), "aaaa") : Next
        For Each n In {"b1.jpg", "b2.jpg"} : File.WriteAllText(Path.Combine(dir, n), "bb") : Next
        File.WriteAllText(Path.Combine(dir, "c.jpg"), "cccc")
        File.WriteAllText(Path.Combine(dir, "d.jpg"), "dddddd")
        File.WriteAllText(Path.Combine(dir, "z1"), "")
        File.WriteAllText(Path.Combine(dir, "z2"), "")
    End Sub

    ''' <summary>
    ''' Passing Nothing leaves no ini, so the form starts from its defaults; the form is kept in a
    ''' field so Dispose can close it.
    ''' </summary>
    Private Function Start(ByVal settings As String) As Form1
        If settings IsNot Nothing Then File.WriteAllText(ini, settings)
        form = New Form1
        form.Show()
        Return form
    End Function

    ''' <summary>Starts with folder in slot F1 and clicks 「2、調査開始」.</summary>
    Private Function Scan(ByVal folder As String) As Form1
        ' The settings put the folder in slot F1 and choose index 0, and the click runs the whole
        ' scan before PerformClick returns.
        Start("[F1]:" & folder & vbCrLf & "[No]:0").Button4.PerformClick()
        Return form
    End Function

    Private Function Scanned() As Form1
        MakeFiles()
        Return Scan(dir)
    End Function

    ''' <summary>Answers every message box shown during act with answer, and returns their texts.</summary>
    Private Function Answering(ByVal answer As DialogResult, ByVal act As Action) As String
        Dim said As String = ""
        ' This WinForms timer ticks on the UI thread, so it still fires while act is blocked
        ' inside a modal message box's loop.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       ' The message box text is read from a private field through
                                       ' reflection, and each text ends with vbLf, which is why
                                       ' the expected strings end with vbLf.
                                       said &= f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f) & vbLf
                                       ' Setting DialogResult closes the modal box and makes it
                                       ' return answer; Exit For handles at most one box per tick.
                                       f.DialogResult = answer
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        act()
        ' Stopping after act returns keeps the timer from answering boxes that a later step shows.
        t.Stop()
        Return said
    End Function

    Private Shared Sub Raise(ByVal target As Control, ByVal name As String, ByVal e As EventArgs)
        ' GetMethod matches on the runtime type of e, so e must be exactly the parameter type of
        ' the protected On method, such as KeyEventArgs or DragEventArgs.
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    Private Function Names(ByVal checkedOnes As Boolean) As String
        ' The names of either the ticked or the unticked rows, sorted and joined with commas, so
        ' the results compare as one string.
        Return String.Join(",", From it As ListViewItem In form.ListView1.Items Where it.Checked = checkedOnes Order By it.Text Select it.Text)
    End Function

    <Fact>
    Public Sub Start_RestoresSettingsOrPicksF1()
        Start(Nothing)
        ' With no settings slot 0 is chosen, and the scan button stays off because that slot holds
        ' no folder.
        Assert.Equal(0, form.ComboBox1.SelectedIndex)
        Assert.False(form.Button4.Enabled)
        form.Close()

        ' The [Q] line is not a known key, and the test expects the form to load anyway; slot
        ' items show as "[F2]_" followed by the folder.
        Start("[X]:30" & vbCrLf & "[Y]:40" & vbCrLf & "[Q]:skip" & vbCrLf & "[F2]:" & dir & vbCrLf & "[No]:1")
        Assert.Equal(New Drawing.Point(30, 40), form.Location)
        Assert.Equal("[F2]_" & dir, form.ComboBox1.Items(1))
        Assert.Equal(1, form.ComboBox1.SelectedIndex)
        Assert.True(form.Button4.Enabled)
    End Sub

    <Fact>
    Public Sub Close_WritesPositionExistingSlotsAndChoice()
        Start("[X]:30" & vbCrLf & "[Y]:40" & vbCrLf & "[F1]:" & dir & vbCrLf & "[F3]:" & dir & "-gone" & vbCrLf & "[No]:2")
        form.Close()
        ' The F3 folder does not exist, so it is not written back, while position, F1 and the
        ' chosen index are.
        Assert.Equal({"[X]:30", "[Y]:40", "[F1]:" & dir, "[No]:2"}, File.ReadAllLines(ini))
    End Sub

    <Fact>
    Public Sub FunctionKeys_ChooseSlotAndEnableScan()
        Start("[F2]:" & dir & vbCrLf & "[No]:0")
        Raise(form, "OnKeyUp", New KeyEventArgs(Keys.F2))
        Assert.Equal(1, form.ComboBox1.SelectedIndex)
        Assert.True(form.Button4.Enabled)
        ' F8 chooses index 7, an empty slot, so scanning turns off; F9 then leaves the choice at
        ' 7.
        Raise(form, "OnKeyUp", New KeyEventArgs(Keys.F8))
        Assert.Equal(7, form.ComboBox1.SelectedIndex)
        Assert.False(form.Button4.Enabled)
        Raise(form, "OnKeyUp", New KeyEventArgs(Keys.F9))
        Assert.Equal(7, form.ComboBox1.SelectedIndex)
    End Sub

    <Fact>
    Public Sub DroppedFile_FillsSlotAndScansItsFolder()
        MakeFiles()
        Start(Nothing)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {Path.Combine(dir, "c.jpg")})
        ' Dropping a file puts its parent folder into the slot and scans it, which gives the five
        ' duplicate rows.
        Raise(form.ListView1, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal("[F1]_" & dir, form.ComboBox1.Items(0))
        Assert.Equal(5, form.ListView1.Items.Count)

        ' A dotted folder name is still a folder.
        Dim dotted = Path.Combine(dir, "pics.v2")
        Directory.CreateDirectory(dotted)
        For Each n In {"p1.jpg", "p2.jpg"} : File.WriteAllText(Path.Combine(dotted, n), "pp") : Next
        data = New DataObject(DataFormats.FileDrop, New String() {dotted})
        ' The dropped folder has a dot in its name, and p1 and p2 match, so the expected result is
        ' two rows.
        Raise(form.ListView1, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal("[F1]_" & dotted, form.ComboBox1.Items(0))
        Assert.Equal(2, form.ListView1.Items.Count)
    End Sub

    <Fact>
    Public Sub Scan_KeepsSizeAndHashDuplicatesColoursAndTicksThem()
        Scanned()
        Assert.StartsWith("重複：2種類（5ファイル）　　9ファイル", form.Text)
        ' In each group the first file by name stays unticked and the rest are ticked.
        Assert.Equal("a2.jpg,a3.jpg,b2.jpg", Names(True))
        Assert.Equal("a1.jpg,b1.jpg", Names(False))
        Dim rows = form.ListView1.Items.Cast(Of ListViewItem)().ToList()
        ' Column 1 holds FileDateTime of the file as text.
        Assert.All(rows, Sub(r) Assert.Equal(FileDateTime(Path.Combine(dir, r.Text)).ToString(), r.SubItems(1).Text))
        Assert.Equal(2, rows.Select(Function(r) r.BackColor).Distinct().Count())
        ' There are two colours, and the rows of one colour share one MD5 in column 3, so each
        ' group gets a single colour.
        Assert.All(rows, Sub(r) Assert.Equal(rows.Where(Function(o) o.BackColor = r.BackColor).Select(Function(o) o.SubItems(3).Text).Distinct().Count(), 1))
    End Sub

    <Fact>
    Public Sub Scan_ReportsNoDuplicatesMissingFolderAndSkipsALockedFile()
        ' x and y have the same size but different content, so the hash comparison drops them.
        File.WriteAllText(Path.Combine(dir, "x.jpg"), "xx")
        File.WriteAllText(Path.Combine(dir, "y.jpg"), "yy")
        Scan(dir)
        Assert.StartsWith("調査結果：重複ファイルはありません　　2ファイル", form.Text)
        Assert.Equal(0, form.ListView1.Items.Count)

        Directory.Delete(dir, True)
        Assert.Equal("調査フォルダがありません！" & vbLf, Answering(DialogResult.OK, AddressOf form.Button4.PerformClick))
        Directory.CreateDirectory(dir)

        MakeFiles()
        ' With FileShare.None on a1, the scan cannot read it, so the a group becomes a2 and a3 and
        ' a2 is left unticked.
        Using New FileStream(Path.Combine(dir, "a1.jpg"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            form.Button4.PerformClick()
        End Using
        Assert.Equal("a2.jpg,b1.jpg", Names(False))
        Assert.Equal("a3.jpg,b2.jpg", Names(True))
        Assert.True(form.Button4.Enabled)
    End Sub

    <Fact>
    Public Sub CancelButton_UnticksEveryRow()
        Scanned().Button3.PerformClick()
        Assert.Equal("", Names(True))
    End Sub

    <Fact>
    Public Sub AutoCheck_TicksAllButFirstOfEachGroup()
        ' Button3 unticks every row first, so Button1 alone has to restore the all-but-first
        ' ticks.
        Scanned().Button3.PerformClick()
        form.Button1.PerformClick()
        Assert.Equal("a2.jpg,a3.jpg,b2.jpg", Names(True))
    End Sub

    <Fact>
    Public Sub Delete_AsksThenRemovesTickedFilesAndRegroups()
        Scanned()
        Answering(DialogResult.No, AddressOf form.Button2.PerformClick)
        Assert.True(File.Exists(Path.Combine(dir, "a2.jpg")))

        Assert.Equal("選択ファイルをゴミ箱へ移動しますか？" & vbLf, Answering(DialogResult.Yes, AddressOf form.Button2.PerformClick))
        ' Only the ticked a2, a3 and b2 are gone; the remaining files are all unique, so the list
        ' ends up empty and Delete turns off.
        Assert.Equal({"a1.jpg", "b1.jpg", "c.jpg", "d.jpg", "z1", "z2"}, Directory.GetFiles(dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.Equal(0, form.ListView1.Items.Count)
        Assert.False(form.Button2.Enabled)
    End Sub

    <Fact>
    Public Sub Delete_RefusesCWindowsAndKeepsAFileItCannotRemove()
        ' The folder string ends in \C:\Windows, and Delete refuses it with a second box after the
        ' confirmation, leaving both files in place.
        Dim win = Path.Combine(dir, "C:", "Windows")
        Directory.CreateDirectory(win)
        File.WriteAllText(Path.Combine(win, "a1.jpg"), "aaaa")
        File.WriteAllText(Path.Combine(win, "a2.jpg"), "aaaa")
        Scan(dir & "\C:\Windows")
        Assert.Equal("選択ファイルをゴミ箱へ移動しますか？" & vbLf & "C:\Windows フォルダです！" & vbLf, Answering(DialogResult.Yes, AddressOf form.Button2.PerformClick))
        Assert.Equal(2, Directory.GetFiles(win).Length)

        form.Close()
        Dim a2 = Path.Combine(dir, "a2.jpg")
        Scanned()
        ' chattr +i makes a2 impossible to remove, and the Finally clears the flag so Dispose can
        ' delete the folder.
        Process.Start("chattr", "+i " & a2).WaitForExit()
        Try
            Answering(DialogResult.Yes, AddressOf form.Button2.PerformClick)
        Finally
            Process.Start("chattr", "-i " & a2).WaitForExit()
        End Try
        Assert.True(File.Exists(a2))
        Assert.False(File.Exists(Path.Combine(dir, "a3.jpg")))
        ' a3 is removed while a2 stays listed and ticked, and the list and scan button come back
        ' on.
        Assert.Equal("a2.jpg", Names(True))
        Assert.True(form.ListView1.Enabled AndAlso form.Button4.Enabled)
    End Sub

    <Fact>
    Public Sub AutoMode_ScansDeletesAndCloses()
        MakeFiles()
        Dim exeDir = Path.Combine(dir, "exe")
        Directory.CreateDirectory(exeDir)
        ' The program and its System assemblies are copied to their own folder, so the child
        ' process uses the 設定.ini placed beside them.
        For Each f In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If Path.GetFileName(f).StartsWith("3.") OrElse Path.GetFileName(f).StartsWith("System.") Then File.Copy(f, Path.Combine(exeDir, Path.GetFileName(f)))
        Next
        File.WriteAllText(Path.Combine(exeDir, "設定.ini"), "[F2]:" & dir & vbCrLf & "[No]:0")
        ' Run with the argument F2, the program is expected to scan slot F2, delete the duplicates
        ' and exit; if it is still running after 60 seconds it is killed and the test fails.
        Using p = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(exeDir, "3.exe") & """ F2") With {.UseShellExecute = False})
            If Not p.WaitForExit(60000) Then p.Kill() : Assert.True(False, "auto mode did not close")
        End Using
        Assert.Equal({"a1.jpg", "b1.jpg", "c.jpg", "d.jpg", "exe", "z1", "z2"}, Directory.GetFileSystemEntries(dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        ' On exit the program saves index 1, which is slot F2.
        Assert.Contains("[No]:1", File.ReadAllLines(Path.Combine(exeDir, "設定.ini")))
    End Sub

    <Fact>
    Public Sub OpenFile_HandsTheRowsFileToTheShell()
        Scanned().ListView1.Items(0).Selected = True
        ' The menu item sends the folder path, a backslash and the row's name to ShellExecute,
        ' whose printed line is then captured.
        Assert.Equal("ShellExecute: " & dir & "\" & form.ListView1.Items(0).Text, Printed(AddressOf form.ファイルを開くToolStripMenuItem.PerformClick))
    End Sub

    <Fact>
    Public Sub HelpIcon_ShowsAndOpensTheHelpPage()
        Dim help = Path.Combine(Application.StartupPath, "説明.html")
        ' The help page is copied beside Application.StartupPath, and the Finally removes it even
        ' when an assert fails.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "説明.html"), help, True)
        Try
            Start(Nothing)
            Assert.True(form.Label2.Visible)
            Assert.Equal("ShellExecute: " & Application.StartupPath & "\説明.html", Printed(Sub() Raise(form.Label2, "OnClick", EventArgs.Empty)))
        Finally
            File.Delete(help)
        End Try
    End Sub

    Private Shared Function Printed(ByVal act As Action) As String
        ' Console.Out is restored in the Finally even if act throws, and the trailing newline is
        ' trimmed before comparison.
        Dim was = Console.Out
        Dim out As New StringWriter
        Console.SetOut(out)
        Try
            act()
        Finally
            Console.SetOut(was)
        End Try
        Return out.ToString().TrimEnd()
    End Function
End Class
