Module EtaTuki

    ''' <summary>
    ''' The remote-support client, through which the support desk sees the user's screen.
    ''' </summary>
    Private Const mEtaTukiOhjelma As String = "etatukiasiakas"

    ''' <summary>
    ''' Starts the remote-support client. If it can't be started, a message says so and nothing
    ''' else happens.
    ''' </summary>
    Public Sub sremo_KaynnistaAsenna()
        Try
            System.Diagnostics.Process.Start(mEtaTukiOhjelma)
        Catch ex As Exception
            MsgBox("Etätukiohjelmaa " & mEtaTukiOhjelma & " ei voitu käynnistää." & vbCrLf & ex.Message, vbExclamation, "ETÄTUKI")
        End Try
    End Sub

End Module
