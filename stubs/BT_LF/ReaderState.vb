' Part of the stand-in for the reader makers' driver library and the readers themselves (BT_LF):
' the attached reader and the transponders in its field, kept in Reader.txt beside the program.
' It is read when a port or driver opens, and what is written to a tag is saved back to it.
Imports System.IO

Friend Class Transponder
    Public Type As String
    Public ID As String
    Public Secret As String
    Public Memory As New List(Of Byte)

    ''' <summary>Reads Count units of UnitSize bytes from unit Block; unwritten memory reads as 0.</summary>
    Public Function Read(ByVal Block As Integer, ByVal Count As Integer, ByVal UnitSize As Integer) As Byte()
        Dim data(Count * UnitSize - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            If Block * UnitSize + i < Memory.Count Then data(i) = Memory(Block * UnitSize + i)
        Next
        Return data
    End Function

    Public Sub Write(ByVal Block As Integer, ByVal UnitSize As Integer, ByVal Data As Byte())
        While Memory.Count < Block * UnitSize + Data.Length
            Memory.Add(0)
        End While
        For i As Integer = 0 To Data.Length - 1
            Memory(Block * UnitSize + i) = Data(i)
        Next
        ReaderState.Save()
    End Sub
End Class

Friend Module ReaderState
    Public Reader As String = "none"
    Public Version As String = ""
    Public Power As Boolean
    Public Tags As New List(Of Transponder)

    Private ReadOnly FileName As String = Path.Combine(Path.GetDirectoryName( _
        System.Reflection.Assembly.GetExecutingAssembly.Location), "Reader.txt")

    Public Sub Load()
        Reader = "none" : Version = "" : Power = False : Tags.Clear()
        If Not File.Exists(FileName) Then Exit Sub
        For Each line As String In File.ReadAllLines(FileName)
            Dim i As Integer = line.IndexOf("="c)
            If line.StartsWith("#") Or i < 0 Then Continue For
            Dim value As String = line.Substring(i + 1).Trim
            Select Case line.Substring(0, i).Trim
                Case "reader" : Reader = value
                Case "version" : Version = value
                Case "power" : Power = (value = "1")
                Case "tag"
                    Dim f() As String = value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim t As New Transponder With {.Type = f(0), .ID = f(1), .Secret = If(f.Length > 2, f(2), "-")}
                    If f.Length > 3 Then t.Memory.AddRange(HexToBytes(f(3)))
                    Tags.Add(t)
            End Select
        Next
    End Sub

    Public Sub Save()
        Dim lines As New List(Of String)
        lines.Add("# Reader stand-in (stubs/BT_LF): the reader attached and the tags in its field; see README.")
        lines.Add("reader=" & Reader)
        lines.Add("version=" & Version)
        lines.Add("power=" & If(Power, "1", "0"))
        For Each t As Transponder In Tags
            lines.Add("tag=" & t.Type & " " & t.ID & " " & t.Secret & " " & BytesToHex(t.Memory.ToArray))
        Next
        File.WriteAllLines(FileName, lines.ToArray)
    End Sub

    ''' <summary>The first tag in the field whose type is one of Types.</summary>
    Public Function FindTag(ByVal ParamArray Types() As String) As Transponder
        For Each t As Transponder In Tags
            If Array.IndexOf(Types, t.Type) >= 0 Then Return t
        Next
        Return Nothing
    End Function

    Public Function IsHex(ByVal Value As String, ByVal Length As Integer) As Boolean
        If Value Is Nothing OrElse Value.Length <> Length Then Return False
        For Each c As Char In Value
            If Uri.IsHexDigit(c) = False Then Return False
        Next
        Return True
    End Function

    ''' <summary>Tag data as text, one character a byte.</summary>
    Public ReadOnly Latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)

    Public Function BytesToHex(ByVal Data() As Byte) As String
        Return BitConverter.ToString(Data).Replace("-", "")
    End Function

    Public Function HexToBytes(ByVal Hex As String) As Byte()
        Dim data(Hex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            data(i) = Convert.ToByte(Hex.Substring(i * 2, 2), 16)
        Next
        Return data
    End Function
End Module
