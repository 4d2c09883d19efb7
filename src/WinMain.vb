''' <summary>
''' Main loads key settings from controlconfig.ini, opens a viewport and then redraws each frame
''' with text saying whether the configured key is held, until the viewport check returns true. The
''' module fields keep the exit flag and the text between frames.
''' </summary>
Friend Module WinMain
    Public MyDeviceLoost As Boolean
    Public MYUSER As New UserDefault.cUserDefault
    Private OkyWeiter As Boolean
    Private Texter As String


    <STAThread()> _
    Public Sub Main()
        MyOnEventUser()
        End
    End Sub ' Main

    Public Sub MyOnEventUser()
        'Arbeitsverzeichnis setzen
        MYUSER.MYMKKEYCONFIG.path_of_config = ""
        MYUSER.MYMKKEYCONFIG.name_of_config = "controlconfig.ini"
        ' Must run before the loop, because the key scan reads use_co.
        MYUSER.MYMKKEYCONFIG.read_co()

        MYUSER.ShowViewPort()
        MYUSER.MYFASTVGAANIMATION.Aktiviere(MYUSER.GetPictureBox.Width, MYUSER.GetPictureBox.Height)
        Texter = ""
        Do
            MYUSER.MYFASTVGAANIMATION.MYFASTVGA.StartSynchronisation()
            ' A true result ends the loop, but only after this frame is still drawn.
            If MYUSER.CheckViewPort() Then
                OkyWeiter = True
                Beep()
            End If

            Texter = "Space not press"

            If MYUSER.GetKeyScann(MYUSER.MYMKKEYCONFIG.use_co) Then
                Texter = "Space is press"
            End If

            MYUSER.MYFASTVGAANIMATION.MYFASTVGA.TextAusgabe(0, 5, Texter, 1)

            MYUSER.MYFASTVGAANIMATION.MYFASTVGA.EndeSynchronisation(MYUSER.GetPictureG)

        Loop Until OkyWeiter = True

        ' Shuts down in the reverse order of setup.
        MYUSER.MYFASTVGAANIMATION.DeAktiviere()
        MYUSER.CloseViewPort()
        MYUSER.DeleteViewPort()
    End Sub

End Module
