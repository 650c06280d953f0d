''' <summary>
''' Holds a global version-date string that versio_historia fills in when it is called.
''' </summary>
Module Versio
    Public gVersioPvm As String

    Public Sub versio_historia()
        gVersioPvm = "15.12.2020"
    End Sub
End Module
