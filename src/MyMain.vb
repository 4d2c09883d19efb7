' Writes a start banner to the console and creates the shared cUserDefault instance, then runs a
' frame loop that redraws the last key pressed until CheckViewPort returns True, and finally tears
' down and ends the process; Main must assign MYUSER before USERMAIN uses it.
Imports UserDefault

Module MyMain

    ''' <summary>
    ''' Nothing until Main assigns it.
    ''' </summary>
    Private MYUSER As cUserDefault

    Private Sub USERMAIN()
        MYUSER.ShowViewPort()
        MYUSER.MYFASTVGAANIMATION.Aktiviere(MYUSER.GetPictureBox().Width, MYUSER.GetPictureBox().Height)
        Dim mychar As Char
        ' The body runs at least once; CheckViewPort is tested after each frame.
        Do
            MYUSER.MYFASTVGAANIMATION.MYFASTVGA.StartSynchronisation()
            Dim tempChar As Char = MYUSER.GetKeyAsci
            ' A vbNullChar result counts as no new key, so mychar keeps the previous key and its
            ' text stays shown.
            If tempChar <> vbNullChar Then
                Beep()
                mychar = tempChar
            End If
            MYUSER.MYFASTVGAANIMATION.MYFASTVGA.TextAusgabe(0, 5, "Key." & mychar, True)
            MYUSER.MYFASTVGAANIMATION.MYFASTVGA.EndeSynchronisation(MYUSER.GetPictureG)
        Loop Until MYUSER.CheckViewPort
        ' Teardown runs in reverse order of setup.
        MYUSER.MYFASTVGAANIMATION.DeAktiviere()
        MYUSER.DeleteViewPort()
    End Sub

    Public Sub Main()
        Console.WriteLine(" ")
        Console.WriteLine(" *************************************")
        Console.WriteLine(" * MK-DOS (C) BY JONAS BERGMANN 2006 *")
        Console.WriteLine(" *************************************")
        Console.WriteLine(" ")
        Console.WriteLine(" ")
        Console.WriteLine(" MK-DOS > Programm is running ...")
        Console.WriteLine(" ")
        Console.WriteLine(" MK-DOS > Init Liberray for Programm ...")
        MYUSER = New cUserDefault
        Console.WriteLine(" MK-DOS > Prozess the Programm ...")
        USERMAIN()
        Console.WriteLine(" ")
        Console.WriteLine(" MK-DOS > Programm is terminated ... ")
        Console.WriteLine(" ")
        End
    End Sub

End Module
