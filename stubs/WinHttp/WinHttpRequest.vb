' Stand-in for the Windows HTTP COM library (WinHTTP), which this machine lacks: the program
' references it as it would the COM interop assembly, and CreateObject finds it by its ProgId.
' It holds only the members that the program calls and does real HTTP with System.Net.
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

<ProgId("WinHttp.WinHttpRequest.5.1")> _
Public Class WinHttpRequest

    Private Request As HttpWebRequest
    Private Text As String

    Public Sub Open(ByVal Method As String, ByVal Url As String, Optional ByVal Async As Object = False)
        Request = CType(WebRequest.Create(Url), HttpWebRequest)
        Request.Method = Method
    End Sub

    ''' <summary>
    ''' A failed connection throws; an HTTP error status such as 404 is an answer, as in WinHTTP.
    ''' </summary>
    Public Sub Send()
        Dim Response As HttpWebResponse
        Try
            Response = CType(Request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Response = CType(ex.Response, HttpWebResponse)
        End Try
        Using Response
            ' The text is decoded by the charset that the response names, else as UTF-8.
            Dim Charset As Match = Regex.Match(Response.ContentType, "charset=""?([^"";\s]+)", RegexOptions.IgnoreCase)
            Dim Decoder As Encoding = If(Charset.Success, Encoding.GetEncoding(Charset.Groups(1).Value), Encoding.UTF8)
            Using Reader As New StreamReader(Response.GetResponseStream(), Decoder)
                Text = Reader.ReadToEnd()
            End Using
        End Using
    End Sub

    Public ReadOnly Property ResponseText() As String
        Get
            Return Text
        End Get
    End Property

End Class
