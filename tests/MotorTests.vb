' Form1's tests. They share Motor_20091012.txt in the working directory, so they stay in one class.
Public Class MotorTests

    ''' <summary>
    ''' Looks up a non-public instance field of Form1 by name, so tests can read or set the form's
    ''' private state.
    ''' </summary>
    Private Shared Function Field(name As String) As FieldInfo
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    Private Shared Function ShownForm(line As String) As Form1
        ' The file is written before the form is constructed, so the form sees only this one line
        ' followed by a line break.
        File.WriteAllText("Motor_20091012.txt", line & vbCrLf)
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Keeps handling window messages for the given time, checking every 10 ms, so timer ticks can
    ''' run on the test thread.
    ''' </summary>
    Private Shared Sub Pump(seconds As Double)
        Dim until = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Public Sub StartOpensTheProgramAndKeepsItRunning()
        Dim exe = GetType(Form1).Assembly.Location
        Dim info As New ProcessStartInfo("mono", """" & exe & """") With {
            .WorkingDirectory = Path.GetDirectoryName(exe), .UseShellExecute = False}
        Using program = Process.Start(info)
            ' The test passes only if the program is still running after 4 seconds; it is then
            ' killed so it does not outlive the test.
            Dim exited = program.WaitForExit(4000)
            If Not exited Then program.Kill()
            Assert.False(exited)
        End Using
    End Sub

    <Fact>
    Public Sub MotorStartTurnsAsTheFirstLineSaysAndEndsStraightUp()
        ' Each tuple holds the file's line and the expected m and s: "u" gives 1 and 0, "d" gives
        ' -1 and 0, and an empty line gives 0 and 1.
        For Each c In {Tuple.Create("u", 1, 0), Tuple.Create("d", -1, 0), Tuple.Create("", 0, 1)}
            Using form = ShownForm(c.Item1)
                CType(form.Controls("Button1"), Button).PerformClick()
                Assert.Equal(c.Item2, Field("m").GetValue(form))
                Assert.Equal(c.Item3, Field("s").GetValue(form))
                Using shot As New Bitmap(200, 200)
                    Using g = Graphics.FromImage(shot)
                        ' Captures the top-left 200 by 200 pixels of the form's client area from
                        ' the screen, so the checks read what was actually drawn.
                        g.CopyFromScreen(form.PointToScreen(Point.Empty), Point.Empty, shot.Size)
                    End Using
                    Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(100, 30).ToArgb())
                    Assert.Equal(Color.Blue.ToArgb(), shot.GetPixel(70, 120).ToArgb())
                End Using
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TimerRunsAgainOnceThreeSecondsHavePassedAndReadsTheFileAnew()
        Using form = ShownForm("u")
            CType(form.Controls("Button1"), Button).PerformClick()
            File.WriteAllText("Motor_20091012.txt", "d" & vbCrLf)
            Pump(0.5)
            Assert.Equal(1, Field("m").GetValue(form))
            Dim baseTime = Field("BaseTime")
            ' Moves BaseTime 3 seconds earlier, so the form counts 3 seconds as having passed
            ' without the test waiting for them.
            baseTime.SetValue(form, CDate(baseTime.GetValue(form)).AddSeconds(-3))
            Pump(1)
            Assert.Equal(-1, Field("m").GetValue(form))
        End Using
    End Sub

End Class
