' Stand-in for the FEIG HF and UHF reader class (BT_LF.FeigReader.RFIDFeig) of the reader
' makers' driver library. It answers from the reader and transponders in Reader.txt (see
' ReaderState); nothing is canned.
Namespace FeigReader
    Public Enum HFReaderTyp
        BT_HF = 0
        BT_HF_MF = 1
    End Enum

    Public Class RFIDFeig
        Public MifareKey As String = ""
        Public InfoReader(3) As String

        Private mActive As Boolean
        Private mPort As Integer
        Private mLastCTS As Boolean
        Private mLastErrorID As Integer
        Private Selected As Transponder
        Private mUIDNr As String = ""
        Private mTagTyp As String = ""
        Private mBlockData As String = ""
        Private MifareSelected As Boolean
        Private KeySector As Integer = -1

        Public Event GetReaderText(ByVal Info_Text As String)

        ''' <summary>Loading the driver reads Reader.txt.</summary>
        Public Sub Initialize(ByVal Port As Integer)
            ReaderState.Load()
            mPort = Port
            mActive = True
        End Sub

        Public Sub ReaderUnload()
            mActive = False
            Selected = Nothing
        End Sub

        Public ReadOnly Property IsActive() As Boolean
            Get
                Return mActive
            End Get
        End Property

        Public ReadOnly Property IsHF() As Boolean
            Get
                Return mActive And ReaderState.Reader = "HF"
            End Get
        End Property

        Public ReadOnly Property IsUHF() As Boolean
            Get
                Return mActive And ReaderState.Reader = "UHF"
            End Get
        End Property

        Public ReadOnly Property LastCTS() As Boolean
            Get
                Return mLastCTS
            End Get
        End Property

        Public ReadOnly Property LastErrorID() As Integer
            Get
                Return mLastErrorID
            End Get
        End Property

        Public ReadOnly Property UIDNr() As String
            Get
                Return mUIDNr
            End Get
        End Property

        Public ReadOnly Property TagTyp() As String
            Get
                Return mTagTyp
            End Get
        End Property

        Public ReadOnly Property BlockDataAScII() As String
            Get
                Return mBlockData
            End Get
        End Property

        Public Function CheckReaderCTS() As Boolean
            mLastCTS = (IsHF Or IsUHF) And ReaderState.Power
            Return mLastCTS
        End Function

        Private Function Fail(ByVal ErrorID As Integer, ByVal Text As String) As Boolean
            mLastErrorID = ErrorID
            RaiseEvent GetReaderText(Text)
            Return False
        End Function

        Public Function GetReaderInfo(ByVal Index As Integer) As Boolean
            If Not (IsHF Or IsUHF) Then Return Fail(-1030, "No reader answers")
            InfoReader(0) = "Port: " & mPort
            InfoReader(1) = "Reader: " & ReaderState.Reader
            InfoReader(2) = ReaderState.Version
            InfoReader(3) = "Transponders in field: " & ReaderState.Tags.Count
            Return True
        End Function

        Public Function GetUID() As Boolean
            Selected = Nothing : MifareSelected = False : KeySector = -1
            mUIDNr = "" : mTagTyp = ""
            If Not (IsHF Or IsUHF) Then Return Fail(-1030, "No reader answers")
            If Not CheckReaderCTS() Then Return Fail(-1039, "Reader power down")
            If IsHF Then Selected = ReaderState.FindTag("ISO15693", "Mifare")
            If IsUHF Then Selected = ReaderState.FindTag("EPC")
            If Selected Is Nothing Then Return Fail(1, "No transponder")
            mUIDNr = Selected.ID
            Select Case Selected.Type
                Case "ISO15693" : mTagTyp = "ISO 15693"
                Case "Mifare" : mTagTyp = "ISO 14443-A (Mifare)"
                Case Else : mTagTyp = "EPC Class 1 Gen 2"
            End Select
            mLastErrorID = 0
            Return True
        End Function

        ''' <summary>Reads Count units of UnitSize bytes as text into BlockDataAScII.</summary>
        Private Function ReadUnits(ByVal Block As Integer, ByVal Count As Integer, ByVal UnitSize As Integer) As Boolean
            mBlockData = ReaderState.Latin1.GetString(Selected.Read(Block, Count, UnitSize))
            mLastErrorID = 0
            Return True
        End Function

        Private Function WriteUnits(ByVal Block As Integer, ByVal Count As Integer, ByVal Data As String, ByVal UnitSize As Integer) As Boolean
            If Data.Length <> Count * UnitSize Then Return Fail(3, "Data length error")
            Selected.Write(Block, UnitSize, ReaderState.Latin1.GetBytes(Data))
            mLastErrorID = 0
            Return True
        End Function

        Private Function CanAccess(ByVal UIDLength As Integer) As Boolean
            If Selected Is Nothing OrElse Selected.Type = "Mifare" Then Return Fail(1, "No transponder")
            If UIDLength > 0 And mUIDNr.Length <> UIDLength Then Return Fail(2, "UID length error")
            Return True
        End Function

        Public Function ReadTagBlock(ByVal Block As Integer, ByVal Count As Integer, ByVal Bank As Integer) As Boolean
            Return CanAccess(0) AndAlso ReadUnits(Block, Count, 4)
        End Function

        Public Function WriteTagBlock(ByVal Block As Integer, ByVal Count As Integer, ByVal Data As String, ByVal Bank As Integer) As Boolean
            Return CanAccess(0) AndAlso WriteUnits(Block, Count, Data, 4)
        End Function

        ''' <summary>EPC memory of a tag with a 24-digit UID, in words of 2 bytes.</summary>
        Public Function ReadTagBlock24(ByVal Block As Integer, ByVal Count As Integer, ByVal Bank As Integer) As Boolean
            Return CanAccess(24) AndAlso ReadUnits(Block, Count, 2)
        End Function

        Public Function WriteTagBlock24(ByVal Block As Integer, ByVal Count As Integer, ByVal Data As String, ByVal Bank As Integer) As Boolean
            Return CanAccess(24) AndAlso WriteUnits(Block, Count, Data, 2)
        End Function

        Public Function SelectMifare() As Boolean
            MifareSelected = Selected IsNot Nothing AndAlso Selected.Type = "Mifare"
            KeySector = -1
            If Not MifareSelected Then Return Fail(1, "No Mifare transponder")
            Return True
        End Function

        ''' <summary>Authenticates the sector of Block (4 blocks a sector) with MifareKey.</summary>
        Public Function SetKeyMifare(ByVal Block As Integer) As Boolean
            KeySector = -1
            If Not MifareSelected Then Return Fail(1, "No Mifare transponder")
            If String.Compare(MifareKey, Selected.Secret, True) <> 0 Then Return Fail(4, "Mifare authentication error")
            KeySector = Block \ 4
            Return True
        End Function

        Private Function CanAccessMifare(ByVal Block As Integer) As Boolean
            If Not MifareSelected Or KeySector <> Block \ 4 Then Return Fail(4, "Mifare authentication error")
            Return True
        End Function

        Public Function ReadMifare(ByVal Block As Integer, ByVal Count As Integer, ByVal KeyType As Integer) As Boolean
            Return CanAccessMifare(Block) AndAlso ReadUnits(Block, Count, 16)
        End Function

        Public Function WriteMifare(ByVal Block As Integer, ByVal Count As Integer, ByVal Data As String, ByVal KeyType As Integer) As Boolean
            Return CanAccessMifare(Block) AndAlso WriteUnits(Block, Count, Data, 16)
        End Function
    End Class
End Namespace
