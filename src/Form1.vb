''' <summary>
''' Animates a red hand sweeping around a blue circle, with the direction read from the first line
''' of a text file when the button is clicked. Each click resets BaseTime and starts the timer, and
''' the loop draws 101 frames with a busy-wait between them. Once more than three seconds have
''' passed, the timer stops and calls the click handler again, so the animation keeps restarting.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '呼び出された後で、初期化を InitializeComponent() 呼び出しの後で追加します。

    End Sub

    Dim Motor As String
    Dim m As Integer
    Dim s As Integer
    Dim g As Graphics = Me.CreateGraphics
    Dim x As Integer
    Dim y As Integer
    Dim t1 As Integer
    Dim t2 As Integer
    Dim BaseTime As DateTime

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim sr As System.IO.StreamReader
        BaseTime = DateTime.Now
        Timer1.Start()

        sr = New System.IO.StreamReader("Motor_20091012.txt")
        Motor = sr.ReadLine
        sr.Close()
        ' With "u" (m=1) the hand turns clockwise: at t1=25, x=200 and y=100. With "d" (m=-1) it
        ' turns the other way: at t1=25, x=0. Any other value gives m=0 and s=1, so every frame
        ' draws x=100, y=0.
        If Motor = "u" Then
            m = 1
            s = 0
        ElseIf Motor = "d" Then
            m = -1
            s = 0
        Else
            m = 0
            s = 1
        End If

        For t1 = 0 To 100 Step 1
            g.Clear(Color.White)
            g.FillEllipse(Brushes.Blue, 50, 50, 100, 100)

            x = 100 * (1 + m * System.Math.Sin(t1 * Math.PI / 50)) '回転の中心とイースト側に延ばす場合（マックス200）
            y = 100 * (1 - Math.Abs(m) * System.Math.Cos(t1 * Math.PI / 50) - s) 'サイン波（マックス土100）

            g.DrawLine(Pens.Red, 100, 100, x, y)

            ' This empty loop only delays each frame, and it holds the UI thread until the frames
            ' are done.
            For t2 = 0 To 5000000
            Next
        Next
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If (DateTime.Now - BaseTime).TotalSeconds > 3 Then
            Timer1.Stop()
            Button1_Click(sender, e)
        End If
    End Sub

End Class
