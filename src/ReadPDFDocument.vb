' Opens a document from a configured server location in the program that the current user's
' registry associates with its extension, and waits for that program to close. OpenPDF joins the
' DisclosureServer app setting with the given name, asks GetExtApPath for the executable, and
' starts it with the quoted path as its argument. GetExtApPath tries the per-user Explorer
' association first, falls back to the class registration under HKEY_CLASSES_ROOT, and then trims
' the stored command to the executable.
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.IO

Public Class ReadPDFDocument


    Public Shared Sub OpenPDF(ByVal pdf As String)
        Dim _psInfo As New ProcessStartInfo
        Dim _process As New Process

        '開くソフトのパスを取得する
        Dim pdfPath As String = Configuration.ConfigurationManager.AppSettings("DisclosureServer") + pdf
        Dim Document As New ReadPDFDocument
        Dim exePath As String = Document.GetExtApPath(pdfPath)

        'ファイルを開く
        Try
            '実行するファイル名 (without its quotes, which Mono cannot start)
            _psInfo.FileName = exePath.Trim(""""c)

            '実行するファイルのパラメータ
            _psInfo.Arguments = """" & pdfPath.Replace("""", "%22") & """"

            '新しいウィンドウを開かない
            _psInfo.CreateNoWindow = False

            '通常の大きさのウィンドウを表示する
            _psInfo.WindowStyle = ProcessWindowStyle.Normal

            ' プロセスオブジェクトの起動プロセス情報を設定
            _process.StartInfo = _psInfo

            ' WaitForExit blocks the calling thread, so the caller's form stays unresponsive until
            ' the viewer closes.
            If _process.Start = True Then
                '起動したプロセスが終了するまで待機する
                _process.WaitForExit()
            Else
                MessageBox.Show("起動に失敗しました。", _
                    "エラー", MessageBoxButtons.OK)
            End If
        Catch oExcept As System.InvalidOperationException
            ' Raised when no file name is set, as when the registry lookup found nothing.
            MessageBox.Show(oExcept.Message, _
                "エラー", MessageBoxButtons.OK)
        Catch oExcept As System.ComponentModel.Win32Exception
            ' Raised when the executable cannot be started, for example when the file is missing.
            MessageBox.Show(oExcept.Message, _
                "エラー", MessageBoxButtons.OK)
        End Try
        ' Runs after both success and a handled failure.
        _process.Dispose()
    End Sub
    ''' <summary>
    ''' Resolves the executable for an extension in two stages. Any failure in the first stage,
    ''' including the explicit throws, moves on to the second; failures there are ignored and leave
    ''' an empty result.
    ''' </summary>
    Private Function GetExtApPath(ByVal fpath As String) As String
        Dim ext As String = Path.GetExtension(fpath)
        ' Ensures the key name begins with a dot, as the extension keys below do.
        If ext.Substring(0, 1) <> "." Then ext = "." & ext
        Dim exePath As String = ""
        Dim apn As String = ""
        Dim wKey As RegistryKey
        'apn 最初のレジストリ探索で空で無いことが確定する
        Try
            '既定のソフトを取得 1回で取れるとき
            wKey = Registry.CurrentUser.OpenSubKey( _
                String.Format( _
                "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\{0}", _
                ext))
            If Not wKey Is Nothing Then
                ' The value names an application, which is then looked up under
                ' HKEY_CLASSES_ROOT\Applications.
                apn = CStr(wKey.GetValue("Application"))
                wKey.Close()
            End If
            '既定のソフトを取得 2回掛かるとき
            If apn = "" Then
                wKey = Registry.CurrentUser.OpenSubKey( _
                    String.Format( _
                        "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\{0}\OpenWithList", _
                        ext))

                If Not wKey Is Nothing Then
                    ' MRUList is a string of letters in most-recent order; its first letter is
                    ' itself a value name holding the most recently chosen application.
                    Dim mru As String = CStr(wKey.GetValue("MRUList"))
                    apn = CStr(wKey.GetValue( _
                        mru.Substring(0, 1)))
                    wKey.Close()
                Else
                    Throw New System.Exception
                End If
            End If
            '既定のソフトが取得できたとき
            If apn <> "" Then
                wKey = Registry.ClassesRoot.OpenSubKey( _
                    String.Format( _
                    "Applications\{0}\shell\open\command", _
                    apn) _
                )
                If Not wKey Is Nothing Then
                    ' The default value is the full command line, often with "%1" and other
                    ' arguments, which is trimmed at the end.
                    exePath = CStr(wKey.GetValue(""))
                    wKey.Close()
                Else
                    Throw New System.Exception
                End If
            Else
                Throw New System.Exception
            End If

        Catch
            '別の方法を試行
            Try
                ' Fallback: the extension key's default value names a file type, and that type's
                ' shell\open\command key holds the command line.
                wKey = Registry.ClassesRoot.OpenSubKey(ext)
                If Not wKey Is Nothing Then
                    Dim ftype As String = CStr(wKey.GetValue(""))
                    wKey.Close()
                    wKey = Registry.ClassesRoot.OpenSubKey( _
                        String.Format( _
                        "{0}\shell\open\command", _
                        ftype))
                    If Not wKey Is Nothing Then
                        exePath = CStr(wKey.GetValue(""))
                        wKey.Close()
                    End If
                End If
            Catch
            End Try
        End Try
        ' Cuts the command after the first ".exe" in any case, closing the quote it opens with:
        ' "C:\V\view.exe" "%1" becomes "C:\V\view.exe", C:\V\VIEW.EXE %1 becomes C:\V\VIEW.EXE.
        exePath = Microsoft.VisualBasic.Left(exePath, _
            exePath.IndexOf(".exe", StringComparison.OrdinalIgnoreCase) + 4) + If(exePath.StartsWith(""""), """", "")

        ' With no ".exe" in the command, IndexOf gives -1 and only the first three characters are
        ' kept; an empty command stays empty.
        Return exePath
    End Function
End Class
