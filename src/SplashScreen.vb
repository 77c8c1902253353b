''' <summary>
''' A splash form whose write-only ProgressMsg property shows the given text in its label.
''' </summary>
Public Class SplashScreen

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Public WriteOnly Property ProgressMsg() As String
        Set(ByVal Value As String)
            label1.Text = Value
        End Set
    End Property
End Class
