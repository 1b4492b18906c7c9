' Stand-in for the LF reader on a COM port (BT_LF.BTLF) of the reader makers' driver library.
' It answers from the reader and transponders in Reader.txt (see ReaderState); nothing is canned.
Public Class BTLF
    Public Comport As String
    Public ShutDownActive As Boolean
    Public PowerOnTime As Integer
    Public PowerCheck As Boolean
    Public RTS As Boolean
    Public ReadTimeOut As Integer
    Public WriteTimeOut As Integer
    Public TitanPassword As String = ""
    Public Hitag2Password As String = ""

    Private mActive As Boolean
    Private Selected As Transponder

    Public Event TLMData(ByVal Sender As Object, ByVal Direction As String, ByVal Data As String)
    Public Event PortDown(ByVal sender As Object, ByVal IsDown As Boolean)
    Public Event ReadyToShutDown(ByVal Sender As Object, ByVal ReaderDown As Boolean)

    ''' <summary>Opening the port reads Reader.txt; closing it lets go of the selected tag.</summary>
    Public Property Active() As Boolean
        Get
            Return mActive
        End Get
        Set(ByVal value As Boolean)
            If value Then ReaderState.Load()
            If value = mActive Then Exit Property
            mActive = value
            Selected = Nothing
            RaiseEvent PortDown(Me, Not value)
            If Not value And ShutDownActive Then RaiseEvent ReadyToShutDown(Me, True)
        End Set
    End Property

    Public ReadOnly Property IsTagSelect() As Boolean
        Get
            Return Selected IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property CTSInfo() As Boolean
        Get
            Return mActive And ReaderState.Reader = "LF" And ReaderState.Power
        End Get
    End Property

    ''' <summary>Sends a command and returns the reply; "" when no LF reader answers on the port.</summary>
    Private Function Send(ByVal Command As String, ByVal Reply As String) As String
        If Not mActive Or ReaderState.Reader <> "LF" Then Return ""
        RaiseEvent TLMData(Me, "TX", Command)
        RaiseEvent TLMData(Me, "RX", Reply)
        Return Reply
    End Function

    Public Function GetVersion() As String
        Return Send("V", ReaderState.Version)
    End Function

    ''' <summary>The tag types that the firmware named in the version text reads.</summary>
    Private Function FirmwareTypes() As String
        If ReaderState.Version.Contains("btrw-hdx") Then Return "024"
        If ReaderState.Version.Contains("btrw-rw") Then Return "1356"
        If ReaderState.Version.Contains("btrw-ti") Then Return "027"
        Return "01234567"
    End Function

    Public Function SelectTag(ByVal Type As Integer) As String
        Dim reply As String
        Selected = Nothing
        If Not CTSInfo Then
            reply = "- 99"
        ElseIf Not FirmwareTypes.Contains(CStr(Type)) Then
            reply = "Error: 54"
        Else
            Selected = ReaderState.FindTag(CStr(Type))
            reply = If(Selected Is Nothing, "- 1", Selected.ID)
        End If
        Return Send("S" & Type, reply)
    End Function

    ''' <summary>Type 4 (TI HDX) blocks hold 8 bytes, all others 4.</summary>
    Private Function BlockSize(ByVal Type As Integer) As Integer
        Return If(Type = 4, 8, 4)
    End Function

    Public Function ReadTagData(ByVal Type As Integer, ByVal Block As Integer) As String
        Dim reply As String
        If Selected Is Nothing OrElse Selected.Type <> CStr(Type) Then
            reply = "- 1"
        ElseIf Block < 0 Or Block > 63 Then
            reply = "- 2"
        Else
            reply = ReaderState.BytesToHex(Selected.Read(Block, 1, BlockSize(Type)))
        End If
        Return Send("R" & Type & " " & Block, reply)
    End Function

    Public Function WriteTagData(ByVal Type As Integer, ByVal Block As Integer, ByVal Data As String) As String
        Dim reply As String = "+"
        If Selected Is Nothing OrElse Selected.Type <> CStr(Type) Then
            reply = "- 1"
        ElseIf Type = 0 Or Type = 2 Or Block < 0 Or Block > 63 Then
            reply = "- 2"
        ElseIf Not ReaderState.IsHex(Data, BlockSize(Type) * 2) Then
            reply = "- 3"
        Else
            Selected.Write(Block, BlockSize(Type), ReaderState.HexToBytes(Data))
        End If
        Return Send("W" & Type & " " & Block & " " & Data, reply)
    End Function

    Public Function ChangeTitanPassword(ByVal OldPassword As String, ByVal NewPassword As String) As String
        Return Send("P7 " & NewPassword, ChangePassword(7, OldPassword, NewPassword))
    End Function

    Public Function ChangeHitag2Password(ByVal OldPassword As String, ByVal NewPassword As String) As String
        Return Send("P5 " & NewPassword, ChangePassword(5, OldPassword, NewPassword))
    End Function

    Private Function ChangePassword(ByVal Type As Integer, ByVal OldPassword As String, ByVal NewPassword As String) As String
        If Selected Is Nothing Then Return "- 4"
        If Selected.Type <> CStr(Type) Then Return "- 2"
        If String.Compare(OldPassword, Selected.Secret, True) <> 0 Then Return "- 5"
        If Not ReaderState.IsHex(NewPassword, 8) Then Return "- 3"
        Selected.Secret = NewPassword.ToUpper
        ReaderState.Save()
        Return "+"
    End Function

    Public Function HexToASCII(ByVal Hex As String) As String
        Return ReaderState.Latin1.GetString(ReaderState.HexToBytes(Hex))
    End Function

    Public Function ASCIIToHex(ByVal Text As String) As String
        Return ReaderState.BytesToHex(ReaderState.Latin1.GetBytes(Text))
    End Function
End Class
