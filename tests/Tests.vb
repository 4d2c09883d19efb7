' Runs the jobs in windows under Xvfb, keys sent by xdotool. Start it from src/.
Module Tests
    Private Passed, Failed As Integer

    Private Sub Check(ByVal Name As String, ByVal Ok As Boolean)
        ' In a one-line If, everything after Else belongs to it, so a failure both counts and
        ' prints its name.
        If Ok Then Passed += 1 Else Failed += 1 : Console.WriteLine("FAILED: " & Name)
    End Sub

    ' Each tick, pumped by the job's loop, notes what the window shows, then sends a command or closes it.
    Private Function Frames(ByVal User As UserDefault.cUserDefault, ByVal Job As Action, ByVal ParamArray Commands() As String) As List(Of String)
        Dim Shown As New List(Of String)
        ' A forms Timer ticks only while messages are pumped, which here happens in the job's own
        ' loop through CheckViewPort.
        Dim T As New Timer With {.Interval = 500, .Enabled = True}
        AddHandler T.Tick, Sub()
                               Dim Box = User.GetPictureBox, Picture As New Bitmap(Box.Width, Box.Height)
                               ' Captures what the box shows on screen. Its bytes, turned into
                               ' Base64, let frames be compared as plain strings.
                               Graphics.FromImage(Picture).CopyFromScreen(Box.PointToScreen(Point.Empty), Point.Empty, Picture.Size)
                               Shown.Add(Convert.ToBase64String(New ImageConverter().ConvertTo(Picture, GetType(Byte()))))
                               ' With n commands there are n+1 frames: two commands give W(0)
                               ' before, W(1) after the first and W(2) after the second.
                               ' WaitForExit lets each command finish before the next frame, and
                               ' the final Close is the user close that CheckViewPort reports,
                               ' which ends the job.
                               If Shown.Count > Commands.Length Then T.Dispose() : Box.FindForm.Close() Else Diagnostics.Process.Start("xdotool", Commands(Shown.Count - 1)).WaitForExit()
                           End Sub
        Job()
        Return Shown
    End Function

    Public Sub Main()
        Dim W = Frames(WinMain.MYUSER, AddressOf WinMain.MyOnEventUser, "mousemove 300 300 keydown space", "keyup space")
        Check("WinMain shows the other text while the key of controlconfig.ini is held", W(0) <> W(1))
        Check("GetKeyScann is False again once the key is released", W(2) = W(0))

        Dim User As New UserDefault.cUserDefault
        Const Hidden = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
        ' MYUSER must be replaced before USERMAIN runs, so that it drives this User.
        GetType(MyMain).GetField("MYUSER", Hidden).SetValue(Nothing, User)
        Dim M = Frames(User, Sub() GetType(MyMain).GetMethod("USERMAIN", Hidden).Invoke(Nothing, Nothing), "type a", "type b")
        Check("MyMain shows each key typed", M(0) <> M(1) And M(1) <> M(2))

        User = New UserDefault.cUserDefault
        Dim Typed = ""
        Frames(User, Sub()
                         User.ShowViewPort()
                         Do
                             ' Most passes add vbNullChar. A single "c" left after removing them
                             ' shows the key was handed on only once.
                             Typed &= User.GetKeyAsci
                         Loop Until User.CheckViewPort
                     End Sub, "type c")
        Check("GetKeyAsci hands a typed key on once, else vbNullChar", Typed.Replace(vbNullChar, "") = "c")

        Console.WriteLine(Passed & " passed, " & Failed & " failed")
        ' A nonzero exit code marks the run as failed.
        If Failed > 0 Then Environment.Exit(1)
    End Sub
End Module
