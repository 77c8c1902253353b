Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Closes each message box that the code under test shows on this thread, keeping its text.
''' </summary>
Friend Class MessageBoxCloser
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private WithEvents Ticker As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        For Each Box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim TextField = Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If TextField IsNot Nothing Then
                Texts.Add(CStr(TextField.GetValue(Box)))
                Box.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class

''' <summary>
''' Serves Files by name under the DisclosureServer setting's address, 404 for any other name.
''' </summary>
Friend Class DisclosureServer
    Implements IDisposable

    Public Shared ReadOnly Address As String = ConfigurationManager.AppSettings("DisclosureServer")
    Public ReadOnly Files As New Dictionary(Of String, String)
    Private ReadOnly Listener As New HttpListener

    Public Sub New()
        Listener.Prefixes.Add(Address)
        Listener.Start()
        Call New Thread(AddressOf Serve) With {.IsBackground = True}.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Dim Context As HttpListenerContext = Listener.GetContext()
                Dim Name As String = Context.Request.Url.Segments.Last()
                Dim Body() As Byte = Encoding.UTF8.GetBytes(If(Files.ContainsKey(Name), Files(Name), ""))
                If Not Files.ContainsKey(Name) Then Context.Response.StatusCode = 404
                Context.Response.ContentType = "text/html; charset=utf-8"
                Context.Response.OutputStream.Write(Body, 0, Body.Length)
                Context.Response.Close()
            Loop
        Catch ex As Exception
            ' The listener was closed.
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub
End Class

Friend Module Machine

    Public ReadOnly ViewerLog As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PdfViewer.log")

    ''' <summary>
    ''' Associates .pdf with the stand-in viewer in the registry, as the README does by hand, or
    ''' with another open command.
    ''' </summary>
    Public Sub AssociateViewer(Optional ByVal Command As String = Nothing)
        Registry.ClassesRoot.CreateSubKey(".pdf").SetValue("", "PdfViewer.Document")
        Registry.ClassesRoot.CreateSubKey("PdfViewer.Document\shell\open\command").SetValue("", If(Command, _
            """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PdfViewer.exe") & """ ""%1"""))
    End Sub

    ''' <summary>
    ''' The lines that the stand-in viewer recorded: the address it was given, a tab, the bytes fetched.
    ''' </summary>
    Public Function ViewerLines() As String()
        Return If(File.Exists(ViewerLog), File.ReadAllLines(ViewerLog), New String() {})
    End Function
End Module
