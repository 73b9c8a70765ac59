''' <summary>
''' Maps the first command-line word (stop, play, pause, forward or back) to one player command; any
''' other word does nothing.
''' </summary>
Module Module1

    Sub Main()

        If Command() <> "" Then

            ' Only the text before the first space is used; any further arguments are ignored.
            Dim word As String = Command().Split(" ")(0)


            Dim wac As New WinampController.winampcontroller

            Select Case word
                Case "stop"
                    wac.wStop()

                Case "play"
                    wac.wPlay()
                Case "pause"
                    wac.wPause()
                Case "forward"
                    wac.wNextTrack()
                Case "back"
                    wac.wPreviousTrack()
            End Select


        End If

    End Sub

End Module
