' Stand-in, not Solid Edge's thumbnail library: SeThumbnailLib.SeThumbnailExtractor.GetThumbnail,
' under the API's documented name. It reads a stand-in document (CadStandIn.CadFile, format in
' CadFile.vb):
'   [Preview]   png=<the preview image, PNG bytes in Base64>
' A document without a preview gives the handle 0.
Imports CadStandIn

Namespace SeThumbnailLib

    Public Class SeThumbnailExtractor
        Public Sub GetThumbnail(FileName As String, ByRef hBitmap As Integer)
            Dim preview = CadFile.Load(FileName).Section("Preview")
            hBitmap = 0
            If preview Is Nothing OrElse String.IsNullOrEmpty(preview.Item("png")) Then Return
            Using stream As New IO.MemoryStream(Convert.FromBase64String(preview.Item("png"))), image As New Drawing.Bitmap(stream)
                hBitmap = image.GetHbitmap().ToInt32()
            End Using
        End Sub
    End Class

End Namespace
