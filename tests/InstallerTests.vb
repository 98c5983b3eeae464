''' <summary>
''' Tests the installer's Form1 against fake NX installs built under a temporary Root, which Dispose
''' removes with everything in it. Install writes each install's custom_dirs.dat, a versioned
''' ugraf.exe and a .lnk shortcut to it. Steps without a message box drive a Form1 in this process
''' through Driver's Item, Raise and DropArgs. Steps that show a box or reach End go through Run,
''' which starts a copy of the program under mono and compares what Driver prints. Dat then finds
''' the install's custom_dirs.dat so its contents can be checked.
''' </summary>
Public Class InstallerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own random folder, and
    ''' Run's program copies land inside it too.
    ''' </summary>
    Private ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub

    ''' <summary>
    ''' Lays out an NX install in Root/folder, as NXBIN\ugraf.exe with ugii\menus\custom_dirs.dat
    ''' or as ugraf.exe with menus\custom_dirs.dat beside it, and returns a shortcut to its ugraf.exe.
    ''' </summary>
    Private Function Install(ByVal folder As String, ByVal version As String, ByVal nxbin As Boolean, ByVal ParamArray lines As String()) As String
        ' When nxbin is False, Path.Combine drops the "" part, so ugraf.exe and menus both sit
        ' directly in Root/folder.
        Dim bin = Directory.CreateDirectory(Path.Combine(Root, folder, If(nxbin, "NXBIN", ""))).FullName
        Dim menus = Directory.CreateDirectory(Path.Combine(Root, folder, If(nxbin, "ugii", ""), "menus")).FullName
        File.WriteAllLines(Path.Combine(menus, "custom_dirs.dat"), lines)
        ' The version passed to DefineVersionInfoResource is what the list later shows as "UG NX
        ' <version>".
        Dim ugraf = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("ugraf"), AssemblyBuilderAccess.Save, bin)
        ugraf.DefineDynamicModule("ugraf.exe", "ugraf.exe")
        ugraf.DefineVersionInfoResource("NX", version, "", "", "")
        ugraf.Save("ugraf.exe")
        ' A Shell Link: the header, an empty item-ID list, then a LinkInfo whose local base path
        ' and common path suffix join to bin\ugraf.exe.
        Dim base = Encoding.Default.GetBytes(bin & "\")
        Dim lnk = Path.Combine(Root, folder & ".lnk")
        Using w As New BinaryWriter(File.Create(lnk))
            ' The header is 0x4C, the link CLSID, LinkFlags 3 (HasLinkTargetIDList and
            ' HasLinkInfo) and 52 zero bytes, 76 bytes in all, so the stub reads the flags at
            ' offset 20.
            w.Write(&H4C) : w.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray()) : w.Write(3) : w.Write(New Byte(51) {})
            ' An ID list of size 2 holding only its terminating zero, so the stub skips 2 + 2
            ' bytes and finds LinkInfo at offset 80.
            w.Write(CShort(2)) : w.Write(CShort(0))
            ' LinkInfo fields: total size, header size 0x1C, flag 1 (VolumeIDAndLocalBasePath), no
            ' VolumeID, base path at 0x1C, no network link, and the suffix just past the base
            ' path's NUL; a 10-byte base puts the suffix at 29 + 10 = 39.
            w.Write(&H1C + base.Length + 11) : w.Write(&H1C) : w.Write(1) : w.Write(0) : w.Write(&H1C) : w.Write(0) : w.Write(&H1D + base.Length)
            w.Write(base) : w.Write(CByte(0)) : w.Write(Encoding.Default.GetBytes("ugraf.exe")) : w.Write(CByte(0))
        End Using
        Return lnk
    End Function

    ''' <summary>
    ''' Single fails unless exactly one dat exists, which holds for both layouts.
    ''' </summary>
    Private Function Dat(ByVal folder As String) As String
        Return Directory.GetFiles(Path.Combine(Root, folder), "custom_dirs.dat", SearchOption.AllDirectories).Single()
    End Function

    ''' <summary>
    ''' Runs Driver in a copy of the program in Root/folder and returns what it printed.
    ''' </summary>
    Private Function Run(ByVal folder As String, ByVal ParamArray args As String()) As String
        Dim dir = Directory.CreateDirectory(Path.Combine(Root, folder)).FullName
        For Each f In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        ' Arguments are quoted so paths with spaces survive; the copy's folder is the program
        ' folder the installer sees.
        Dim start As New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(dir, "tests.exe")}.Concat(args).Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8}
        Using p = Process.Start(start)
            ' Output is read before waiting so a full pipe cannot stall the child; after 60 s it
            ' is killed.
            Dim output = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(60000) Then p.Kill()
            Return output.Result
        End Using
    End Function

    <Fact>
    Public Sub StartWithoutTheRightKeyShowsTheLicenceMessageAndEnds()
        ' No arguments starts the program normally; with no key file it reports and ends, so
        ' "open" never prints.
        Assert.Equal("找不到key.raley授权文件，或授权失败。" & vbLf, Run("nokey"))
        Directory.CreateDirectory(Path.Combine(Root, "wrongkey", "data"))
        File.WriteAllText(Path.Combine(Root, "wrongkey", "data", "key.raley"), "wrong" & vbCrLf)
        Assert.Equal("找不到key.raley授权文件，或授权失败。" & vbLf, Run("wrongkey"))
    End Sub

    <Fact>
    Public Sub AgreementEnablesInstall()
        Dim f As New 安装.Form1
        Item(Of RadioButton)(f, "RadioButton1").Checked = True
        Assert.True(Item(Of Button)(f, "Button1").Enabled)
        Item(Of RadioButton)(f, "RadioButton2").Checked = True
        Assert.False(Item(Of Button)(f, "Button1").Enabled)
    End Sub

    <Fact>
    Public Sub InstallWithNothingFoundAsksForADropAndStaysOpen()
        Assert.Equal("安装器没有检测到UG，如果你已经安装UG，请手拖动UG图标到安装器。" & vbLf & "open" & vbLf, Run("program", "-1"))
    End Sub

    <Fact>
    Public Sub InstallFromAChineseFolderEndsWithoutWriting()
        Dim lnk = Install("nx10", "10.0.0.0", True, "A")
        Assert.Equal("外挂路径不能包含中文" & vbLf, Run("插件", "-1", lnk))
        Assert.Equal("A" & Environment.NewLine, File.ReadAllText(Dat("nx10")))
    End Sub

    <Fact>
    Public Sub DroppedShortcutsListEachInstallOnceInVersionOrder()
        Dim f As New 安装.Form1
        Dim nx10 = Install("nx10", "10.0.0.0", True)
        ' The dat file and the NX 7 shortcut are left out, and nx10 is listed once.
        Dim e = DropArgs({nx10, Install("nx85", "8.5.0.0", False), nx10, Dat("nx10"), Install("nx7", "7.0.0.0", False)})
        Raise(f, "LB_DragEnter", e)
        Assert.Equal(DragDropEffects.Link, e.Effect)
        Raise(f, "LB_DragDrop", e)
        Dim list = Item(Of CheckedListBox)(f, "CheckedListBox1")
        ' Order is by version, so 8.5 comes before 10.
        Assert.Equal({"UG NX 8.5.0.0", "UG NX 10.0.0.0"}, list.Items.Cast(Of String)())
        Assert.Equal(2, list.CheckedItems.Count)
        Raise(f, "LB_DragDrop", DropArgs({Install("nx9", "9.0.0.0", False)}))
        Assert.Equal({"UG NX 8.5.0.0", "UG NX 9.0.0.0", "UG NX 10.0.0.0"}, list.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub InstallAddsTheProgramFolderToEachTickedInstall()
        Dim program = Path.Combine(Root, "program")
        Dim nx10 = Install("nx10", "10.0.0.0", True, "A", "", program, "C")
        Dim nx85 = Install("nx85", "8.5.0.0", False, "B")
        ' Item 0 is NX 8.5, so only nx10 is written.
        Assert.StartsWith("安装完毕", Run("program", "0", nx10, nx85))
        ' The empty line is dropped, the existing program entry appears once at the end, and the
        ' file is rewritten as UTF-8 with a BOM.
        Assert.Equal(Encoding.UTF8.GetPreamble().Concat(Encoding.UTF8.GetBytes("A" & vbCrLf & "C" & vbCrLf & program & vbCrLf & Environment.NewLine)), File.ReadAllBytes(Dat("nx10")))
        Assert.Equal("B" & Environment.NewLine, File.ReadAllText(Dat("nx85")))
        ' A dat that another program holds open is reported, and the window stays open.
        Assert.Matches("(?s)^安装失败：.+\nopen\n$", Run("unwritable", "-1:Read", nx85, Dat("nx85")))
        Assert.Matches("(?s)^安装失败：.+\nopen\n$", Run("unreadable", "-1:None", nx85, Dat("nx85")))
    End Sub
End Class
