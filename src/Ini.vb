Imports System.IO

Namespace Ini
    ''' <summary>
    ''' The program's settings, kept as Key=Value lines in RFIDDemo.ini beside the program. A
    ''' missing key reads as 0, "" or False, and SetValue saves the file at once.
    ''' </summary>
    Public Class Settings
        ''' <summary>
        ''' Found beside the running assembly, whatever the working directory is.
        ''' </summary>
        Private Shared ReadOnly FileName As String = Path.Combine(Path.GetDirectoryName( _
            System.Reflection.Assembly.GetExecutingAssembly.Location), "RFIDDemo.ini")

        ''' <summary>
        ''' Read afresh on every call, so the getters and SetValue always see the file as it is now;
        ''' a repeated key keeps its last value, and keys match case-sensitively.
        ''' </summary>
        Private Shared Function Load() As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)
            If File.Exists(FileName) Then
                For Each line As String In File.ReadAllLines(FileName)
                    Dim i As Integer = line.IndexOf("="c)
                    ' i > 0 skips lines without "=" and lines that begin with it; both sides are
                    ' trimmed, so " Port = 3 " stores Port and 3.
                    If i > 0 Then values(line.Substring(0, i).Trim) = line.Substring(i + 1).Trim
                Next
            End If
            Return values
        End Function

        Public Shared Function GetString(ByVal Key As String) As String
            Dim value As String = ""
            Load().TryGetValue(Key, value)
            Return value
        End Function

        Public Shared Function GetInt(ByVal Key As String) As Integer
            Dim value As Integer = 0
            ' A value that does not parse, such as "1.5", reads as 0, the same as a missing key.
            Integer.TryParse(GetString(Key), value)
            Return value
        End Function

        Public Shared Function GetBool(ByVal Key As String) As Boolean
            Dim value As Boolean = False
            Boolean.TryParse(GetString(Key), value)
            Return value
        End Function

        Public Shared Sub SetValue(ByVal Key As String, ByVal Value As Object)
            Dim values As Dictionary(Of String, String) = Load()
            ' CStr turns True into "True", which GetBool reads back; since every pair is written
            ' anew, lines without a key are not kept in the file.
            values(Key) = CStr(Value)
            Dim lines As New List(Of String)
            For Each pair As KeyValuePair(Of String, String) In values
                lines.Add(pair.Key & "=" & pair.Value)
            Next
            File.WriteAllLines(FileName, lines.ToArray)
        End Sub
    End Class
End Namespace
