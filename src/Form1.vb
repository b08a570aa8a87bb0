''' <summary>
''' Finds byte-identical files in one folder, shows them in ListView1 with each duplicate set in its
''' own colour, and sends the checked copies to the Recycle Bin. ComboBox1 holds eight folder slots
''' as "[Fn]_path" items. These are restored from 設定.ini next to the executable, along with the
''' window position and the chosen slot, and saved there again on close. foruda_go turns the chosen
''' slot into foruda, the folder that every file access joins with the row names. A scan runs
''' Button4_Click, then soto(2) on sizes, hassyu for MD5, soto(3) on hashes, kousinbi, irowake and
''' the Button1 auto-check, so only files that share a size are hashed. Long loops call DoEvents and
''' poll the shared canceled flag; an F1–F8 command-line argument sets zidou, which scans, deletes
''' without asking and closes.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Base window title. Auto mode adds a suffix to it, and scan results replace or extend it.
    ''' </summary>
    Dim ver As String = "重複画像カッター3　　ver 3.0"

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '前回終了時の位置へ移動
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\設定.ini") Then

            Dim fls As New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath & "\設定.ini")
            Dim stX As Integer = 0
            Dim stY As Integer = 0

            ' Each line has the form "[key]:value". Splitting on "]:" turns "[X]:100" into "[X"
            ' and "100", so the Case labels keep the opening bracket. Slot lines overwrite
            ' ComboBox1 items 0 to 7, which must already exist. The lines come in the order
            ' form1_FormClosed writes them, so [No] selects a slot only after all folder texts are
            ' back.
            While fls.Peek() > -1
                Dim strx = fls.ReadLine
                Dim str = Split(strx, "]:")(0)
                Select Case str
                    Case "[X"
                        stX = Split(strx, "]:")(1)
                    Case "[Y"
                        stY = Split(strx, "]:")(1)
                    Case "[F1"
                        ComboBox1.Items(0) = "[F1]_" & Split(strx, "]:")(1)
                    Case "[F2"
                        ComboBox1.Items(1) = "[F2]_" & Split(strx, "]:")(1)
                    Case "[F3"
                        ComboBox1.Items(2) = "[F3]_" & Split(strx, "]:")(1)
                    Case "[F4"
                        ComboBox1.Items(3) = "[F4]_" & Split(strx, "]:")(1)
                    Case "[F5"
                        ComboBox1.Items(4) = "[F5]_" & Split(strx, "]:")(1)
                    Case "[F6"
                        ComboBox1.Items(5) = "[F6]_" & Split(strx, "]:")(1)
                    Case "[F7"
                        ComboBox1.Items(6) = "[F7]_" & Split(strx, "]:")(1)
                    Case "[F8"
                        ComboBox1.Items(7) = "[F8]_" & Split(strx, "]:")(1)
                    Case "[No"
                        ' Setting SelectedIndex raises ComboBox1_SelectedIndexChanged, which runs
                        ' foruda_go on the restored slot.
                        ComboBox1.SelectedIndex = Split(strx, "]:")(1)
                End Select
            End While
            ' If the X or Y line is missing, that coordinate stays 0.
            Me.SetDesktopLocation(stX, stY)
            fls.Close()
        Else

            ' With no settings file, slot F1 is selected.
            ComboBox1.SelectedIndex = 0


        End If

        ' Column 0 holds the name and column 1 the date. Size (2), hash (3) and the spare column 4
        ' have width 0: they exist only for comparison, and column 4 stays "" as irowake's
        ' starting value.
        ListView1.View = View.Details
        ListView1.Columns.Add("ファイル名", 164)
        ListView1.Columns.Add("更新日", 120)
        ListView1.Columns.Add("ファイルサイズ", 0)
        ListView1.Columns.Add("ハッシュ値", 0)
        ListView1.Columns.Add("", 0)

        ' The help link is shown only when the help page exists.
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\説明.html") Then
            Label2.Visible = True
        Else
            Label2.Visible = False
        End If

        ' Sets foruda and Button4's state for the slot selected now. If a command-line slot below
        ' differs from it, the SelectedIndexChanged event runs foruda_go again for that slot.
        Call foruda_go()

        ' Only a command line of exactly F1 to F8 picks a slot and turns on zidou; anything else
        ' leaves manual mode.
        Select Case Command()
            Case "F1"
                zidou = True
                ComboBox1.SelectedIndex = 0
            Case "F2"
                zidou = True
                ComboBox1.SelectedIndex = 1
            Case "F3"
                zidou = True
                ComboBox1.SelectedIndex = 2
            Case "F4"
                zidou = True
                ComboBox1.SelectedIndex = 3
            Case "F5"
                zidou = True
                ComboBox1.SelectedIndex = 4
            Case "F6"
                zidou = True
                ComboBox1.SelectedIndex = 5
            Case "F7"
                zidou = True
                ComboBox1.SelectedIndex = 6
            Case "F8"
                zidou = True
                ComboBox1.SelectedIndex = 7
        End Select

        ' Lets Form1_KeyUp receive the F-keys even while a child control has focus.
        Me.KeyPreview = True
        ' Shows the window before an automatic scan, so progress is visible while it runs.
        Me.Show()
        If zidou = True Then
            ' If the slot's folder is missing, foruda_go left Button4 disabled, and auto mode
            ' stops with the form still open.
            If Button4.Enabled = False Then Exit Sub
            Text = ver & "　[自動モード]"
            ' PerformClick runs Button4_Click to the end before returning.
            Call Button4.PerformClick()
            ' Cancelling an automatic scan drops back to manual use instead of deleting.
            If canceled = True Then
                zidou = False
                Text = ver
                Exit Sub
            End If
            ' Button2_Click sees zidou, deletes the auto-checked rows without a prompt and closes.
            ' If nothing was checked, Button2 is disabled, PerformClick does nothing and the next
            ' line closes the form.
            Call Button2.PerformClick()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rewrites 設定.ini in the same key format Form1_Load reads.
    ''' </summary>
    Private Sub form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '設定の記録
        Dim Form1Set As New System.IO.StreamWriter(System.Windows.Forms.Application.StartupPath & "\設定.ini", False)

        Form1Set.WriteLine("[X]:" & Location.X)
        Form1Set.WriteLine("[Y]:" & Location.Y)

        Dim i As Byte
        For i = 1 To 8
            ' Replace strips the slot's own prefix: with i = 3, "[F3]_D:\pics" gives "D:\pics". A
            ' slot whose path no longer exists is not written, so on the next load it keeps
            ' ComboBox1's starting item.
            Dim folder As String = ComboBox1.Items(i - 1).ToString.Replace("[F" & i & "]_", "")
            If System.IO.Directory.Exists(folder) Then Form1Set.WriteLine("[F" & i & "]:" & folder)
        Next i

        Form1Set.WriteLine("[No]:" & ComboBox1.SelectedIndex)

        Form1Set.Close()
    End Sub

