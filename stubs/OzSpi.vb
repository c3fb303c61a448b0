' Stand-in for OzSPI.OzSpi, the host for Susie image plug-ins. The plug-ins are Windows DLLs that
' can't be loaded here, so this host decodes through System.Drawing a format that the control's
' built-in list lacks: TIFF.
Namespace OzSPI
    Public Class OzSpi
        ''' <summary>
        ''' The plug-in folder is not read: there are no plug-ins to load from it.
        ''' </summary>
        Public Sub New(ByVal Folder As String)
        End Sub

        Public ReadOnly Property CorrespondingType() As String()
            Get
                Return New String() {".tif", ".tiff"}
            End Get
        End Property

        ''' <summary>
        ''' The decoded pixels come back in a new 96 DPI Bitmap, as the plug-ins hand over theirs, so
        ''' a file that records no resolution still has one.
        ''' </summary>
        Public Function GetPicture(ByVal FileName As String) As System.Drawing.Image
            Using Img As System.Drawing.Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(FileName)))
                Dim Bmp As New System.Drawing.Bitmap(Img)
                Bmp.SetResolution(96, 96)
                Return Bmp
            End Using
        End Function
    End Class
End Namespace
