Imports System.IO
Imports System.Threading

' The tests share the program's shared timer and its stock.xml, so none runs beside another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Checks the program end to end through its forms, its shared timer and stock.xml, pressing
''' buttons with PerformClick and reading results back from the saved file, the list box and the
''' viewer log. ShowForm1 saves codes before Form1's Load reads them, and ShowForm2 opens the
''' registration dialog the way Form1 does. Message boxes are closed and captured by
''' MessageBoxCloser. The timed check runs against a local DisclosureServer, and each opened PDF
''' shows up as a line that the associated viewer appends to its log.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' Seeds stock.xml before a form loads and reads back what the forms saved.
    ''' </summary>
    Private ReadOnly XmlPage As New SetXmlDocument

    ' Each test starts with no stock.xml, no viewer log and the program's default interval.
    Public Sub New()
        ' File.Delete does nothing when the file is missing, so this reset also works on a first
        ' run.
        File.Delete(Application.LocalUserAppDataPath & "\stock.xml")
        File.Delete(ViewerLog)
        ' 180000 ms is three minutes; a test that saves 5 minutes expects 300000 instead.
        FormsTimer.timer.Interval = 180000
    End Sub

    ' Saves the codes, then shows a Form1, whose Load reads stock.xml.
    Private Function ShowForm1(ByVal ParamArray Codes() As Integer) As Form1
        For Each Code As Integer In Codes
            ' A zero leaves that part unsaved: a time saved first with code 0 survives these
            ' calls, and no code 0 is ever listed.
            XmlPage.CreatXMLDocument(Code, 0)
        Next
        Dim Main As New Form1
        Main.Show()
        Return Main
    End Function

    ' Shows a Form2 owned by the Form1, as Form1's button does.
    Private Function ShowForm2(ByVal Main As Form1) As Form2
        Dim Dialog As New Form2
        ' Shown without a modal loop, so the test keeps control and can click the dialog's
        ' buttons.
        Dialog.Show(Main)
        Return Dialog
    End Function

    Private Sub Register(ByVal Dialog As Form2, ByVal Text As String)
        Dialog.TextBox1.Text = Text
        Dialog.Button1.PerformClick()
    End Sub

    Private Function SavedCodes() As String()
        ' Element 0 is the saved time, so skipping it leaves only the codes.
        Return XmlPage.LoadXMLDocument().Skip(1).ToArray()
    End Function

    Private Function ListedCodes(ByVal Main As Form1) As String()
        Return Main.ListBox1.Items.Cast(Of Object)().Select(Function(Item) Item.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub StartIsRefusedWhileAnotherCopyHoldsTheMutex()
        ' Held makes sure the other thread owns the mutex before Main runs; Release keeps it owned
        ' until the check is over, because only the owning thread may release it.
        Dim Held As New ManualResetEvent(False)
        Dim Release As New ManualResetEvent(False)
        Dim Other As New Thread(Sub()
                                    Dim Mutex As New Mutex(False, "MyName")
                                    Mutex.WaitOne()
                                    Held.Set()
                                    Release.WaitOne()
                                    Mutex.ReleaseMutex()
                                End Sub)
        Other.Start()
        Held.WaitOne()
        Using Boxes As New MessageBoxCloser
            FormsTimer.Main()
            Assert.Equal({"多重起動はできません。"}, Boxes.Texts)
        End Using
        Release.Set()
        Other.Join()
        ' Refusing a second copy returns before the timer is started.
        Assert.False(FormsTimer.timer.Enabled)
    End Sub

    <Fact>
    Public Sub StartListsTheSavedCodesAndAppliesTheSavedTime()
        ' The time 5 becomes 5 × 60000 = 300000 ms at Load.
        XmlPage.CreatXMLDocument(0, 5)
        Dim Main As Form1 = ShowForm1(1301, 7203)
        Assert.Equal({"1301", "7203"}, ListedCodes(Main))
        Assert.Equal(300000, FormsTimer.timer.Interval)
    End Sub

    <Fact>
    Public Sub RegisterSavesAndListsAValidCodeAndRefusesTheRest()
        Dim Main As Form1 = ShowForm1(1301)
        Dim Dialog As Form2 = ShowForm2(Main)
        Using Boxes As New MessageBoxCloser
            Register(Dialog, "")
            Register(Dialog, "13a1")
            Register(Dialog, "1300")
            Register(Dialog, "1301")
            Register(Dialog, "7203")
            ' Five entries give four boxes, and the saved list ends with a single 1301, so
            ' entering a code that is already listed adds no copy.
            Assert.Equal({"正しいコードを入力してください", "正しいコードを入力してください", _
                          "正しいコードを入力してください", "登録しています"}, Boxes.Texts)
        End Using
        Assert.Equal({"1301", "7203"}, SavedCodes())
        Assert.Equal({"1301", "7203"}, ListedCodes(Main))
    End Sub

    <Fact>
    Public Sub RegisterAddsNothingWithTenListed()
        ' The codes are 1301 to 1310, so 1311 would be the eleventh.
        Dim Main As Form1 = ShowForm1(Enumerable.Range(1301, 10).ToArray())
        Register(ShowForm2(Main), "1311")
        Assert.Equal(10, SavedCodes().Length)
        Assert.Equal(10, Main.ListBox1.Items.Count)
    End Sub

    <Fact>
    Public Sub IntervalSetInForm2TakesEffectAndIsSaved()
        Dim Dialog As Form2 = ShowForm2(ShowForm1())
        ' Changing the value alone applies the interval and saves it as element 0; no button is
        ' pressed.
        Dialog.NumericUpDown1.Value = 5
        Assert.Equal(300000, FormsTimer.timer.Interval)
        Assert.Equal("5", XmlPage.LoadXMLDocument()(0))
    End Sub

    <Fact>
    Public Sub DeleteAllEmptiesTheCodesAndKeepsTheTime()
        XmlPage.CreatXMLDocument(0, 4)
        Dim Main As Form1 = ShowForm1(1301, 7203)
        ShowForm2(Main).Button2.PerformClick()
        Assert.Empty(SavedCodes())
        Assert.Equal("4", XmlPage.LoadXMLDocument()(0))
        Assert.Empty(Main.ListBox1.Items)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedCodeAndNothingWithoutASelection()
        Dim Main As Form1 = ShowForm1(1301, 7203, 9984)
        Using Boxes As New MessageBoxCloser
            ' Nothing is selected yet, so SelectedIndex is -1.
            Main.Button2.PerformClick()
            Assert.Equal({"削除するコードを選択してください"}, Boxes.Texts)
        End Using
        Assert.Equal(3, SavedCodes().Length)
        ' Row 1 is 7203.
        Main.ListBox1.SelectedIndex = 1
        Main.Button2.PerformClick()
        Assert.Equal({"1301", "9984"}, SavedCodes())
        Assert.Equal({"1301", "9984"}, ListedCodes(Main))
    End Sub

    <Fact>
    Public Sub TimedCheckOpensEachDisclosureOfAListedCodeOnce()
        AssociateViewer()
        Dim Main As Form1 = ShowForm1(1301)
        Using Server As New DisclosureServer
            ' Row 13010 matches the listed 1301 plus its trailing 0; 72030 belongs to the unlisted
            ' 7203, so b.pdf must stay unopened.
            Server.Files("I_list_001_" & Now.ToString("yyyyMMdd") & ".html") = _
                "<table><tr><td>13010</td><td><a href=""a.pdf"">A</a></td></tr>" & _
                "<tr><td>72030</td><td><a href=""b.pdf"">B</a></td></tr></table>"
            Server.Files("a.pdf") = "%PDF-a"
            Server.Files("b.pdf") = "%PDF-b"
            Main.StartApp()
            ' The second check finds a.pdf in OpenedList, so the log keeps one line; 6 is the
            ' length of "%PDF-a".
            Main.StartApp()
        End Using
        Assert.Equal({DisclosureServer.Address & "a.pdf" & vbTab & "6"}, ViewerLines())
    End Sub

    <Fact>
    Public Sub TimedCheckWithoutAServerSaysWhy()
        ' No server is listening, so the request fails to connect and StartApp reports the
        ' failure.
        Dim Main As Form1 = ShowForm1(1301)
        Using Boxes As New MessageBoxCloser
            Main.StartApp()
            Assert.StartsWith("適時開示情報を取得できませんでした。", Assert.Single(Boxes.Texts))
        End Using
    End Sub

    <Fact>
    Public Sub OpenPDFHandsTheViewerTheServersAddressAndWaitsForIt()
        AssociateViewer()
        Using Server As New DisclosureServer
            Server.Files("x.pdf") = "%PDF-1.4"
            ReadPDFDocument.OpenPDF("x.pdf")
        End Using
        ' The server is closed before this check, so the line exists only if OpenPDF waited for
        ' the viewer's download, and the viewer received the full address built from the relative
        ' name.
        Assert.Equal({DisclosureServer.Address & "x.pdf" & vbTab & "8"}, ViewerLines())
    End Sub

    <Fact>
    Public Sub OpenPDFStartsAnUnquotedUpperCaseViewerAndReportsOneThatCannotStart()
        Dim Viewer As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PDFVIEWER.EXE")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PdfViewer.exe"), Viewer, True)
        Using Server As New DisclosureServer, Boxes As New MessageBoxCloser
            Server.Files("x.pdf") = "%PDF-1.4"
            ' An unquoted, upper-case command line must still start the viewer.
            AssociateViewer(Viewer & " %1")
            ReadPDFDocument.OpenPDF("x.pdf")
            AssociateViewer("""/nonexistent/viewer.exe"" ""%1""")
            ReadPDFDocument.OpenPDF("x.pdf")
            ' The start that fails shows exactly one box, and the log keeps only the first
            ' viewer's line.
            Assert.Single(Boxes.Texts)
        End Using
        Assert.Equal({DisclosureServer.Address & "x.pdf" & vbTab & "8"}, ViewerLines())
    End Sub

End Class