#Region "フォルダ選択"
    ''' <summary>
    ''' Rows belong to the previous folder, so they are dropped. With nothing checked, sakujo_botan
    ''' then disables Button2.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ListView1.Items.Clear() '結果クリア
        Button1.Enabled = False
        PictureBox1.BackgroundImage = Nothing '写真を消す
        Call foruda_go()
        Call sakujo_botan()
    End Sub

    ''' <summary>
    ''' Folder of the current slot and results. It is "" whenever the slot has no existing path.
    ''' </summary>
    Dim foruda As String = ""
    ''' <summary>
    ''' Each rejected case leaves foruda empty and Button4 disabled. Button4 is enabled only when
    ''' the parsed folder exists.
    ''' </summary>
    Private Sub foruda_go()
        foruda = ""

        If ComboBox1.SelectedItem = "" Then
            Button4.Enabled = False
            Exit Sub
        ElseIf ComboBox1.SelectedItem.ToString.Contains("[F") = False Then
            Button4.Enabled = False
            Exit Sub
        ElseIf ComboBox1.SelectedItem.ToString.Contains("]_") = False Then
            Button4.Enabled = False
            Exit Sub
        Else
            ' The prefix is built from the index: index 2 gives "[F3]_", so "[F3]_D:\pics" yields
            ' "D:\pics".
            Dim str As String = "[F" & ComboBox1.SelectedIndex + 1 & "]_"

            foruda = ComboBox1.SelectedItem.ToString.Replace(str, "")

            If System.IO.Directory.Exists(foruda) = False Then
                foruda = ""
                Button4.Enabled = False
            Else
                Button4.Enabled = True
            End If
        End If
    End Sub

