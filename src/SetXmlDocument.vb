' Stores registered codes and a timer interval in minutes in stock.xml under the user's local
' application data folder. The stock_data root holds at most one time element, kept as the first
' child, followed by up to ten code elements in the order they were added. CreatXMLDocument
' creates or updates the file, LoadXMLDocument returns the time at index 0 and the codes after it,
' and the delete methods remove codes by position or all at once. Each method loads and saves the
' whole file itself, so instances share nothing but the file.
Imports System.Xml


Public Class SetXmlDocument

    ''' <summary>
    ''' Adds one code or sets the time. A non-zero code wins and time is ignored. With both values
    ''' zero, an existing file is left untouched, while a missing file is still created with an
    ''' empty root.
    ''' </summary>
    Public Sub CreatXMLDocument(ByVal code As Integer, ByVal time As Integer)

        Dim XmlDoc As New XmlDocument
        Dim XmlFileFolder As String
        Dim CodeName As String = "code"
        Dim TimeName As String = "time"
        Dim CodeElement As XmlElement
        Dim NewCodeText As XmlText
        Dim NewCodeElement As XmlElement
        Dim NewTimeElement As XmlElement
        Dim Xmlcodelist As XmlNodeList
        Dim Xmlnode As XmlNode
        Dim cnt As Integer

        XmlFileFolder = Application.LocalUserAppDataPath

        If System.IO.File.Exists(XmlFileFolder & "\stock.xml") Then 'ファイルがあるかのチェック

            XmlDoc.Load(XmlFileFolder & "\stock.xml")

            CodeElement = XmlDoc.DocumentElement    'ドキュメントエレメントを読み込む
            ' A root with no children takes the else branch, which performs the same code and time
            ' updates.
            If CodeElement.HasChildNodes = True Then    'XMLドキュメントが空かどうかチェック
                If code <> 0 Then    'codeが0でないときこの処理にはいる
                    'Xmlノードをオブジェクトに格納
                    Xmlcodelist = CodeElement.GetElementsByTagName(CodeName)
                    cnt = Xmlcodelist.Count
                    ' Ten codes is the cap: with cnt already at 10, the method exits without
                    ' saving, so an eleventh code never reaches the file.
                    If cnt < 10 And cnt >= 0 Then 'countの要素数が10未満かつ０以上の時
                        'Xmlドキュメントに加えるノードの作成・追加
                        For Each Xmlnode In Xmlcodelist
                        Next

                        NewCodeElement = XmlDoc.CreateElement(CodeName)
                        NewCodeText = XmlDoc.CreateTextNode(code.ToString)
                        NewCodeElement.AppendChild(NewCodeText)
                        CodeElement.AppendChild(NewCodeElement)
                        XmlDoc.AppendChild(CodeElement)
                    Else
                        Exit Sub
                    End If
                ElseIf time <> 0 Then    'timeが0でないときこの処理にはいる
                    'Xmlノードをオブジェクトに格納
                    Xmlcodelist = CodeElement.GetElementsByTagName(TimeName)
                    If Xmlcodelist.Item(0) Is Nothing Then    '一番目をnullでないか
                        NewTimeElement = XmlDoc.CreateElement(TimeName)
                        NewTimeElement.AppendChild(XmlDoc.CreateTextNode(time.ToString))
                        CodeElement.AppendChild(NewTimeElement)
                        ' InsertBefore on a node already in the tree moves it, so the new time
                        ' element ends up first, ahead of any codes.
                        CodeElement.InsertBefore(NewTimeElement, CodeElement.FirstChild)
                    Else
                        ' Updating in place keeps a single time element; for example, a stored 3
                        ' becomes 5.
                        Xmlcodelist.Item(0).InnerText = time.ToString
                    End If
                Else
                    Exit Sub
                End If
            Else    'XMLドキュメントが空のとき
                If code <> 0 Then    'codeが0でないときこの処理にはいる
                    NewCodeElement = XmlDoc.CreateElement(CodeName)
                    NewCodeText = XmlDoc.CreateTextNode(code.ToString)
                    NewCodeElement.AppendChild(NewCodeText)
                    CodeElement.AppendChild(NewCodeElement)
                    XmlDoc.AppendChild(CodeElement)
                ElseIf time <> 0 Then    'timeが0でないときこの処理にはいる
                    Xmlcodelist = CodeElement.GetElementsByTagName(TimeName)
                    If Xmlcodelist.Item(0) Is Nothing Then    '一番目をnullでないか
                        NewTimeElement = XmlDoc.CreateElement(TimeName)
                        NewTimeElement.AppendChild(XmlDoc.CreateTextNode(time.ToString))
                        CodeElement.AppendChild(NewTimeElement)
                        CodeElement.InsertBefore(NewTimeElement, CodeElement.FirstChild)
                    Else
                        Xmlcodelist.Item(0).InnerText = time.ToString
                    End If
                Else
                    Exit Sub
                End If
            End If
        Else    'ファイルがないときはファイルを作成する

            Dim Xmldeclaration As XmlDeclaration
            Dim Xmlelement As XmlElement
            Dim Xmlcomment As XmlComment
            Dim AppendElement As XmlElement
            Dim ApText As XmlText

            ' Builds a fresh document with a declaration, the stock_data root, and a comment
            ' placed after the root.
            Xmldeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
            XmlDoc.AppendChild(Xmldeclaration)

            Xmlelement = XmlDoc.CreateElement("stock_data")
            XmlDoc.AppendChild(Xmlelement)

            Xmlcomment = XmlDoc.CreateComment("Commet:銘柄コード")
            XmlDoc.InsertAfter(Xmlcomment, Xmlelement)

            If code <> 0 Then  'コードをドキュメントに追加
                AppendElement = XmlDoc.CreateElement(CodeName)
                ApText = XmlDoc.CreateTextNode(code.ToString)
                AppendElement.AppendChild(ApText)
                Xmlelement.AppendChild(AppendElement)
            ElseIf time <> 0 Then   '時間をドキュメントに追加
                AppendElement = XmlDoc.CreateElement(TimeName)
                ApText = XmlDoc.CreateTextNode(time.ToString)
                AppendElement.AppendChild(ApText)
                ' Inserted as the first child so the time comes before any codes added later.
                Xmlelement.InsertBefore(AppendElement, Xmlelement.FirstChild)
            End If

            XmlDoc.AppendChild(Xmlelement)
        End If

        'XMLドキュメントの保存
        Try
            ' Only XmlException is caught here; other save failures, such as IO errors, reach the
            ' caller.
            XmlDoc.Save(XmlFileFolder & "\stock.xml")
        Catch ex As XmlException
        End Try
    End Sub

    '戻り値にストリングの配列を使い、①時間②コードを格納した配列を返す
    Public Function LoadXMLDocument() As String()

        Dim XmlDoc As New XmlDocument
        Dim node As XmlNode
        Dim Data() As String
        Dim XmlFileFolder As String
        Dim CodeElement As XmlElement
        Dim Xmlcodelist As XmlNodeList
        Dim cnt As Integer = 1

        XmlFileFolder = Application.LocalUserAppDataPath

        ' Any failure, including a missing file, is swallowed and the function returns Nothing,
        ' which Form2_Load treats as no saved time.
        Try
            XmlDoc.Load(XmlFileFolder & "\stock.xml")

            'ドキュメントエレメントの読み込み
            CodeElement = XmlDoc.DocumentElement
            'Xmlノードをオブジェクトに格納
            Xmlcodelist = CodeElement.GetElementsByTagName("code")

            ' ReDim with upper bound n allocates n + 1 slots, leaving room for the time at index
            ' 0; with no codes, only the time slot exists.
            ReDim Data(Xmlcodelist.Count)
            ' With more than ten codes, the code slots stay Nothing.
            If Xmlcodelist.Count < 11 And Xmlcodelist.Count > 0 Then   '要素数が10以下のとき
                For Each node In Xmlcodelist
                    Data(cnt) = node.InnerText
                    cnt += 1
                Next
            End If

            Xmlcodelist = CodeElement.GetElementsByTagName("time")
            If Xmlcodelist.Count > 0 Then
                node = Xmlcodelist.Item(0)
                ' Without a time element, index 0 stays Nothing, which Form2_Load checks before
                ' reading it.
                Data(0) = node.InnerText
            End If
            LoadXMLDocument = Data

        Catch ex As XmlException
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Removes the code at zero-based position row among the code elements; since no value is
    ''' assigned, it returns 0.
    ''' </summary>
    Public Function DeleteXMLDocument(ByVal row As Integer) As Integer

        Dim XmlDoc As New XmlDocument
        Dim XmlFileFolder As String
        Dim CodeElement As XmlElement
        Dim Xmlcodelist As XmlNodeList

        XmlFileFolder = Application.LocalUserAppDataPath

        XmlDoc.Load(XmlFileFolder & "\stock.xml")
        CodeElement = XmlDoc.DocumentElement

        'Xmlノードをオブジェクトに格納
        Xmlcodelist = CodeElement.GetElementsByTagName("code")

        'ノードを削除する
        If Xmlcodelist.Count > 0 Then
            ' Removing from the root works because code elements are direct children of
            ' stock_data.
            CodeElement.RemoveChild(Xmlcodelist.Item(row))
        End If

        XmlDoc.Save(XmlFileFolder & "\stock.xml")
    End Function

    '全削除機能
    Public Function AllDeleteXMLDocument() As Integer

        Dim XmlDoc As New XmlDocument
        Dim XmlFileFolder As String
        Dim CodeElement As XmlElement
        Dim i As Integer


        XmlFileFolder = Application.LocalUserAppDataPath

        XmlDoc.Load(XmlFileFolder & "\stock.xml")
        CodeElement = XmlDoc.DocumentElement
        ' The bound is computed once, so the loop removes exactly as many trailing children as
        ' there were codes. Because the time element is kept first, it survives: time plus three
        ' codes loses its last three children, leaving only time.
        For i = 0 To CodeElement.GetElementsByTagName("code").Count - 1
            CodeElement.RemoveChild(CodeElement.LastChild)
        Next

        XmlDoc.Save(XmlFileFolder & "\stock.xml")

    End Function

    '関数：IsArrayEx
    Function IsArrayEx(ByVal varArray() As Object) As Integer

        ' Returns 1 for a non-empty array, 0 for an empty array or on error, and -1 when the
        ' argument is not an array, such as Nothing.
        On Error GoTo NoArray
        If IsArray(varArray) Then  'この時ばかりは、IsArray関数のお世話に
            IsArrayEx = IIf(UBound(varArray) >= 0, 1, 0)
        Else
            IsArrayEx = -1
        End If
        Exit Function
NoArray:
        IsArrayEx = 0
        Exit Function

    End Function
End Class
