' Runs the program as its start does and answers its dialogs and message boxes, so that no test
' blocks on one. Steps wait for their moment and run on the program's own message loop.
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Program
    Public ReadOnly Bin As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    ''' <summary>The texts of the message boxes answered in this run.</summary>
    Public Messages As New List(Of String)
    Private Steps As New List(Of KeyValuePair(Of Func(Of Boolean), Action))
    Private Failure As Exception
    Private Started As Date
    Private Ticker As Timer

    ''' <summary>Writes the reader stand-in's Reader.txt: the reader, its version, power and tags.</summary>
    Public Sub SetReader(ByVal Reader As String, ByVal Version As String, ByVal Power As Boolean, ByVal ParamArray Tags() As String)
        Dim lines As New List(Of String)({"reader=" & Reader, "version=" & Version, "power=" & If(Power, "1", "0")})
        For Each t As String In Tags
            lines.Add("tag=" & t)
        Next
        File.WriteAllLines(Path.Combine(Bin, "Reader.txt"), lines.ToArray)
    End Sub

    ''' <summary>An empty database and, unless KeepSettings, no settings file.</summary>
    Public Sub Reset(Optional ByVal KeepSettings As Boolean = False)
        File.Copy(Path.Combine(Bin, "Empty.sdf"), Path.Combine(Bin, "TIDGarvetro.sdf"), True)
        If Not KeepSettings Then File.Delete(Path.Combine(Bin, "RFIDDemo.ini"))
    End Sub

    ''' <summary>Runs Act on the message loop once Ready holds.</summary>
    Public Sub Expect(ByVal Ready As Func(Of Boolean), ByVal Act As Action)
        Steps.Add(New KeyValuePair(Of Func(Of Boolean), Action)(Ready, Act))
    End Sub

    ''' <summary>The shown form of type T, else Nothing.</summary>
    Public Function Shown(Of T As Form)() As T
        For Each f As Form In Application.OpenForms
            If TypeOf f Is T AndAlso f.Visible Then Return CType(f, T)
        Next
        Return Nothing
    End Function

    ''' <summary>When Form T shows, runs Act on it.</summary>
    Public Sub WhenShown(Of T As Form)(ByVal Act As Action(Of T))
        Expect(Function() Shown(Of T)() IsNot Nothing, Sub() Act(Shown(Of T)()))
    End Sub

    ''' <summary>Opens the dialog that Opener (a button or menu item) shows, runs Act on it, then closes it.</summary>
    Public Sub Dialog(Of T As Form)(ByVal Opener As Object, ByVal Act As Action(Of T))
        WhenShown(Of T)(Sub(f)
                            Act(f)
                            f.Close()
                        End Sub)
        Opener.PerformClick()
    End Sub

    ''' <summary>Starts a continuous read in a reader dialog and closes the dialog, as its title bar does, while the read runs.</summary>
    Public Sub CloseDuringContinuousRead(ByVal Dialog As Form, ByVal Conti As CheckBox, ByVal Read As Button)
        Dim running As Boolean
        Conti.Checked = True
        Expect(Function() True, Sub()
                                     Dialog.Close()
                                     running = Conti.Checked
                                     Conti.Checked = False
                                 End Sub)
        Read.PerformClick()
        Assert.False(running, "The continuous read went on after the dialog closed")
    End Sub

    ''' <summary>The lines of a dialog's log.</summary>
    Public Function Log(ByVal List As ListBox) As String
        Return String.Join("|", List.Items.Cast(Of Object))
    End Function

    Private Function MessageBoxShown() As Form
        ' Mono keeps a message box out of Application.OpenForms; its window table holds it.
        Dim windows As Hashtable = GetType(Form).Assembly.GetType("System.Windows.Forms.Hwnd") _
            .GetField("windows", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        For Each handle As Object In New ArrayList(windows.Keys)
            Dim f As Control = Control.FromHandle(CType(handle, IntPtr))
            If f IsNot Nothing AndAlso f.GetType.Name = "MessageBoxForm" AndAlso f.Visible Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>Answers the next message box with Result and keeps its text.</summary>
    Public Sub Reply(Optional ByVal Result As DialogResult = DialogResult.OK)
        Expect(Function() MessageBoxShown() IsNot Nothing, Sub()
                                                             Dim box As Form = MessageBoxShown()
                                                             Messages.Add(CStr(box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                                             box.DialogResult = Result
                                                         End Sub)
    End Sub

    ''' <summary>A timer does not tick again while its own tick runs, so each tick hands on to a new one.</summary>
    Private Sub StartTimer()
        Ticker = New Timer With {.Interval = 50}
        AddHandler Ticker.Tick, AddressOf Tick
        Ticker.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, Timer).Dispose()
        StartTimer()
        If Failure Is Nothing And Now - Started > TimeSpan.FromSeconds(60) Then Failure = New TimeoutException("Waiting for a form or message box")
        If Failure IsNot Nothing Then
            Steps.Clear()
            Dim modal As Boolean = False
            For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                If f.Modal Then f.DialogResult = DialogResult.Cancel : modal = True
            Next
            If Not modal AndAlso fc.Visible Then fc.Close()
            Exit Sub
        End If
        For Each s As KeyValuePair(Of Func(Of Boolean), Action) In Steps
            If s.Key.Invoke() Then
                Steps.Remove(s)
                Try
                    s.Value.Invoke()
                Catch ex As Exception
                    If Failure Is Nothing Then Failure = ex
                End Try
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts the program as its Sub Main does, runs Body once the reader probe has ended and,
    ''' after the steps that Body expects, exits through the Exit menu (confirmed). Throws what
    ''' failed inside.
    ''' </summary>
    Public Sub Run(ByVal Body As Action)
        Messages.Clear() : Steps.Clear() : Failure = Nothing : Started = Now
        Expect(Function() fc IsNot Nothing AndAlso fc.Visible AndAlso Not fc.InitTimer.Enabled _
                 AndAlso fc.lbReaderInfo.Text <> "Search Reader...", Sub()
                                                                     Body()
                                                                     Expect(Function() Steps.Count = 1, Sub()
                                                                                                            Reply(DialogResult.Yes)
                                                                                                            fc.ExitItem.PerformClick()
                                                                                                        End Sub)
                                                                 End Sub)
        StartTimer()
        Try
            Start.Main()
        Finally
            Ticker.Dispose()
        End Try
        If Failure IsNot Nothing Then Throw New Exception(Failure.Message, Failure)
        Assert.Empty(Steps)
    End Sub
End Module
