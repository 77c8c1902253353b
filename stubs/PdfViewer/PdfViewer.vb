' Stand-in for a PDF viewer: it fetches the address that it is given and appends that address
' and the byte count, tab-separated, to PdfViewer.log beside PdfViewer.exe, then exits.
Module PdfViewer

    Sub Main(ByVal args() As String)
        Dim Data() As Byte = New Net.WebClient().DownloadData(args(0))
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PdfViewer.log"), _
                              args(0) & vbTab & Data.Length & vbLf)
    End Sub

End Module