#End Region

#Region "表示でない場合は削除ボタン制御しない"
    ''' <summary>
    ''' While a scan hides the list, check changes leave Button2 alone. Button1_Click shows the list
    ''' before auto-checking, so those checks do reach sakujo_botan.
    ''' </summary>
    Private Sub ListView1_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If ListView1.Visible = False Then Exit Sub
        Call sakujo_botan()
    End Sub
#End Region

#Region "削除ボタンの制御"
    ''' <summary>
    ''' The delete button is enabled only while at least one row is checked.
    ''' </summary>
    Private Sub sakujo_botan()
        If ListView1.CheckedItems.Count = 0 Then
            Button2.Enabled = False
        Else
            Button2.Enabled = True
        End If
    End Sub
#End Region

#Region "ファンクション入力処理"
    ''' <summary>
    ''' F1–F8 pick slots 0–7. F9 selects a ninth item only if ComboBox1 has one.
    ''' </summary>
    Private Sub Form1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Select Case e.KeyCode
            Case Keys.F1
                ComboBox1.SelectedIndex = 0
            Case Keys.F2
                ComboBox1.SelectedIndex = 1
            Case Keys.F3
                ComboBox1.SelectedIndex = 2
            Case Keys.F4
                ComboBox1.SelectedIndex = 3
            Case Keys.F5
                ComboBox1.SelectedIndex = 4
            Case Keys.F6
                ComboBox1.SelectedIndex = 5
            Case Keys.F7
                ComboBox1.SelectedIndex = 6
            Case Keys.F8
                ComboBox1.SelectedIndex = 7
            Case Keys.F9
                If ComboBox1.Items.Count > 8 Then ComboBox1.SelectedIndex = 8
        End Select
    End Sub
#End Region

