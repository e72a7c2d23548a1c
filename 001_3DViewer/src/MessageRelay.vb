''' <summary>
''' The message relay Form_EyeShot3D declares as receiveMsg; nothing assigns it or handles its
''' events, so it carries no members.
''' </summary>
Class MessageRelay
End Class
