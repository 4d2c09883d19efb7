' The library behind MYUSER: a window with a picture box, its keys, a back buffer, a key config.
Namespace UserDefault

    Public Class cUserDefault
        Public MYFASTVGAANIMATION As New cFastVGAAnimation
        Public MYMKKEYCONFIG As New cMKKeyConfig
        Private MyForm As Form
        Private MyPictureG As Graphics
        Private MyKeyAsci As Char
        ''' <summary>
        ''' Holds every key that is down now. Auto-repeated KeyDown events add nothing new because a
        ''' set ignores duplicates, and KeyUp removes the key.
        ''' </summary>
        Private MyKeysDown As New HashSet(Of Keys)
        ''' <summary>
        ''' Starts False. Once it is set, every later FormClosing lets the window close.
        ''' </summary>
        Private MyCloseRequest As Boolean

        ' A user's close is only noted; the window stays until CloseViewPort or DeleteViewPort.
        Public Sub ShowViewPort()
            MyForm = New Form With {.ClientSize = New Size(640, 480)}
            MyForm.Controls.Add(New PictureBox With {.Dock = DockStyle.Fill})
            AddHandler MyForm.KeyPress, Sub(s, e) MyKeyAsci = e.KeyChar
            AddHandler MyForm.KeyDown, Sub(s, e) MyKeysDown.Add(e.KeyCode)
            AddHandler MyForm.KeyUp, Sub(s, e) MyKeysDown.Remove(e.KeyCode)
            ' The first close is cancelled but sets MyCloseRequest, so a user's click leaves the
            ' window open while CheckViewPort reports True. A second Close then goes through.
            AddHandler MyForm.FormClosing, Sub(s, e)
                                               e.Cancel = Not MyCloseRequest
                                               MyCloseRequest = True
                                           End Sub
            MyForm.Show()
            ' This is taken after Show, so the box is on screen, and it draws straight onto the
            ' box.
            MyPictureG = GetPictureBox.CreateGraphics
        End Sub

        Public Function GetPictureBox() As PictureBox
            ' The PictureBox added in ShowViewPort is the form's only control, so index 0 finds
            ' it. Call this only after ShowViewPort.
            Return MyForm.Controls(0)
        End Function

        Public Function GetPictureG() As Graphics
            Return MyPictureG
        End Function

        ' The key typed last, once.
        Public Function GetKeyAsci() As Char
            ' Returns the last char typed since the previous call and then clears it, so a second
            ' call before another key press gives vbNullChar. Any earlier keys typed between calls
            ' are lost.
            GetKeyAsci = MyKeyAsci
            MyKeyAsci = vbNullChar
        End Function

        Public Function GetKeyScann(ByVal Code As Keys) As Boolean
            Return MyKeysDown.Contains(Code)
        End Function

        Public Function CheckViewPort() As Boolean
            ' Pumps pending window messages, so the key and close handlers above run only while a
            ' loop keeps calling this.
            Application.DoEvents()
            Return MyCloseRequest
        End Function

        Public Sub CloseViewPort()
            ' The flag is set first so that FormClosing does not cancel this close.
            MyCloseRequest = True
            MyForm.Close()
        End Sub

        Public Sub DeleteViewPort()
            MyForm.Dispose()
        End Sub
    End Class

    Public Class cFastVGAAnimation
        Public MYFASTVGA As New cFastVGA

        Public Sub Aktiviere(ByVal Breite As Integer, ByVal Hoehe As Integer)
            ' This must run before any cFastVGA drawing, because that drawing uses this bitmap and
            ' its Graphics.
            MYFASTVGA.Puffer = New Bitmap(Breite, Hoehe)
            MYFASTVGA.PufferG = Graphics.FromImage(MYFASTVGA.Puffer)
        End Sub

        Public Sub DeAktiviere()
            ' The Graphics is released before the Bitmap it draws on.
            MYFASTVGA.PufferG.Dispose()
            MYFASTVGA.Puffer.Dispose()
        End Sub
    End Class

    Public Class cFastVGA
        Friend Puffer As Bitmap
        Friend PufferG As Graphics

        Public Sub StartSynchronisation()
            ' Begins a frame: TextAusgabe draws into the cleared buffer and EndeSynchronisation
            ' shows it, for example on GetPictureG.
            PufferG.Clear(Color.Black)
        End Sub

        Public Sub TextAusgabe(ByVal X As Integer, ByVal Y As Integer, ByVal Text As String, ByVal Flag As Boolean)
            PufferG.DrawString(Text, SystemFonts.DefaultFont, Brushes.White, X, Y)
        End Sub

        Public Sub EndeSynchronisation(ByVal G As Graphics)
            ' Copies the whole buffer at its own pixel size to the top-left corner of G.
            G.DrawImageUnscaled(Puffer, 0, 0)
        End Sub
    End Class

    Public Class cMKKeyConfig
        Public path_of_config As String
        Public name_of_config As String
        Public use_co As Keys

        Public Sub read_co()
            ' The two strings are joined with nothing between them, so path_of_config needs its
            ' own trailing separator. The file text must name a Keys member, or Parse throws.
            use_co = [Enum].Parse(GetType(Keys), IO.File.ReadAllText(path_of_config & name_of_config))
        End Sub
    End Class

End Namespace
