' Creates a WinHttp.WinHttpRequest COM object by trying the newest ProgID first and falling back
' to older ones. If none can be created, it raises a numbered runtime error with a descriptive
' message. CreateWinHttpRequest relies on On Error Resume Next to catch each failed CreateObject,
' then hands off to ErrRaise, which builds the message and raises it to the caller.
Imports System.Windows.Forms


Module Module1

    ''' <summary>
    ''' Numbering starts at 1, so the members are 1 through 4; only the first has its own message in
    ''' ErrRaise.
    ''' </summary>
    Private Enum RunTimeError
        rteFailCreateWinHttpRequest = 1
        rteFailCreateXMLHTTP
        rteFailCreateXMLDOM
        rteFailCreateSoapClient
    End Enum

    Public Function CreateWinHttpRequest() As WinHttp.WinHttpRequest
        On Error Resume Next

        Const ProgID As String = "WinHttp.WinHttpRequest"
        Dim Obj As WinHttp.WinHttpRequest
        Dim V As Object

        ' バージョン番号の高いものから順にオブジェクト作成を試行します。
        For Each V In New Object() {ProgID & ".5.1", _
                                    ProgID & ".5", _
                                    ProgID}

            ' Under Resume Next, a failed CreateObject or cast sets Err.Number instead of
            ' throwing.
            Obj = CType(CreateObject(CStr(V)), WinHttp.WinHttpRequest)
            If Err.Number = 0 Then Return Obj
            ' Clears the error so the next ProgID is judged on its own result.
            Err.Clear()

        Next V

        'すべて失敗したなら、例外処理（エラー処理）へ
        If Not Obj Is Nothing Then Return Obj

        ' Restores normal error handling so the error raised by ErrRaise reaches the caller
        ' instead of being swallowed.
        On Error GoTo 0

        ErrRaise(RunTimeError.rteFailCreateWinHttpRequest)

        Return Obj

    End Function

    Private Sub ErrRaise(ByVal ErrNumber As RunTimeError, _
                         ByVal ParamArray Keywords() As Object)
        '
        ' ErrNumberにはVBの仮想エラー定数を、Keywordsにはエラーメッセージ中の
        ' キーワードを置き換える文字列を与えると、実行時エラーを発生します。
        '
        'このモジュールのソースコードでは、WinHTTP オブジェクトを作成できない場合に
        '例外（エラー）を発生します。
        '
        Const Desc As String = _
            "WinHttpRequest オブジェクトの作成に失敗しました。" & vbCrLf & _
            "WinHTTP ライブラリが存在しないか、レジストリに正常に登録されていない可能性があります。" & vbCrLf & _
            "最新の WinHTTP ライブラリは、下記からダウンロード可能です。" & vbCrLf & _
            "http://www.microsoft.com/downloads/results.aspx?freetext=WinHTTP&displaylang=ja"
        Dim Src As String = _
            Application.ProductName & ".mCreateObject"

        Dim Msg As String
        Dim I As Integer

        Select Case ErrNumber
            Case RunTimeError.rteFailCreateWinHttpRequest      'WinHttpRequest オブジェクトの生成エラー
                Msg = Desc

            Case Else
                Msg = "未定義のエラーです。"
        End Select

        ' Replaces placeholders from the highest index down, so "@10" is replaced before "@1" can
        ' consume its first two characters. With no keywords, UBound is -1 and the loop does not
        ' run.
        For I = UBound(Keywords) To LBound(Keywords) Step -1
            Msg = Replace(Msg, "@" & CStr(I + 1), CStr(Keywords(I)))
        Next I

        ' For a failed WinHttpRequest creation, the caller sees Err.Number = vbObjectError + 1.
        Err.Raise(Number:=vbObjectError + ErrNumber, _
                  Source:=Src, _
                  Description:=Msg)

    End Sub

End Module
