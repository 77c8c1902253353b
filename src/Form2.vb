' Lets the user register four-digit codes and choose a timer interval in minutes, saving both
' through SetXmlDocument and mirroring the codes in the owning Form1's ListBox1. The form must be
' shown with a Form1 as its Owner, because the button handlers cast Owner to reach that list.
' FormsTimer is the entry point: it allows one running instance through a named mutex, starts a
' shared Windows Forms timer, and runs Form1, calling Form1.StartApp on each tick. The interval
' chosen here goes both into that shared timer and into the XML file, which Form2_Load reads back.
Option Strict On
Imports Microsoft.Win32

Public Class Form2

    ''' <summary>
    ''' Used by Button1_Click and NumericUpDown1_ValueChanged; the other handlers create their own
    ''' instances, which read and write the same stock.xml file.
    ''' </summary>
    Private XmlPage As New SetXmlDocument

    Public Sub New()

        'Windows フォーム デザイナ サポートに必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Validates the typed code, rejects codes already in Form1's list, then saves the code to the
    ''' XML file and adds it to the list; every path clears and refocuses the text box.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim Form1 As Form1 = CType(Me.Owner, Form1)

        Dim code As Integer     'コード
        Dim Timing As Integer = 0   '時間
        Dim cash_code As Integer    'キャッシュしているコードを格納
        ' The list size doubles as the registration limit: with 10 or more entries a new code is
        ' dropped without a message.
        Dim list_cnt As Integer = Form1.ListBox1.Items.Count     'リストボックスの挿入数

        Select Case TextBox1.Text
            Case String.Empty
                MessageBox.Show("正しいコードを入力してください")
            Case Else
                If IsNumeric(TextBox1.Text) Then 'テキストがnumericか？
                    code = Integer.Parse(TextBox1.Text) '入力されたテキストを数値に変える
                    ' Accepts only four-digit values above 1300: "1301" and "9999" pass, while
                    ' "1300", "999" and "12345" fail. Integer.Parse drops leading zeros, so "0123"
                    ' becomes 123 and fails the length test.
                    If Len(CStr(code)) > 3 And Len(CStr(code)) < 5 And code > 1300 Then 'テキストの入力値が0以上でる？
                        ' An empty list has nothing to compare, so control falls through to the
                        ' save; only a count of 10 or more stops it below.
                        If list_cnt > 0 And list_cnt < 10 Then
                            For idx As Integer = 0 To list_cnt - 1
                                cash_code = Convert.ToInt32(Form1.ListBox1.Items(idx))
                                If code = cash_code Then
                                    MessageBox.Show("登録しています")
                                    TextBox1.Text = Nothing
                                    TextBox1.Focus()
                                    Exit Sub
                                End If
                            Next
                        Else
                            If list_cnt > 9 Then
                                TextBox1.Text = Nothing
                                TextBox1.Focus()
                                Exit Sub
                            End If
                        End If

                        ' Time is passed as 0, so CreatXMLDocument takes its code branch and
                        ' leaves the stored interval alone.
                        XmlPage.CreatXMLDocument(code, Timing)
                        Form1.ListBox1.Items.Add(code)
                    Else
                        MessageBox.Show("正しいコードを入力してください")
                    End If
                Else
                    MessageBox.Show("正しいコードを入力してください")
                End If
        End Select

        TextBox1.Text = Nothing
        TextBox1.Focus()

    End Sub

    ''' <summary>
    ''' Loads the saved settings and shows the interval in minutes in NumericUpDown1; element 0 of
    ''' the loaded array is the saved time.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim XmlPage As New SetXmlDocument
        Dim XmlDoc() As String = XmlPage.LoadXMLDocument()

        Dim XmlDocLength As Integer
        Dim timerInterval As Integer
        Dim xmlcode As String = Nothing


        If XmlDoc IsNot Nothing Then    'XmlDocをnullかチェック
            XmlDocLength = XmlDoc.Length
            If XmlDocLength <> 0 Then   'XmlDocの要素数が0でないならコードを保持
                xmlcode = XmlDoc(0)
            End If
        End If

        timerInterval = FormsTimer.timer.Interval

        'NumericUpDownの設定
        NumericUpDown1.Minimum = 1
        ' The range must be set before Value is assigned below, because Value has to lie between
        ' Minimum and Maximum.
        NumericUpDown1.Maximum = 10
        NumericUpDown1.Increment = 1

        'NumericUpDownの値設定
        If XmlDoc IsNot Nothing Then
            If XmlDoc(0) Is Nothing Then
                ' Falls back to the running timer, for example 180000 ms / 60000 shows 3.
                NumericUpDown1.Value = Convert.ToDecimal(timerInterval / 60000)
            Else
                ' Index 0 holds the saved minutes as text, such as "5". If it differs from the
                ' timer, setting Value raises ValueChanged, which pushes it into the timer.
                NumericUpDown1.Value = Convert.ToDecimal(XmlDoc(0))
            End If
        Else
            NumericUpDown1.Value = Convert.ToDecimal(timerInterval / 60000)
        End If
        ' ReadOnly blocks typing, so only the spin buttons change the value, keeping it a whole
        ' number from 1 to 10.
        NumericUpDown1.ReadOnly = True

    End Sub

    ''' <summary>
    ''' Applies the chosen minutes to the shared timer and saves them only when they differ from the
    ''' current interval. Example: choosing 5 while the timer runs at 180000 ms sets 300000 ms and
    ''' stores time 5.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged

        Dim timerInterval As Integer
        Dim time As Integer
        Dim code As Integer = 0


        timerInterval = FormsTimer.timer.Interval
        time = Decimal.ToInt32(NumericUpDown1.Value)
        If timerInterval / 60000 <> time Then
            FormsTimer.timer.Interval = time * 60000
            ' Code 0 makes CreatXMLDocument take its time branch.
            XmlPage.CreatXMLDocument(code, time)
        End If

    End Sub

    '入力されたテキストが指定された長さに達したら自動的にフォーカスを移す
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        If TextBox1.TextLength = TextBox1.MaxLength Then
            Button1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Clears every saved code from the XML file and from Form1's list; with an empty list nothing
    ''' is touched.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim XmlPage As New SetXmlDocument

        Dim Form1 As Form1 = CType(Me.Owner, Form1)

        If 0 < Form1.ListBox1.Items.Count Then
            XmlPage.AllDeleteXMLDocument()
            Form1.ListBox1.Items.Clear()
        End If

    End Sub
End Class

''' <summary>
''' Holds the shared Form1, Form2 and timer instances used across the program, plus the startup
''' entry point.
''' </summary>
Public Class FormsTimer

    Public Shared F1 As New Form1
    Public Shared F2 As New Form2
    Public Shared timer As New System.Windows.Forms.Timer


    <STAThread()> _
    Shared Sub Main()
        ' The named mutex is system-wide, so a second copy started while the first holds it sees
        ' WaitOne(0) return False at once and quits.
        Dim mutex As New Threading.Mutex(False, "MyName")
        'すでに起動していると、WaitOneはfalseを返す
        If mutex.WaitOne(0, False) = False Then
            'すでに起動していると判断する
            System.Windows.Forms.MessageBox.Show("多重起動はできません。")
            Return
        End If

        'クラス初期化
        Dim obj As New FormsTimer
        '実行処理
        obj.Run()

        ' Reached only after Application.Run returns, when Form1 has closed.
        mutex.ReleaseMutex()
    End Sub


    ''' <summary>
    ''' Application.Run blocks here until Form1 closes, and the timer raises Tick on that message
    ''' loop.
    ''' </summary>
    Sub Run()
        '  Clock を Tick その１。イベントハンドラーを設定します。


        AddHandler FormsTimer.timer.Tick, AddressOf Me.MyClock

        FormsTimer.timer.Interval = 180000  ' 3 分。単位はミリ秒


        ' フォームを作成する前にタイマーを起動してしまう
        FormsTimer.timer.Enabled = True     ' Timer を起動

        System.Windows.Forms.Application.Run(F1)


    End Sub

    '  Timer を Tick その２。イベント処理内容を記述します。
    Sub MyClock(ByVal sender As Object, ByVal e As EventArgs)
        ' Runs on the UI thread at every interval, so no other messages are handled until StartApp
        ' returns.
        F1.StartApp()
    End Sub

End Class
