Imports System.IO

''' <summary>
''' Checks pictures on days and behind a month, supplied by file name, by shell link, by a dropped
''' file and through the plug-in host. Picture writes a 40 by 40 file of one colour into a temp
''' folder. Shortcut wraps a path in a small .lnk file that the WshShortcut stub can read back. The
''' tests then count that colour in cells that Host.Drawn cuts from the drawn bitmap.
''' </summary>
Public Class PictureTests
    Private Shared ReadOnly D10 As New Date(2026, 12, 10)
    Private Shared ReadOnly D17 As New Date(2026, 12, 17)

    ''' <summary>
    ''' A file of one colour, in the folder of the tests' own files.
    ''' </summary>
    Private Shared Function Picture(ByVal Name As String, ByVal Col As Color, ByVal Format As Imaging.ImageFormat) As String
        ' Calls with the same name overwrite the same file in this shared temp folder.
        Dim FilePath As String = Path.Combine(Path.GetTempPath, "OzCalendarTests", Name)
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
        Using Bmp As New Bitmap(40, 40)
            Using g As Graphics = Graphics.FromImage(Bmp)
                g.Clear(Col)
            End Using
            Bmp.Save(FilePath, Format)
        End Using
        Return FilePath
    End Function

    ''' <summary>
    ''' A shell link whose LinkInfo records Target as its local base path.
    ''' </summary>
    Private Shared Function Shortcut(ByVal Target As String) As String
        ' The terminating zero is where the link reader stops copying the path.
        Dim Base() As Byte = Text.Encoding.Default.GetBytes(Target & vbNullChar)
        Dim Lnk As New MemoryStream
        Dim W As New BinaryWriter(Lnk)
        ' Header: its size &H4C (76), a 16-byte GUID, link flags 2 (LinkInfo present, no ID list)
        ' and 52 zero bytes. That gives 4 + 16 + 4 + 52 = 76, so LinkInfo begins at byte 76, where
        ' the reader looks for it.
        W.Write(&H4C) : W.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray()) : W.Write(2) : W.Write(New Byte(51) {})
        ' LinkInfo: size, header size, flags, then the offsets of the volume ID, the local base
        ' path, the network link (none) and the path suffix.
        W.Write(&H1C + &H11 + Base.Length + 1) : W.Write(&H1C) : W.Write(1) : W.Write(&H1C) : W.Write(&H1C + &H11) : W.Write(0) : W.Write(&H1C + &H11 + Base.Length)
        ' The volume ID is its size 17, two Int32 fields, a label offset of 16 and one zero byte
        ' for an empty label: 4 + 4 + 4 + 4 + 1 = 17.
        W.Write(&H11) : W.Write(3) : W.Write(0) : W.Write(&H10) : W.Write(CByte(0))
        ' The path with its zero comes next, then a zero byte as the empty path suffix that
        ' LinkInfo's last offset points at.
        W.Write(Base) : W.Write(CByte(0)) : W.Write(0)
        ' The link file sits beside its target, named after it.
        Dim FilePath As String = Target & ".lnk"
        File.WriteAllBytes(FilePath, Lnk.ToArray())
        Return FilePath
    End Function

    <Fact>
    Public Sub ShowsDayPicturesFromFilesAndShortcutsUnderTheDayColour()
        Using H As New Host(Sub(C) C.StartYM = 202612)
            H.Cal.SetForeImage(D10, Picture("magenta.bmp", Color.Magenta, Imaging.ImageFormat.Bmp))
            H.Cal.SetForeImage(D17, Shortcut(Picture("lime.png", Color.Lime, Imaging.ImageFormat.Png)))
            ' An active date on the 1st keeps the orange highlight off the 10th and the 17th.
            H.Cal.ActiveDate = New Date(2026, 12, 1)
            ' CellImageOverColor lays the day's colour, half transparent, over the picture.
            Assert.Equal(0, Host.Count(H.Drawn(D10), Color.Magenta))
            H.Cal.CellImageOverColor = False
            Assert.True(Host.Count(H.Drawn(D10), Color.Magenta) > 100)
            Assert.True(Host.Count(H.Drawn(D17), Color.Lime) > 100)
            ' Opacity lets the day show through the picture, and 100 makes it opaque again.
            H.Cal.Opacity = 60
            Assert.Equal(0, Host.Count(H.Drawn(D17), Color.Lime))
            H.Cal.Opacity = 100
            Assert.True(Host.Count(H.Drawn(D17), Color.Lime) > 100)
            ' An empty name takes the day's picture off again.
            H.Cal.SetForeImage(D10, "")
            Assert.Equal(0, Host.Count(H.Drawn(D10), Color.Magenta))
            Assert.True(Host.Count(H.Drawn(D17), Color.Lime) > 100)
        End Using
    End Sub

    <Fact>
    Public Sub ShowsATiffBackgroundThroughThePlugInHost()
        ' The spi folder beside the test binaries exists only while this test runs. TIFF is absent
        ' from the control's built-in list, and the OzSpi host names .tif and .tiff.
        Dim Spi As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "spi")
        Directory.CreateDirectory(Spi)
        Try
            Using H As New Host(Sub(C)
                                    C.StartYM = 202612
                                    ' With the over-colour off, the background's cyan reaches the
                                    ' cells unchanged.
                                    C.CellImageOverColor = False
                                End Sub)
                H.Cal.BackImageFile = Picture("cyan.tif", Color.Cyan, Imaging.ImageFormat.Tiff)
                ' The month's background shows through the 10th's cell, which has no picture of
                ' its own.
                Assert.True(Host.Count(H.Drawn(D10), Color.Cyan) > 100)
            End Using
        Finally
            Directory.Delete(Spi)
        End Try
    End Sub

    <Fact>
    Public Sub DropsPicturesOnADayAndOnTheTitle()
        Using H As New Host(Sub(C)
                                C.StartYM = 202612
                                C.CellImageOverColor = False
                            End Sub)
            Dim Dropped As New List(Of String)
            AddHandler H.Cal.CellDropFile, Sub(s, e) Dropped.Add(e.CellDate.Day & " " & Path.GetFileName(e.CellFile))
            AddHandler H.Cal.DropBackImageFile, Sub(s, e) Dropped.Add(e.CalendarYM & " " & Path.GetFileName(e.CalendarFile))
            ' Builds drag data that carries a single file path. Its X and Y are screen
            ' coordinates, as in a real drop.
            Dim Drop As Func(Of String, Point, DragEventArgs) = Function(F, P) New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {F}), 0, P.X, P.Y, DragDropEffects.Copy, DragDropEffects.Copy)
            ' A drop on the picture box at the 10th's screen point raises CellDropFile and gives
            ' the 10th the picture.
            Host.Invoke(H.PB, "OnDragDrop", Drop(Picture("magenta.png", Color.Magenta, Imaging.ImageFormat.Png), H.PB.PointToScreen(H.At(D10))))
            ' A drop on the title sets the background for the whole month, so no point is needed.
            ' It raises DropBackImageFile, and the lime shows in the 17th, which has no picture of
            ' its own.
            Host.Invoke(H.Title, "OnDragDrop", Drop(Picture("lime.bmp", Color.Lime, Imaging.ImageFormat.Bmp), Point.Empty))
            Assert.Equal(New String() {"10 magenta.png", "202612 lime.bmp"}, Dropped.ToArray())
            Assert.True(Host.Count(H.Drawn(D10), Color.Magenta) > 100)
            Assert.True(Host.Count(H.Drawn(D17), Color.Lime) > 100)
        End Using
    End Sub
End Class
