Partial Public Class PlayerObj

    Public Enum PLAYER_CHANNEL
        tuning
        music
        microphone
        video

    End Enum

    ''' <summary>
    ''' Get a player's mixer parameter string
    ''' If the player is v7x2j or sd7xx, return the mixer parameter define for channel channel
    ''' </summary>
    ''' <param name="channel"></param>
    ''' <returns>Return Nothing if failed to get a match</returns>
    ''' <remarks></remarks>
    Public Shared Function GetParamByChannel(ByVal channel As PLAYER_CHANNEL) As String
        ' Microphone and video share "@PLAYERMV". Nothing is returned only for values outside the
        ' enum, such as CType(99, PLAYER_CHANNEL).
        Select Case channel
            Case PLAYER_CHANNEL.music
                Return ("@PLAYERMF")
            Case PLAYER_CHANNEL.microphone
                Return ("@PLAYERMV")
            Case PLAYER_CHANNEL.video
                Return ("@PLAYERMV")
            Case PLAYER_CHANNEL.tuning
                Return ("@TUNINGMF")
        End Select
        Return Nothing
    End Function


End Class
