' Stand-in for IWshRuntimeLibrary, Windows Script Host's COM library, of which the control uses
' only a shortcut's target. There is no COM here, so the .lnk file's bytes are read directly.
Namespace IWshRuntimeLibrary
    Public Interface IWshShortcut
        ReadOnly Property TargetPath() As String
    End Interface

    Public Class WshShell
        Public Function CreateShortcut(ByVal PathLink As String) As IWshShortcut
            Return New WshShortcut(PathLink)
        End Function
    End Class

    Friend Class WshShortcut
        Implements IWshShortcut

        Private vTargetPath As String = ""

        ''' <summary>
        ''' Reads the shell link's LinkInfo local base path; a link that records none leaves "".
        ''' </summary>
        Public Sub New(ByVal PathLink As String)
            Dim Buf() As Byte = System.IO.File.ReadAllBytes(PathLink)
            Dim Flags As Integer = BitConverter.ToInt32(Buf, 20)
            ' The 76-byte header is followed by the optional ID list, then by LinkInfo.
            Dim Pos As Integer = 76
            If (Flags And 1) <> 0 Then Pos += 2 + BitConverter.ToUInt16(Buf, Pos)
            If (Flags And 2) = 0 Then Return
            ' LinkInfoFlags bit 0: a volume ID and a local base path are present.
            If (BitConverter.ToInt32(Buf, Pos + 8) And 1) = 0 Then Return
            Dim Start As Integer = Pos + BitConverter.ToInt32(Buf, Pos + 16)
            Dim Last As Integer = Array.IndexOf(Buf, CByte(0), Start)
            vTargetPath = System.Text.Encoding.Default.GetString(Buf, Start, Last - Start)
        End Sub

        Public ReadOnly Property TargetPath() As String Implements IWshShortcut.TargetPath
            Get
                Return vTargetPath
            End Get
        End Property
    End Class
End Namespace
