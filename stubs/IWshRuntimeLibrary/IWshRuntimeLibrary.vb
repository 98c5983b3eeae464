' Stands in for the Windows Script Host object model (IWshRuntimeLibrary), a COM library of
' Windows that is not to be had here. It holds only the members that the installer calls: a
' shortcut's target is read from the .lnk file itself, in the Shell Link binary format.
Namespace IWshRuntimeLibrary

    Public Class IWshShell_Class
        Public Function CreateShortcut(ByVal PathLink As String) As IWshShortcut
            Return New IWshShortcut(PathLink)
        End Function
    End Class

    Public Class IWshShortcut
        Private ReadOnly FullName As String

        Friend Sub New(ByVal PathLink As String)
            FullName = PathLink
        End Sub

        ''' <summary>
        ''' LinkInfo's local base path followed by its common path suffix, or "" when the link
        ''' holds no local path.
        ''' </summary>
        Public ReadOnly Property TargetPath As String
            Get
                Dim b As Byte() = System.IO.File.ReadAllBytes(FullName)
                Dim flags As Integer = BitConverter.ToInt32(b, 20) ' after the 76-byte header
                Dim p As Integer = 76
                If (flags And 1) <> 0 Then p += 2 + BitConverter.ToUInt16(b, p) ' HasLinkTargetIDList
                If (flags And 2) = 0 Then Return "" ' HasLinkInfo
                If (BitConverter.ToInt32(b, p + 8) And 1) = 0 Then Return "" ' VolumeIDAndLocalBasePath
                Return ReadAnsi(b, p + BitConverter.ToInt32(b, p + 16)) & ReadAnsi(b, p + BitConverter.ToInt32(b, p + 24))
            End Get
        End Property

        Private Shared Function ReadAnsi(ByVal b As Byte(), ByVal start As Integer) As String
            Return System.Text.Encoding.Default.GetString(b, start, Array.IndexOf(b, CByte(0), start) - start)
        End Function
    End Class

End Namespace
