''' <summary>
''' The child process for the steps that show a message box or reach End, which would stop the
''' test run. With no arguments it starts part.exe through its entry point. Otherwise it drops the
''' shortcuts args(1..) on a new Form1, unticks item args(0) unless that is -1, holds the last
''' argument open with the sharing named after a colon in args(0) (as in -1:Read), chooses 同意 and
''' clicks 安装, under a Chinese culture (ANSI code page 936) as the installer's users have. Each
''' message box's text is printed and the box closed; "open" is printed when the step returns.
''' </summary>
Public Module Driver
    Public Sub Main(ByVal args As String())
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("zh-CN")
        Console.OutputEncoding = Encoding.UTF8
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, AddressOf CloseMessageBoxes
        closer.Start()
        If args.Length = 0 Then
            GetType(安装.Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
        Else
            Dim f As New 安装.Form1
            If args.Length > 1 Then Raise(f, "LB_DragDrop", DropArgs(args.Skip(1).ToArray()))
            Dim opts = args(0).Split(":"c)
            Dim held = If(opts.Length > 1, New FileStream(args.Last(), FileMode.Open, FileAccess.Read, CType([Enum].Parse(GetType(FileShare), opts(1)), FileShare)), Nothing)
            If opts(0) <> "-1" Then Item(Of CheckedListBox)(f, "CheckedListBox1").SetItemChecked(CInt(opts(0)), False)
            Item(Of RadioButton)(f, "RadioButton1").Checked = True
            Raise(f, "Button1_Click", EventArgs.Empty)
            GC.KeepAlive(held)
        End If
        Console.WriteLine("open")
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Console.WriteLine(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
            box.Close()
        Next
    End Sub

    Friend Function Item(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls(name), T)
    End Function

    Friend Sub Raise(ByVal f As Form, ByVal handler As String, ByVal e As EventArgs)
        GetType(安装.Form1).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Nothing, e})
    End Sub

    Friend Function DropArgs(ByVal files As String()) As DragEventArgs
        Return New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
    End Function
End Module