#Region "右クリック"
    ''' <summary>
    ''' MouseButtons is the live button state, so only a right press over the combo opens the folder
    ''' menu, and only for an existing folder.
    ''' </summary>
    Private Sub ComboBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox1.MouseDown
        If foruda = "" Then Exit Sub
        If System.IO.Directory.Exists(foruda) Then
            If MouseButtons = Windows.Forms.MouseButtons.Right Then
                ContextMenuStrip2.Show(Cursor.Position.X, Cursor.Position.Y)
            End If
        End If
    End Sub
    Private Sub フォルダを開くToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles フォルダを開くToolStripMenuItem.Click
        ' rundll32 passes the folder path to url.dll's FileProtocolHandler, which opens it in the
        ' shell.
        Shell("rundll32.exe url.dll,FileProtocolHandler " & foruda, vbNormalFocus)
    End Sub


    ''' <summary>
    ''' The file menu appears only when the first selected row's file still exists. That also
    ''' guarantees ファイルを開く finds a selected row.
    ''' </summary>
    Private Sub ListView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDown
        If ListView1.SelectedItems.Count = 0 Then Exit Sub '選択されてない場合は終了
        If MouseButtons = Windows.Forms.MouseButtons.Right Then
            Dim i As Integer = ListView1.SelectedItems(0).Index
            If System.IO.File.Exists(foruda & "\" & ListView1.Items(i).SubItems(0).Text) Then
                ContextMenuStrip1.Show(Cursor.Position.X, Cursor.Position.Y)
            End If
        End If
    End Sub

    Private Sub ファイルを開くToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ファイルを開くToolStripMenuItem.Click
        Dim i As Integer = ListView1.SelectedItems(0).Index
        Dim shell As Object = CreateObject("Shell.Application")

        ' ShellExecute from Shell.Application opens the file with its associated program.
        Call shell.ShellExecute(foruda & "\" & ListView1.Items(i).SubItems(0).Text)
    End Sub


    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\説明.html") Then
            Dim shell As Object = CreateObject("Shell.Application")

            Call shell.ShellExecute(System.Windows.Forms.Application.StartupPath & "\説明.html")
        End If
    End Sub

#End Region

#Region "Ｄ＆Ｄ"
    ''' <summary>
    ''' ListView1 and ComboBox1 share these drop handlers.
    ''' </summary>
    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter, ComboBox1.DragEnter
        'コントロール内にドラッグされたとき実行される
        'ドラッグされているデータがファイルならば、カーソルを変える
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub ListView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ComboBox1.DragDrop, ListView1.DragDrop
        'コントロール内にドロップされたとき実行される
        '渡されたファイル名を取得する
        PictureBox1.BackgroundImage = Nothing
        Text = ver
        ' Only the first dropped path counts. A folder is used as is; a file gives its parent, so
        ' "D:\a\x.jpg" gives "D:\a".
        Dim fn As String() = CType( _
            e.Data.GetData(DataFormats.FileDrop, False), String())

        '1つ目のファイルのフォルダゲト
        If System.IO.Directory.Exists(fn(0)) Then
            foruda = fn(0)
        Else
            foruda = System.IO.Path.GetDirectoryName(fn(0))
        End If

        Dim i As Byte
        ' A slot that already holds this folder is simply selected.
        For i = 1 To 8
            If ComboBox1.Items(i - 1) = "[F" & i & "]_" & foruda Then
                ComboBox1.SelectedIndex = i - 1
                GoTo tyousa
            End If
        Next i

        ' Otherwise the folder goes into the selected slot if it holds no path (no "\"), else into
        ' the first such slot. If all eight hold paths, the selected slot is overwritten.
        If ComboBox1.Items(ComboBox1.SelectedIndex).ToString.Contains("\") = False Then
            ComboBox1.Items(ComboBox1.SelectedIndex) = "[F" & ComboBox1.SelectedIndex + 1 & "]_" & foruda
        Else
            For i = 1 To 8
                If ComboBox1.Items(i - 1).ToString.Contains("\") = False Then
                    ComboBox1.Items(i - 1) = "[F" & i & "]_" & foruda
                    ComboBox1.SelectedIndex = i - 1
                    GoTo tyousa
                End If
            Next i

            '空じゃない場合は入れ替える
            ComboBox1.Items(ComboBox1.SelectedIndex) = "[F" & ComboBox1.SelectedIndex + 1 & "]_" & foruda
        End If

tyousa:
        ' Mono raises no SelectedIndexChanged when the chosen slot's item is replaced, so the folder is
        ' read again here.
        Call foruda_go()
        ' A drop onto an existing folder starts a scan at once.
        If Button4.Enabled Then Call Button4.PerformClick()
    End Sub
#End Region
#Region "調査開始"
    ''' <summary>
    ''' Every step works on ListView1's rows in place. The list is therefore hidden, and the folder
    ''' and scan controls are disabled, until the end.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Text = ver
        ListView1.Items.Clear() '結果クリア
        Button1.Enabled = False
        Button2.Enabled = False
        PictureBox1.BackgroundImage = Nothing '写真を消す

        'フォルダ指定チェック
        If foruda = "" Then
            System.Media.SystemSounds.Beep.Play()
            MessageBox.Show(Me, "調査フォルダを指定してください！")
            Exit Sub
        End If

        '調べるフォルダが存在するか？
        If System.IO.Directory.Exists(foruda) = False Then
            System.Media.SystemSounds.Beep.Play()
            MessageBox.Show(Me, "調査フォルダがありません！")
            Exit Sub
        End If

        '開始
        Me.Cursor = Cursors.WaitCursor
        ListView1.Visible = False
        Button4.Enabled = False
        Button3.Enabled = True
        ' Reset here. The loops below poll it after each DoEvents, which is when a Button3 click
        ' can run.
        canceled = False
        ComboBox1.Enabled = False
        Dim timeA As Date = Now

        'ファイル調査　ゼロバイトは画像ファイルではないのでカット
        Dim files() As String = System.IO.Directory.GetFiles(foruda, "*.*")
        ' Maximum counts every file, zero-byte ones included, because the loop steps once per
        ' file. The same number appears in the title as the file count.
        ProgressBar2.Maximum = files.Length
        ProgressBar2.Value = 0

        For Each f As String In System.IO.Directory.GetFiles( _
            foruda, "*.*")

            If canceled = True Then Exit For
            Dim fileInfo As New System.IO.FileInfo(f)
            If fileInfo.Length <> 0 Then
                ' Row layout: 0 name, 1 date (filled by kousinbi), 2 size as text, 3 hash (filled
                ' by hassyu), 4 always "".
                Dim buff() As String = {System.IO.Path.GetFileName(f), "", CStr(fileInfo.Length), "", ""}
                ListView1.Items.Add(New ListViewItem(buff))
            End If
            ProgressBar2.Value += 1
            Call System.Windows.Forms.Application.DoEvents()
        Next
        ProgressBar2.Value = 0
        '外シンク
        Call soto(2)
        'ハッシュ
        Call hassyu()
        '外シンク
        Call soto(3)

        '更新日
        Call kousinbi()
        '色わけ
        Call irowake()

        ' Has effect only when irowake enabled Button1, that is, when at least one duplicate set
        ' remains.
        Call Button1.PerformClick()
        If ListView1.Items.Count = 0 Then Text = "調査結果：重複ファイルはありません"

        Dim timeB As TimeSpan = Now - timeA
        ' This appends to irowake's "重複：…" title, or to the no-duplicates text. For example, 1234
        ' ms shows as "1.2秒".
        Text = Text & "　　" & ProgressBar2.Maximum & "ファイル　" & ((timeB.TotalMilliseconds) / 1000).ToString("0.0") & "秒"

        System.Media.SystemSounds.Beep.Play()
        If canceled = True Then MessageBox.Show(Me, "処理を中止しました！")
        Me.Cursor = Cursors.Default
        ListView1.Visible = True
        Button4.Enabled = True
        ComboBox1.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads last-write times only for rows that survived both filters.
    ''' </summary>
    Private Sub kousinbi()
        If ListView1.Items.Count = 0 Then Exit Sub

        For i As Integer = 0 To ListView1.Items.Count - 1
            Dim FL As String = Me.foruda & "\" & ListView1.Items.Item(i).SubItems(0).Text
            ListView1.Items.Item(i).SubItems(1).Text = FileDateTime(FL)
        Next i
    End Sub

#End Region

#Region "ハッシュ処理"
    ''' <summary>
    ''' Rows were already cut to shared sizes, so only real candidates are read in full for MD5.
    ''' </summary>
    Private Sub hassyu()
        If ListView1.Items.Count = 0 Then Exit Sub

        Dim fileName As String
        Dim md5crypto As System.Security.Cryptography.MD5CryptoServiceProvider
        Dim strHash As String

        Dim i As Integer
        Dim unread As Boolean = False
        ProgressBar1.Maximum = ListView1.Items.Count
        ProgressBar1.Value = 0
        For i = 0 To ListView1.Items.Count - 1
            If canceled = True Then Exit For 'ファイルのオープンとクローズは以下の間で行う事
            fileName = foruda & "\" & ListView1.Items(i).SubItems(0).Text

            ' A file that cannot be read (locked, or gone since the listing) keeps an empty hash.
            Try
                Using fromFL As New System.IO.FileStream( _
                    fileName, _
                    System.IO.FileMode.Open, _
                    System.IO.FileAccess.Read)

                    md5crypto = New System.Security.Cryptography.MD5CryptoServiceProvider
                    Dim hs As Byte() = md5crypto.ComputeHash(fromFL)

                    md5crypto.Clear()

                    '計算ＯＫ！
                    strHash = System.BitConverter.ToString(hs).Replace("-", "")

                    ' BitConverter gives pairs joined by "-". Removing the dashes leaves 32
                    ' uppercase hex digits, which soto(3) and irowake compare as text.
                    ListView1.Items(i).SubItems(3).Text = strHash
                End Using
            Catch ex As System.IO.IOException
                unread = True
            Catch ex As UnauthorizedAccessException
                unread = True
            End Try
            ProgressBar1.Value += 1
            Call System.Windows.Forms.Application.DoEvents()
        Next i

        ' Rows not reached before cancelling, or whose file could not be read, have an empty hash.
        ' Left in, they would all compare equal in soto(3) and be grouped as duplicates.
        If canceled = True Or unread = True Then
            If ListView1.Items.Count <> 0 Then
                For i = ListView1.Items.Count - 1 To 0 Step -1
                    If ListView1.Items(i).SubItems(3).Text = "" Then ListView1.Items.RemoveAt(i)
                Next i
            End If
            ProgressBar1.Value = 0
            Exit Sub
        End If
        ProgressBar1.Value = 0

    End Sub
#End Region

#Region "１回目のシンク処理"
    ''' <summary>
    ''' Compares the given column: 2 for size, 3 for hash. Afterwards only rows whose value occurs
    ''' at least twice remain; otherwise the list ends empty.
    ''' </summary>
    Private Sub soto(ByVal column As Byte)
        ' The bar only moves during the size pass (column 2).
        ProgressBar3.Maximum = ListView1.Items.Count
        ProgressBar3.Value = 0

        'AからＺ及び昇順降順入れ替えソート
        If ListView1.Items.Count >= 3 Then
            'ソート
            ListView1.ListViewItemSorter = New ListViewItemComparer(column)
            ' Assigning a sorter sorts the list at once, and clearing it stops later changes from
            ' re-sorting. The neighbour tests below need equal values next to each other.
            ListView1.ListViewItemSorter = Nothing

            ' Removes each inner row that differs from both neighbours. Walking down from the end,
            ' a removed row's right neighbour becomes the next row's right neighbour, and after
            ' sorting that is still a different value. For sizes A,B,B,C both B rows stay here;
            ' the end checks below then drop A and C.
            For i = ListView1.Items.Count - 2 To 1 Step -1
                If ListView1.Items(i).SubItems(column).Text <> ListView1.Items(i - 1).SubItems(column).Text And ListView1.Items(i).SubItems(column).Text <> ListView1.Items(i + 1).SubItems(column).Text Then

                    ListView1.Items.RemoveAt(i)
                End If
                If column = 2 Then ProgressBar3.Value += 1
                Call System.Windows.Forms.Application.DoEvents()
            Next i
        End If

        'First追加 ＆　Last追加
        ProgressBar3.Value = 0
        ' First and last rows have only one neighbour, so they are tested separately.
        If ListView1.Items.Count > 1 Then
            If ListView1.Items(0).SubItems(column).Text <> ListView1.Items(1).SubItems(column).Text Then
                ListView1.Items.RemoveAt(0)
            End If
        End If

        If ListView1.Items.Count > 1 Then
            If ListView1.Items(ListView1.Items.Count - 1).SubItems(column).Text <> ListView1.Items(ListView1.Items.Count - 2).SubItems(column).Text Then
                ListView1.Items.RemoveAt(ListView1.Items.Count - 1)
            End If
        End If

        'チェック
        If ListView1.Items.Count <= 1 Then
            ' Fewer than two rows cannot form a pair. For A,B, sorting is skipped, the first-row
            ' check removes A, and the lone B is cleared here.
            ListView1.Items.Clear()
        ElseIf ListView1.Items.Count <= 2 Then
            ' Two rows survive only if they are equal. With more than two, the passes above
            ' already left only paired values.
            If ListView1.Items(0).SubItems(column).Text <> ListView1.Items(1).SubItems(column).Text Then
                ListView1.Items.Clear()
            Else
                '重複あり
            End If
        Else
            '２以上の場合は既におわっている
        End If

    End Sub
#End Region

#Region "色わけ"
    Private Sub irowake()
        Dim groupCount As Byte = 0

        'ソート処理済みなので、重複はビールの飲みすぎで隣り合っている
        If ListView1.Items.Count > 1 Then

            'サイズ順
            ListView1.ListViewItemSorter = New ListViewItemComparer(2)
            'MD5順　ソートあり
            ListView1.ListViewItemSorter = New ListViewItemComparer(3)
            'ビールのみすぎ注意
            ListView1.ListViewItemSorter = Nothing

            ' Button1_Click finds a new set only by a change in BackColor, so each run's colour
            ' must differ from the one before.
            Dim col(6) As Color
            col(0) = Color.FromArgb(255, 210, 255, 255)
            col(1) = Color.FromArgb(255, 255, 210, 210)
            col(2) = Color.FromArgb(255, 255, 255, 190)
            col(3) = Color.FromArgb(255, 220, 220, 255)
            col(4) = Color.FromArgb(255, 255, 220, 180)
            col(5) = Color.FromArgb(255, 230, 255, 220)
            col(6) = Color.FromArgb(255, 255, 230, 255)

            Dim colorIndex As Byte = 0
            groupCount = 0

            If ListView1.Items.Count > 1 Then
                '最後に決めたＭＤ５ｖａｌと次の行の違うならcolorIndexをアップ
                groupCount = 0
                ' Column 4 is always "", so the first row always counts as a new hash. colorIndex then
                ' starts at colour 1 and groupCount at 1.
                Dim md5val As String = ListView1.Items(0).SubItems(4).Text '仮

                ' This relies on the hash sort leaving equal hashes in one run. colorIndex steps
                ' through the seven colours as 1..6, 0, 1..., so neighbouring runs never share a
                ' colour. groupCount counts the runs, i.e. the number of duplicate sets.
                For i As Integer = 0 To (ListView1.Items.Count - 1)
                    If md5val <> ListView1.Items(i).SubItems(3).Text Then
                        md5val = ListView1.Items(i).SubItems(3).Text
                        groupCount += 1
                        If colorIndex = 6 Then
                            colorIndex = 0
                        Else
                            colorIndex += 1
                        End If
                    End If
                    ' Makes the row's BackColor fill every column.
                    ListView1.Items(i).UseItemStyleForSubItems = True 'セルのサブアイテムにも適用
                    ListView1.Items(i).BackColor = col(colorIndex)
                Next i
            End If
        End If

        ' groupCount is zero only when no duplicate set remains. In that case auto-check and
        ' cancel/uncheck are disabled.
        If groupCount <> 0 Then
            Button3.Enabled = True
            Button1.Enabled = True
        Else
            Button3.Enabled = False
            Button1.Enabled = False
        End If
        ' For example, 3 sets in 7 rows gives "重複：3種類（7ファイル）".
        Me.Text = "重複：" & groupCount & "種類（" & ListView1.Items.Count & "ファイル）"
    End Sub

#End Region

#Region "調査中止"

    ''' <summary>
    ''' Shared stop flag. Button3 and a cancelled delete dialog set it; each scan and each delete
    ''' run reset it.
    ''' </summary>
    Dim canceled As Boolean = False
    ''' <summary>
    ''' A running loop sees the flag only at its next DoEvents. With no loop running, the flag stays
    ''' set until the next scan or delete, and the visible effect is that every check is cleared.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        PictureBox1.BackgroundImage = Nothing
        canceled = True
        If ListView1.CheckedItems.Count <> 0 Then
            For i As Integer = 0 To ListView1.Items.Count - 1
                ListView1.Items(i).Checked = False
            Next i
        End If
    End Sub
#End Region

#Region "自動チェック"
    ''' <summary>
    ''' Keeps the first row of each colour run unchecked and checks the rest. Colours c1,c1,c2,c2,c2
    ''' give unchecked, checked, unchecked, checked, checked, so one copy of each set is kept. Black
    ''' as the start value makes row 0 always count as a new run.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ListView1.EndUpdate()
        ListView1.Visible = True
        PictureBox1.BackgroundImage = Nothing
        Dim col0 As Color
        If ListView1.Items.Count > 1 Then
            col0 = Color.Black
            For i As Integer = 0 To ListView1.Items.Count - 1
                If col0 <> ListView1.Items(i).BackColor Then
                    ListView1.Items(i).Checked = False
                    col0 = ListView1.Items(i).BackColor
                Else
                    ListView1.Items(i).Checked = True
                End If
            Next i
        End If
    End Sub

#End Region

#Region "削除"
    ''' <summary>
    ''' Auto mode. The command line or a right button held at click time sets it; Button2 then
    ''' deletes without confirming and closes the form.
    ''' </summary>
    Dim zidou As Boolean = False
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        PictureBox1.BackgroundImage = Nothing
        If MouseButtons = Windows.Forms.MouseButtons.Right Then
            zidou = True
        End If

        If zidou = True Then
            Call sakujo_go()
            Me.Close()
        Else
            ' Manual deletion needs a checked row and a Yes answer; No is the default button.
            If ListView1.CheckedItems.Count = 0 Then Exit Sub
            System.Media.SystemSounds.Beep.Play()
            If MessageBox.Show("選択ファイルをゴミ箱へ移動しますか？", "選択", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Call sakujo_go()
                Me.Text = ver
            End If
        End If
    End Sub

    Private Sub sakujo_go()
        If ListView1.CheckedItems.Count = 0 Then Exit Sub
        ' Refuses any folder whose path contains "C:\Windows"; the match is case-sensitive.
        If foruda.Contains("C:\Windows") Then
            System.Media.SystemSounds.Beep.Play()
            MessageBox.Show(Me, "C:\Windows フォルダです！")
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' The list is disabled so checks cannot change while rows are removed; only Button3 stays
        ' usable.
        ListView1.Enabled = False
        Button4.Enabled = False
        Button1.Enabled = False
        Button2.Enabled = False
        ComboBox1.Enabled = False
        Button3.Enabled = True
        canceled = False

        ProgressBar1.Maximum = ListView1.Items.Count
        ProgressBar1.Value = 0

        ' Walks backwards so RemoveAt does not shift rows not yet visited. A checked row is
        ' removed even when its file is already gone, and kept when its file cannot be removed.
        ' Cancelling the error dialog stops the run as 調査中止 does.
        For i As Integer = ListView1.Items.Count - 1 To 0 Step -1
            If canceled = True Then Exit For '中止ボタンを押された判定

            If ListView1.Items(i).Checked = True Then
                Try
                    If System.IO.File.Exists(foruda & "\" & ListView1.Items(i).SubItems(0).Text) Then
                        ' Sends the file to the Recycle Bin. Shell dialogs appear only on errors,
                        ' and cancelling one raises OperationCanceledException.
                        My.Computer.FileSystem.DeleteFile( _
                            foruda & "\" & ListView1.Items(i).SubItems(0).Text, _
                            Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                            Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin, _
                            Microsoft.VisualBasic.FileIO.UICancelOption.ThrowException)
                    End If
                    ListView1.Items.RemoveAt(i)
                Catch ex As OperationCanceledException
                    canceled = True
                Catch ex As System.IO.IOException
                Catch ex As UnauthorizedAccessException
                End Try
            End If
            ProgressBar1.Value += 1
            Call System.Windows.Forms.Application.DoEvents()
        Next i

        ' Deletion can leave a set with a single row, such as three copies with two deleted.
        ' soto(3) drops such rows, and irowake recolours and recounts the rest.
        ListView1.Enabled = True
        ProgressBar1.Value = 0
        '削除 V.S. 外しんく
        Call soto(3)
        '色わけ
        Call irowake()
        System.Media.SystemSounds.Beep.Play()
        If canceled = True Then MessageBox.Show(Me, "処理を中止しました！")

        Me.Cursor = Cursors.Default
        Button4.Enabled = True
        ComboBox1.Enabled = True
    End Sub
#End Region


    ''' <summary>
    ''' Previews the first selected row's file.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        PictureBox1.BackgroundImage = Nothing
        If ListView1.SelectedItems.Count = 0 Then Exit Sub '選択されてない場合は終了
        Try
            Dim i As Integer = ListView1.SelectedItems(0).Index
            If System.IO.File.Exists(foruda & "\" & ListView1.Items(i).SubItems(0).Text) Then
                Dim gazo As Image = Image.FromFile( _
                    foruda & "\" & ListView1.Items(i).SubItems(0).Text)
                ' Image.FromFile keeps the file locked until disposed. Copying it into a new
                ' Bitmap and disposing the original frees the file, so it can still be deleted.
                PictureBox1.BackgroundImage = New Bitmap(gazo)
                gazo.Dispose()
            End If
        Catch ex As Exception
            ' Files that cannot be loaded as images leave the preview blank.
            PictureBox1.BackgroundImage = Nothing
        End Try
    End Sub

End Class
