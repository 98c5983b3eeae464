' Finds installs of an application started through ugraf.exe and appends this program's startup
' folder to the custom_dirs.dat file of each install the user selects. On load, once the key file
' check passes, it scans shortcut files in a fixed set of folders. Shortcuts dropped onto the
' runtime listbox run the same scan on the dropped files. Both scans resolve each .lnk through
' GetLnkFileInfo, derive the menus file path, skip duplicates and versions of 7 or below, and fill
' the parallel arrays counted by n. They then sort by version and show the results in
' CheckedListBox1, where Button1_Click reads the checks by index.
Imports System.IO
Imports IWshRuntimeLibrary

Public Class Form1

    ''' <summary>
    ''' Also read by Button1_Click through its own local copy; it is the line written into each
    ''' custom_dirs.dat.
    ''' </summary>
    Private startupPath As String
    ''' <summary>
    ''' dat(i), banben(i) and banbenhao(i) describe the same install. Only slots 0 to n-1 are valid.
    ''' </summary>
    Private dat(99) As String
    ''' <summary>
    ''' ProductVersion text as reported by the target executable, shown after the list prefix.
    ''' </summary>
    Private banben(99) As String
    ''' <summary>
    ''' Numeric form of banben from Val, used only as the sort key.
    ''' </summary>
    Private banbenhao(99) As Double '存放版本号
    Private btemp As Double
    ''' <summary>
    ''' Folders scanned on load: slots 0 to 19 are filled, and the loop bound comes from lenth after
    ''' the last assignment.
    ''' </summary>
    Private ml(99) As String ' 文件路径列表
    ''' <summary>
    ''' Shared scratch: holds the candidate custom_dirs.dat path and also serves as the string swap
    ''' slot while sorting.
    ''' </summary>
    Private temp As String
    ''' <summary>
    ''' Target path of the shortcut currently being examined, also the file whose version is read.
    ''' </summary>
    Private tempp As String
    ''' <summary>
    ''' Receives the last line read from the key file.
    ''' </summary>
    Private key As String
    ''' <summary>
    ''' Shared by load and drop, so a drop adds to what the load scan found rather than starting
    ''' over.
    ''' </summary>
    Private n As Integer ' 兼容版本组数
    ''' <summary>
    ''' Returns the target of a .lnk file, or "" when the extension is not lnk in any letter case or
    ''' the shortcut cannot be read. Example: "D:\a\b.LNK" gives "LNK", which lowercases to "lnk"
    ''' and passes.
    ''' </summary>
    Public Function GetLnkFileInfo(ByVal LnkFilePath As String) As String
        Dim len As Integer
        len = LnkFilePath.LastIndexOf(".") ' 查找扩展名的起始位置
        Dim ExpandName As String
        ExpandName = LnkFilePath.Substring(len + 1) ' 取得扩展名
        If ExpandName.ToLower <> "lnk" Then ' 有的有大写
            Return "" ' 返回空 不是Lnk的快捷方式
        End If

        Dim objShell As IWshRuntimeLibrary.IWshShell_Class
        Dim objLink As IWshRuntimeLibrary.IWshShortcut
        Try
            ' Any failure in creating the shell object or in reading the link returns "", which
            ' callers reject by length.
            objShell = New IWshRuntimeLibrary.IWshShell_Class
            ' CreateShortcut on an existing .lnk loads its stored properties, so TargetPath below
            ' reflects the shortcut on disk.
            objLink = objShell.CreateShortcut(LnkFilePath)
            objShell = Nothing
            LnkFilePath = objLink.TargetPath

        Catch ex As System.Exception
            LnkFilePath = ""

        End Try
        Return LnkFilePath

    End Function
    ''' <summary>
    ''' Runs the load-time scan on dropped files, appending new installs from slot n onward and then
    ''' re-sorting and rebuilding the whole list.
    ''' </summary>
    Private Sub LB_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim lenth1, i, j, k As Integer
        Dim lenth As Long
        Dim temppp As String
        Dim vInfo As System.Diagnostics.FileVersionInfo
        Dim pVersion As String
        Dim bv As Double
        For Each temppp In e.Data.GetData(DataFormats.FileDrop)
            lenth1 = temppp.Length
            If lenth1 > 4 Then '检测是不是快捷方式
                ' Mid is 1-based, so this takes the last four characters. For "C:\x.lnk" (length
                ' 8), Mid(s, 5, 4) is ".lnk". This test is case-sensitive, unlike the one in
                ' GetLnkFileInfo.
                If Mid(temppp, lenth1 - 3, 4) = ".lnk" Then
                    tempp = GetLnkFileInfo(LTrim(RTrim(temppp))) '取得目标文件
                    lenth1 = tempp.Length
                    If lenth1 > 9 Then
                        If Mid(tempp, lenth1 - 8, 9) = "ugraf.exe" Then
                            If Mid(tempp, lenth1 - 14, 15) = "NXBIN\ugraf.exe" Then
                                temp = Mid(tempp, 1, lenth1 - 15) & "ugii\menus\custom_dirs.dat"
                            Else
                                temp = Mid(tempp, 1, lenth1 - 9) & "menus\custom_dirs.dat"
                            End If
                            ' An install is kept only if its menus file already exists, since the
                            ' installer edits that file and never creates it.
                            If My.Computer.FileSystem.FileExists(temp) Then ' if file exists
                                ' lenth1 is reused as a duplicate flag. The comparison is exact,
                                ' so paths differing only in letter case count as distinct.
                                lenth1 = 0
                                For lenth = 0 To n - 1
                                    If dat(lenth) = temp Then
                                        lenth1 = 1 ' 重复了
                                    End If
                                Next
                                If lenth1 = 0 Then
                                    ' dat(n) is written before the version test. When the version
                                    ' is rejected n does not advance, so the next candidate
                                    ' overwrites that slot.
                                    dat(n) = temp
                                    vInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(tempp) ' 获取版本号（该文件显示给用户的版本号信息）
                                    pVersion = vInfo.ProductVersion
                                    bv = Val(pVersion)
                                    If bv > 7 Then
                                        banbenhao(n) = bv
                                        banben(n) = pVersion
                                        n += 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' 版本号从小到大排序
        If n > 1 Then
            ' dat, banben and banbenhao must be swapped together. List index i later selects
            ' dat(i) when writing.
            For i = 0 To n - 2
                For j = i + 1 To n - 1
                    If banbenhao(j) < banbenhao(i) Then
                        btemp = banbenhao(j)
                        banbenhao(j) = banbenhao(i)
                        banbenhao(i) = btemp
                        temp = banben(j)
                        banben(j) = banben(i)
                        banben(i) = temp
                        temp = dat(j)
                        dat(j) = dat(i)
                        dat(i) = temp
                    End If
                Next
            Next
        End If
        ' Rebuilding from slot 0 keeps list item k aligned with dat(k), which Button1_Click relies
        ' on.
        CheckedListBox1.Items.Clear()
        If n > 0 Then

            '显示扫描情况
            For k = 0 To n - 1
                CheckedListBox1.Items.Add("UG NX " & banben(k))
                CheckedListBox1.SetItemChecked(k, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Setting a non-None effect is what lets the listbox accept the drop and raise DragDrop.
    ''' </summary>
    Private Sub LB_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        '设置拖放样式
        e.Effect = DragDropEffects.Link
    End Sub

    ''' <summary>
    ''' With On Error Resume Next, a failing statement such as listing a folder that does not exist
    ''' does not stop loading. Execution continues with the following statement.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        On Error Resume Next
        Label1.ForeColor = Color.Blue
        Label2.ForeColor = Color.Blue
        CheckedListBox1.Items.Clear()
        RadioButton2.Checked = True
        ' Stays disabled until RadioButton1 is chosen, through the RadioButton2 change handler.
        Button1.Enabled = False
        TextBox1.Text = "  安装协议" & vbCrLf & "1.本插件分企业版和个人版，如果使用不当给你带来的一切损失自行承担。" & vbCrLf & "2.本插件版权归开发者梅雷所有。" & vbCrLf
        Dim lenth As Long
        Dim lenth1 As Integer
        Dim i As Long
        ' Created at runtime and docked to fill the form so files can be dropped anywhere on it.
        ' The designer controls are not drop targets.
        Dim LB As New ListBox
        With LB   '设置窗体可以自由拖放文件
            .Dock = DockStyle.Fill '通知listbox与控件所在的区域对齐，填充整个客户端区域。所有外边距都将被忽略。
            .AllowDrop = True '获取或设置一个值，该值指示控件是否可以接受用户拖放到它上面的数据。   控件可以接受由操作支持的数据，然后允许执行该操作。控件应该进行处理以确定它将接受的格式类型。
            AddHandler .DragEnter, AddressOf LB_DragEnter ' .DragEnter当控件上发生单击拖放操作，并且拖到控件边界时发生，它仅在  AllowDrop  属性设置为  true（在 Visual Basic 中为 True）时，才可能引发。相关文章：AddHandler   语句。用于添加事件处理程序。
            AddHandler .DragDrop, AddressOf LB_DragDrop '.DragDrop当使用拖放操作时，如果该操作在控件上完成，而该控件的  AllowDrop  属性被设置为  true  或   True，并且拖动操作没有被目标中已拖动的数据和效果目标中返回的效果禁止，则发生。
        End With
        Me.Controls.Add(LB)
        key = ""
        n = 0
        startupPath = Application.StartupPath '获取软件的启动路径
        ml(0) = startupPath

        ml(1) = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        ml(2) = Environment.GetFolderPath(Environment.SpecialFolder.CommonStartMenu)
        ' C:\Documents and Settings\All Users\「开始」菜单 当前登录用户所共享的「开始」菜单文件夹。

        ml(3) = Environment.GetFolderPath(Environment.SpecialFolder.CommonPrograms)
        ' C:\Documents and Settings\All Users\「开始」菜单\程序,当前登录用户所共享的「开始」菜单\程序文件夹

        ml(4) = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
        '【开始】菜单\c:\Documents and Settings\Administrator\「开始」菜单目录

        ml(5) = Environment.GetFolderPath(Environment.SpecialFolder.Programs)
        ' c:\Documents and Settings\Administrator\「开始」菜单\程序目录 



        lenth = 6
        ' Version-named subfolders of the shared programs folder. Shortcuts are not searched
        ' recursively, so these are listed explicitly.
        ml(lenth) = ml(3) & "\" & "UGS NX 7.5"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "UGS NX 8.0"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "UGS NX 8.5"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "UGS NX 9.0"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "UGS NX 10.0"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "UGS NX 11.0"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "UGS NX 12.0"

        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "Siemens NX 7.5"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "Siemens NX 8.0"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "Siemens NX 8.5"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "Siemens NX 9.0"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "Siemens NX 10.0"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "Siemens NX 11.0"
        lenth = lenth + 1
        ml(lenth) = ml(3) & "\" & "Siemens NX 12.0"

        ' lenth is now 20, one past the last filled ml slot, and becomes the scan loop's bound.
        lenth = lenth + 1


        ' Reads until Peek reports no more characters, so key ends up holding the last line. A
        ' missing file or a different value shows a message and End terminates the application.
        temp = ml(0) & "\data\key.raley" '授权检测
        If My.Computer.FileSystem.FileExists(temp) Then
            Dim objs As System.IO.StreamReader = New System.IO.StreamReader(temp, System.Text.Encoding.Default)
            Do While objs.Peek > 0
                key = objs.ReadLine()
            Loop
            objs.Close()
            objs = Nothing
            If key <> "LICENSE_KEY_PLACEHOLDER" Then
                MsgBox("找不到key.raley授权文件，或授权失败。", MsgBoxStyle.Critical, "梅雷提示")
                End
            End If
        Else
            MsgBox("找不到key.raley授权文件，或授权失败。", MsgBoxStyle.Critical, "梅雷提示")
            End
        End If
        n = 0

        ' VB evaluates the To bound once, so reusing lenth as the inner duplicate loop and sort
        ' variable below does not change how many folders are visited.
        For i = 0 To lenth - 1
            ' GetFiles lists only the top level of the folder.
            Dim mys() As String = System.IO.Directory.GetFiles(ml(i))
            For Each filename As String In mys
                lenth1 = filename.Length
                If lenth1 > 4 Then
                    If Mid(filename, lenth1 - 3, 4) = ".lnk" Then
                        tempp = GetLnkFileInfo(LTrim(RTrim(filename)))
                        lenth1 = tempp.Length
                        If lenth1 > 9 Then
                            If Mid(tempp, lenth1 - 8, 9) = "ugraf.exe" Then
                                If Mid(tempp, lenth1 - 14, 15) = "NXBIN\ugraf.exe" Then
                                    temp = Mid(tempp, 1, lenth1 - 15) & "ugii\menus\custom_dirs.dat"
                                Else
                                    temp = Mid(tempp, 1, lenth1 - 9) & "menus\custom_dirs.dat"
                                End If
                                If My.Computer.FileSystem.FileExists(temp) Then ' if file exists
                                    lenth1 = 0
                                    For lenth = 0 To n - 1
                                        If dat(lenth) = temp Then
                                            lenth1 = 1 ' 重复了
                                        End If
                                    Next
                                    If lenth1 = 0 Then
                                        ' Same slot handling as the drop path: the slot is claimed
                                        ' only when the version passes.
                                        dat(n) = temp
                                        Dim vInfo As System.Diagnostics.FileVersionInfo
                                        vInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(tempp) ' 获取版本号（该文件显示给用户的版本号信息）
                                        Dim pVersion As String
                                        pVersion = vInfo.ProductVersion
                                        Dim bv As Double
                                        bv = Val(pVersion)
                                        If bv > 7 Then
                                            banbenhao(n) = bv
                                            banben(n) = pVersion
                                            n += 1
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            Next
        Next
        ' 版本号从小到大排序
        If n > 1 Then
            ' Exchange sort ascending by banbenhao, moving all three arrays together so each slot
            ' still describes one install.
            For i = 0 To n - 2
                For lenth = i + 1 To n - 1
                    If banbenhao(lenth) < banbenhao(i) Then
                        btemp = banbenhao(lenth)
                        banbenhao(lenth) = banbenhao(i)
                        banbenhao(i) = btemp
                        temp = banben(lenth)
                        banben(lenth) = banben(i)
                        banben(i) = temp
                        temp = dat(lenth)
                        dat(lenth) = dat(i)
                        dat(i) = temp
                    End If
                Next
            Next
        End If

        ' The list was already cleared at the start of load, so items are added from index 0 and
        ' match the array slots.
        If n > 0 Then

            '显示扫描情况
            For i = 0 To n - 1
                CheckedListBox1.Items.Add("UG NX " & banben(i))
                CheckedListBox1.SetItemChecked(i, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the startup folder to each checked install's custom_dirs.dat, then exits the
    ''' application.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        On Error Resume Next
        Dim str, temp, lineText As String
        Dim lenth, i As Integer
        str = Application.StartupPath '获取软件的启动路径
        ' Any character whose Asc value is negative triggers the message and End, before any file
        ' is touched.
        For lenth = 1 To Len(str) '检测中文字符

            If Asc(Mid(str, lenth, 1)) < 0 Then

                MsgBox("外挂路径不能包含中文", MsgBoxStyle.Question, "梅雷提示")
                End


            End If


        Next
        ' With RadioButton2 selected nothing is written, although Button1 is disabled in that
        ' state anyway.
        If RadioButton1.Checked Then
            If n > 0 Then
                ' Replaces Resume Next from here on: a read or write failure jumps to shibai, and
                ' later checked entries are not processed.
                On Error GoTo shibai
                For i = 0 To n - 1
                    ' Item i matches dat(i) because the list was filled in sorted order.
                    If CheckedListBox1.GetItemChecked(i) Then

                        temp = ""
                        ' Copies every line except blank ones and any line already equal to str,
                        ' so running again does not add the folder twice. Example: "A", "",
                        ' "C:\Plug" with str "C:\Plug" becomes "A" followed by "C:\Plug".
                        Dim objs As System.IO.StreamReader = New System.IO.StreamReader(dat(i), System.Text.Encoding.Default)
                        Do While objs.EndOfStream <> True
                            lineText = objs.ReadLine()
                            If lineText <> str And lineText <> "" Then
                                temp &= lineText & vbCrLf
                            End If
                        Loop
                        objs.Close()
                        temp &= str & vbCrLf

                        ' Overwrites the file rather than appending. WriteLine adds one more line
                        ' break after temp's trailing CRLF, and the next run discards that blank
                        ' line.
                        Dim fs As StreamWriter = New StreamWriter(dat(i), False, System.Text.Encoding.UTF8)
                        fs.WriteLine(temp)
                        fs.Close()
                    End If
                Next
                MsgBox("安装完毕，欢迎使用梅雷全3D模具设计外挂", MsgBoxStyle.Question, "梅雷提示")
                End

            Else
                MsgBox("安装器没有检测到UG，如果你已经安装UG，请手拖动UG图标到安装器。", MsgBoxStyle.Question, "梅雷提示")
            End If
        End If
        ' Keeps the normal path from falling into the error label below.
        Exit Sub
shibai:
        MsgBox("安装失败：" & Err.Description, MsgBoxStyle.Critical, "梅雷提示")
    End Sub
    ''' <summary>
    ''' Runs when RadioButton2 changes, which with a two-button group covers switching to
    ''' RadioButton1 as well.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton1.Checked Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the fixed address through the shell's default handler for it.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        Process.Start("https://item.taobao.com/item.htm?id=000000000000")
    End Sub

    ''' <summary>
    ''' The label under the pointer turns red and the other blue. Form1_MouseMove sets both back to
    ''' blue when the pointer moves over the form itself.
    ''' </summary>
    Private Sub Label1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseMove
        Label1.ForeColor = System.Drawing.Color.Red
        Label2.ForeColor = System.Drawing.Color.Blue
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        Process.Start("http://www.alvivio.example/forum.php?mod=viewthread&tid=366&fromuid=1")
    End Sub

    Private Sub Label2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label2.MouseMove
        Label1.ForeColor = System.Drawing.Color.Blue
        Label2.ForeColor = System.Drawing.Color.Red
    End Sub

    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Label1.ForeColor = System.Drawing.Color.Blue
        Label2.ForeColor = System.Drawing.Color.Blue

    End Sub

    ''' <summary>
    ''' Has no Handles clause and nothing in this class wires it with AddHandler.
    ''' </summary>
    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
