''' <summary>
''' Plays a wave file, as frmMain.PlaySound does after each good read.
''' </summary>
Public Class Sound
    Private FileName As String

    Public Sub New(ByVal FileName As String)
        Me.FileName = FileName
    End Sub

    Public Sub Play()
        Dim player As New System.Media.SoundPlayer(FileName)
        player.Play()
    End Sub
End Class
