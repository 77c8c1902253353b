Imports System.Text.RegularExpressions

Public Class Form1

    ' Names of the disclosures already opened while the program runs, so each opens once.
    Private OpenedList As New ArrayList

    Public Sub New()

        'Windows フォーム デザイナ サポートに必要です。
        InitializeComponent()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim XmlPage As New SetXmlDocument
        Dim XmlDoc() As String = XmlPage.LoadXMLDocument()

        ' Element 0 is the saved time in minutes, elements 1 on are the codes; Nothing without a file.
        If XmlPage.IsArrayEx(XmlDoc) = 1 Then
            For idx As Integer = 1 To XmlDoc.Length - 1
                ListBox1.Items.Add(XmlDoc(idx))
            Next
            If XmlDoc(0) IsNot Nothing Then
                ' Minutes to milliseconds, so that a saved interval holds from the start.
                FormsTimer.timer.Interval = Convert.ToInt32(XmlDoc(0)) * 60000
            End If
        End If

    End Sub

    '登録画面を開く
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Form2 expects this form as its Owner; F2 is shared, so it is shown modally and never disposed.
        FormsTimer.F2.ShowDialog(Me)

    End Sub

    '選択したコードを削除する
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim XmlPage As New SetXmlDocument
        Dim row As Integer = ListBox1.SelectedIndex

        If row < 0 Then
            MessageBox.Show("削除するコードを選択してください")
            Exit Sub
        End If

        ' The list keeps stock.xml's order, so the same row is removed from both.
        XmlPage.DeleteXMLDocument(row)
        ListBox1.Items.RemoveAt(row)

    End Sub

    ''' <summary>
    ''' The timed check: fetches today's first listing page and opens each new disclosure of a
    ''' listed code.
    ''' </summary>
    Public Sub StartApp()

        Dim Splash As New SplashScreen
        Dim Server As String = Configuration.ConfigurationManager.AppSettings("DisclosureServer")
        Dim Html As String

        Splash.Show()
        Splash.ProgressMsg = "適時開示情報を取得しています..."
        Splash.Refresh()
        Try
            Dim Http As WinHttp.WinHttpRequest = CreateWinHttpRequest()
            Http.Open("GET", Server & "I_list_001_" & Now.ToString("yyyyMMdd") & ".html", False)
            Http.Send()
            Html = Http.ResponseText
        Catch ex As Exception
            ' No connection ends this check; the timer goes on.
            Splash.Close()
            MessageBox.Show("適時開示情報を取得できませんでした。" & vbCrLf & ex.Message)
            Exit Sub
        End Try
        Splash.Close()

        ' The server lists five-digit codes: 1301 appears as 13010.
        For Each Row As Match In Regex.Matches(Html, "<tr[\s>].*?</tr>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            For Each Code As Object In ListBox1.Items
                If Regex.IsMatch(Row.Value, "<td[^>]*>\s*" & Code.ToString() & "0\s*</td>", RegexOptions.IgnoreCase) Then
                    Dim Link As Match = Regex.Match(Row.Value, "href=""?([^"">\s]+\.pdf)", RegexOptions.IgnoreCase)
                    If Link.Success AndAlso Not OpenedList.Contains(Link.Groups(1).Value) Then
                        OpenedList.Add(Link.Groups(1).Value)
                        ReadPDFDocument.OpenPDF(Link.Groups(1).Value)
                    End If
                End If
            Next
        Next

    End Sub
End Class
