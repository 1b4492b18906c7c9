' Runs the main screen of an RFID reading program: on load it reads settings, checks that the
' database file exists, and then a one-shot timer probes for an LF reader on a serial port
' (MyBTLF) or an HF or UHF reader (RFID), storing the result in Reader_Typ. Reader_Typ then
' decides which dialog each button opens, which device CloseReader shuts down and which open
' dialog a hardware trigger press starts a read in. The dialogs are held in public fields so that
' trigger and reader events can reach them while they are shown modally. Each dialog is disposed
' and cleared when it closes. On close, CloseAll writes the settings back through WriteIni and
' releases the database fields that OpenConnection created.
Imports System.IO
Imports System.Threading
Imports System.Data.SqlServerCe
Imports Symbol.ResourceCoordination

Public Class frmMain
    Public Declare Function MessageBeep Lib "coredll.dll" Alias "MessageBeep" (ByVal wType As Int16) As Int16

    Private Const UpdateSql As String = "UPDATE [tblDaten] SET [VarField1] = @p1, [VarField2] = @p2, [VarField3] = @p3, [VarField4] = @p4, [VarField5] = @p5 "
    Private Const InsertSql As String = "INSERT INTO [tblDaten] ([VarField1], [VarField2], [VarField3], [VarField4], [VarField5]) VALUES (@p1, @p2, @p3, @p4, @p5)"

    ''' <summary>
    ''' The connection, adapter, command and dataset are created together by OpenConnection and
    ''' released together by CloseConnection. GetRecordCount uses conn_bar directly, so it needs
    ''' OpenConnection to have succeeded first.
    ''' </summary>
    Public conn_bar As SqlCeConnection = Nothing
    Public cmd_bar As SqlCeCommand = Nothing
    Public rs_bar As SqlCeDataAdapter = Nothing
    Public ds_bar As DataSet = Nothing
    ''' <summary>
    ''' A value of 0 means no reader is in use. The button handlers and trigger handlers do nothing
    ''' for 0, and CheckReaderOnBoard sets it back to 0 whenever detection fails.
    ''' </summary>
    Public Reader_Typ As Integer
    Public HF_Reader_Typ As Integer
    Public myGridStyle As DataGridTableStyle
    Public InGarvetroDB As String
    Public IsDBActive As Boolean
    Public IsReaderActive As Boolean
    Public Root As String
    Public LFComport As Integer
    Public DBName As String = "\TIDGarvetro.sdf"
    Public TagType As Integer = 0
    Public TagName As String = "0 - EM 41xx (UNIQUE)"
    Public RFIDData As String
    Public frmLFDlg As frmLF
    Public frmHFDlg As frmHF
    Public frmUHFDlg As frmUHF
    Public frmRFIDDataDlg As frmRFIDData
    Public errortext As String
    ''' <summary>
    ''' One counter is shared by both trigger handlers and by the LF, HF and UHF branches. It sets
    ''' how many trigger notifications must arrive before a read starts, and btReaderLF_Click resets
    ''' it to 0 each time a reader dialog opens.
    ''' </summary>
    Private KeyCount As Integer = 0
    Public WithEvents RFID As New RFIDFeig
    Public WithEvents MyBTLF As New BT_LF.BTLF
    ''' <summary>
    ''' Kept in a field so that the trigger object and its two event handlers stay attached for as
    ''' long as the form lives.
    ''' </summary>
    Private KeyTrigger As Symbol.ResourceCoordination.Trigger = Nothing

    Private Sub InitTrigger()
        ' Registers all hardware triggers. The two stage events are handled below, and only
        ' TRIGGER1, TRIGGER3 and TRIGGER4 lead to a read.
        KeyTrigger = New Symbol.ResourceCoordination.Trigger(New TriggerDevice(TriggerID.ALL_TRIGGERS, New System.Collections.ArrayList))
        AddHandler KeyTrigger.Stage1Notify, AddressOf trigger_Stage1Notify
        AddHandler KeyTrigger.Stage2Notify, AddressOf trigger_Stage2Notify
    End Sub

    ''' <summary>
    ''' Starts a read only in a dialog that is currently open, only when that dialog's IsKeyAction
    ''' is False, and only when Reader_Typ matches that dialog. LF reads on every stage-1
    ''' notification. HF and UHF increment KeyCount and read only when it reaches 2.
    ''' </summary>
    Private Sub trigger_Stage1Notify(ByVal sender As Object, ByVal e As Symbol.ResourceCoordination.TriggerEventArgs)
        If Not (frmLFDlg Is Nothing) Then
            If frmLFDlg.IsKeyAction = False Then
                If e.TriggerID.ToString() = "TRIGGER1" Or e.TriggerID.ToString = "TRIGGER3" Or e.TriggerID.ToString = "TRIGGER4" Then
                    If Reader_Typ = TagReaderTyp.LF_Reader Then
                        frmLFDlg.ReadTransponder()
                    End If
                End If
            End If
        End If
        If Not (frmHFDlg Is Nothing) Then
            If frmHFDlg.IsKeyAction = False Then
                If e.TriggerID.ToString() = "TRIGGER1" Or e.TriggerID.ToString = "TRIGGER3" Or e.TriggerID.ToString = "TRIGGER4" Then
                    If Reader_Typ = TagReaderTyp.HF_Reader Then
                        ' Stage 1 and stage 2 both increment the same counter. A press that fires
                        ' stage 1 and then stage 2 takes KeyCount from 0 to 1 to 2, so the read
                        ' runs once, on the second notification, and the counter is reset.
                        KeyCount += 1
                        If KeyCount = 2 Then
                            KeyCount = 0
                            frmHFDlg.ReadTransponder()
                        End If
                    End If
                End If
            End If
        End If
        If Not (frmUHFDlg Is Nothing) Then
            If frmUHFDlg.IsKeyAction = False Then
                If e.TriggerID.ToString() = "TRIGGER1" Or e.TriggerID.ToString = "TRIGGER3" Or e.TriggerID.ToString = "TRIGGER4" Then
                    If Reader_Typ = TagReaderTyp.UHF_Reader Then
                        KeyCount += 1
                        If KeyCount = 2 Then
                            KeyCount = 0
                            frmUHFDlg.ReadTransponder()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same gates as stage 1. HF and UHF share the two-step count, while LF follows its
    ''' own alternating count shown below.
    ''' </summary>
    Private Sub trigger_Stage2Notify(ByVal sender As Object, ByVal e As Symbol.ResourceCoordination.TriggerEventArgs)

        If Not (frmLFDlg Is Nothing) Then
            If frmLFDlg.IsKeyAction = False Then
                If e.TriggerID.ToString() = "TRIGGER1" Or e.TriggerID.ToString = "TRIGGER3" Or e.TriggerID.ToString = "TRIGGER4" Then
                    If Reader_Typ = TagReaderTyp.LF_Reader Then
                        ' Trace starting from 0: the first stage-2 notification makes KeyCount 1
                        ' and reads. The next makes it 2, the Else branch raises it to 3, and the
                        ' check below resets it to 0 without a read. So LF stage-2 reads happen on
                        ' every other notification.
                        KeyCount += 1
                        If KeyCount = 1 Then
                            frmLFDlg.ReadTransponder()
                        Else
                            KeyCount += 1
                        End If
                        If KeyCount >= 2 Then KeyCount = 0
                    End If
                End If
            End If
        End If
        If Not (frmHFDlg Is Nothing) Then
            If frmHFDlg.IsKeyAction = False Then
                If e.TriggerID.ToString() = "TRIGGER1" Or e.TriggerID.ToString = "TRIGGER3" Or e.TriggerID.ToString = "TRIGGER4" Then
                    If Reader_Typ = TagReaderTyp.HF_Reader Then
                        KeyCount += 1
                        If KeyCount = 2 Then
                            KeyCount = 0
                            frmHFDlg.ReadTransponder()
                        End If
                    End If
                End If
            End If
        End If
        If Not (frmUHFDlg Is Nothing) Then
            If frmUHFDlg.IsKeyAction = False Then
                If e.TriggerID.ToString() = "TRIGGER1" Or e.TriggerID.ToString = "TRIGGER3" Or e.TriggerID.ToString = "TRIGGER4" Then
                    If Reader_Typ = TagReaderTyp.UHF_Reader Then
                        KeyCount += 1
                        If KeyCount = 2 Then
                            KeyCount = 0
                            frmUHFDlg.ReadTransponder()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' When SoundItem is checked it plays Laser.wav from the program folder; otherwise it falls
    ''' back to the coredll MessageBeep call declared at the top of the class.
    ''' </summary>
    Public Sub PlaySound()
        Dim snd As New Sound(Root + "\Laser.wav")
        If SoundItem.Checked = True Then
            snd.Play()
        Else
            MessageBeep(&H40)
        End If
    End Sub
    ''' <summary>
    ''' Loads every setting from Ini.Settings. When a value is empty or out of range, it substitutes
    ''' a default and writes that default straight back, so the next start finds a complete file.
    ''' Root must already be set, because the default database path is built from it.
    ''' </summary>
    Private Sub ReadIni()
        Reader_Typ = Ini.Settings.GetInt("Reader_Typ")
        InGarvetroDB = Ini.Settings.GetString("GarvetroDB")
        LFComport = Ini.Settings.GetInt("LFComport")
        TagName = Ini.Settings.GetString("TagName")
        TagType = Ini.Settings.GetInt("TagType")
        MyBTLF.TitanPassword = Ini.Settings.GetString("TitanPassword")
        If MyBTLF.TitanPassword = "" Then
            MyBTLF.TitanPassword = "00000000"
            Ini.Settings.SetValue("TitanPassword", MyBTLF.TitanPassword)
        End If
        MyBTLF.Hitag2Password = Ini.Settings.GetString("Hitag2Password")
        If MyBTLF.Hitag2Password = "" Then
            MyBTLF.Hitag2Password = "4D494B52"
            Ini.Settings.SetValue("Hitag2Password", MyBTLF.Hitag2Password)
        End If
        Dim intTimeOut As Integer = Ini.Settings.GetInt("ReadTimeOut")
        ' A stored read timeout of zero or less is replaced with 2000, which is both applied to
        ' MyBTLF and saved. A positive stored value is applied as it is.
        If intTimeOut <= 0 Then
            intTimeOut = 2000
            MyBTLF.ReadTimeOut = intTimeOut
            Ini.Settings.SetValue("ReadTimeOut", MyBTLF.ReadTimeOut)
        Else
            MyBTLF.ReadTimeOut = intTimeOut
        End If
        intTimeOut = Ini.Settings.GetInt("WriteTimeOut")
        If intTimeOut <= 0 Then
            intTimeOut = 2000
            MyBTLF.WriteTimeOut = intTimeOut
            Ini.Settings.SetValue("WriteTimeOut", MyBTLF.WriteTimeOut)
        Else
            MyBTLF.WriteTimeOut = intTimeOut
        End If
        RFID.MifareKey = Ini.Settings.GetString("MifareKey")
        If RFID.MifareKey = "" Then
            RFID.MifareKey = "000000000000"
            Ini.Settings.SetValue("MifareKey", RFID.MifareKey)
        End If
        HF_Reader_Typ = Ini.Settings.GetInt("HF_Reader_Typ")
        ' A negative HF reader type is clamped to 0 in memory only and is not written back here.
        If HF_Reader_Typ < 0 Then
            HF_Reader_Typ = 0
        End If
        If TagName = "" Then
            TagName = "1 - HITAG S"
            Ini.Settings.SetValue("TagName", TagName)
        End If
        If TagType < 0 Then
            TagType = 1
            Ini.Settings.SetValue("TagType", TagType)
        End If
        If LFComport <= 0 Then
            LFComport = 1
            Ini.Settings.SetValue("LFComport", LFComport)
        End If
        ' DBName begins with a backslash, so it can be appended directly to Root. For example,
        ' Root "\Program Files\RFID" gives "\Program Files\RFID\TIDGarvetro.sdf".
        If InGarvetroDB = "" Then
            Ini.Settings.SetValue("GarvetroDB", Root + DBName)
            InGarvetroDB = Root + DBName
            Ini.Settings.SetValue("GarvetroDB", InGarvetroDB)
        End If
        ' The sound option is the only one read without a default, so it is whatever GetBool
        ' returns for the stored value.
        SoundItem.Checked = Ini.Settings.GetBool("Sound")

    End Sub
    ''' <summary>
    ''' Saves the current in-memory settings to the same keys ReadIni reads. CloseAll calls it when
    ''' the form closes.
    ''' </summary>
    Public Sub WriteIni()
        Ini.Settings.SetValue("Reader_Typ", Reader_Typ)
        Ini.Settings.SetValue("HF_Reader_Typ", HF_Reader_Typ)
        Ini.Settings.SetValue("GarvetroDB", InGarvetroDB)
        Ini.Settings.SetValue("LFComport", LFComport)
        Ini.Settings.SetValue("TagName", TagName)
        Ini.Settings.SetValue("TagType", TagType)
        Ini.Settings.SetValue("TitanPassword", MyBTLF.TitanPassword)
        Ini.Settings.SetValue("Hitag2Password", MyBTLF.Hitag2Password)
        Ini.Settings.SetValue("MifareKey", RFID.MifareKey)
        Ini.Settings.SetValue("Sound", SoundItem.Checked)
        Ini.Settings.SetValue("WriteTimeOut", MyBTLF.WriteTimeOut)
    End Sub
    ''' <summary>
    ''' Checks only that the configured file exists; it opens nothing. The label shows DBName rather
    ''' than the full path that was checked.
    ''' </summary>
    Private Function InitDB() As Boolean
        InitDB = False
        If File.Exists(InGarvetroDB) Then
            lbDBInfo.Text = "Database: " + DBName
            InitDB = True
        Else
            lbDBInfo.Text = "Database not found"
        End If
        lbDBInfo.Refresh()
    End Function

    ''' <summary>
    ''' Opens the database at InGarvetroDB and creates the adapter and command with empty SQL, both
    ''' bound to conn_bar, ready for callers to fill in. A missing file shows a message and returns
    ''' False without touching the fields. An exception thrown by Open is not caught here.
    ''' </summary>
    Public Function OpenConnection() As Boolean
        Dim result As Boolean = False
        If (File.Exists(InGarvetroDB)) Then

            conn_bar = New SqlCeConnection
            conn_bar.ConnectionString = "Data Source = " & InGarvetroDB & "; Password = <DB_PASSWORD>"
            conn_bar.Open()
            rs_bar = New SqlCeDataAdapter("", conn_bar)
            cmd_bar = New SqlCeCommand("", conn_bar)

            ds_bar = New System.Data.DataSet
            result = True
        Else
            result = False
            MsgBox("DB NOT FOUND: " + InGarvetroDB, vbOKOnly + vbExclamation, Me.Text)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Each field is checked before it is released, so this is harmless to call when OpenConnection
    ''' never ran or failed. The connection is closed only if it is still open, and is then cleared.
    ''' </summary>
    Public Sub CloseConnection()

        If rs_bar IsNot Nothing Then
            rs_bar.Dispose()
            rs_bar = Nothing
        End If
        If cmd_bar IsNot Nothing Then
            cmd_bar.Dispose()
            cmd_bar = Nothing
        End If
        If ds_bar IsNot Nothing Then
            ds_bar.Dispose()
            ds_bar = Nothing
        End If
        If conn_bar IsNot Nothing Then
            If conn_bar.State = ConnectionState.Open Then
                conn_bar.Close()
            End If
            conn_bar = Nothing
        End If

    End Sub
    Private Sub ExitItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitItem.Click
        Close()
    End Sub

    ''' <summary>
    ''' Opens the configuration dialog that matches the detected reader, first filling in reader
    ''' details if the device is active. ShowDialog blocks until the dialog closes. The field holds
    ''' the dialog during that time so the trigger handlers can call its ReadTransponder, and it is
    ''' then disposed and set to Nothing so those handlers skip it.
    ''' </summary>
    Private Sub btReaderLF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReaderLF.Click


        If Reader_Typ = 0 Then
            Exit Sub
        End If
        ' Resets the shared trigger counter so that the new dialog starts a fresh two-step count.
        KeyCount = 0
        If Reader_Typ = TagReaderTyp.LF_Reader Then
            frmLFDlg = New frmLF
            If MyBTLF.Active = True Then

                Dim v As String = MyBTLF.GetVersion
                frmLFDlg.lbReaderInfo.Text = "Reader: " + v
                frmLFDlg.SetItemsToListView(v)

                ' IsFirst is True only while the saved TagType is applied to TagView, which marks
                ' that selection as one set by the code rather than by the user.
                frmLFDlg.IsFirst = True
                frmLFDlg.TagView.SelectedIndex = frmLFDlg.GetTagTypeIndex(TagType)
                frmLFDlg.IsFirst = False
                frmLFDlg.SetActiveButton()
            End If
            frmLFDlg.ShowDialog()
            If Not frmLFDlg Is Nothing Then
                frmLFDlg.Dispose()
                frmLFDlg = Nothing
            End If
        End If
        If Reader_Typ = TagReaderTyp.HF_Reader Then
            frmHFDlg = New frmHF
            If RFID.IsActive Then
                RFID.CheckReaderCTS()
                If RFID.GetReaderInfo(0) Then
                    frmHFDlg.lbReaderInfo.Text = RFID.InfoReader(2)
                Else
                    frmHFDlg.lbReaderInfo.Text = "No Reader"
                End If
            End If
            frmHFDlg.ShowDialog()
            If Not frmHFDlg Is Nothing Then
                frmHFDlg.Dispose()
                frmHFDlg = Nothing
            End If
        End If
        If Reader_Typ = TagReaderTyp.UHF_Reader Then
            frmUHFDlg = New frmUHF
            If RFID.IsActive Then
                RFID.CheckReaderCTS()
                If RFID.GetReaderInfo(0) Then
                    frmUHFDlg.lbReaderInfo.Text = RFID.InfoReader(2)
                Else
                    frmUHFDlg.lbReaderInfo.Text = "No Reader"
                End If
            End If
            frmUHFDlg.ShowDialog()
            If Not frmUHFDlg Is Nothing Then
                frmUHFDlg.Dispose()
                frmUHFDlg = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shuts down both reader paths regardless of Reader_Typ, and ignores any exception.
    ''' </summary>
    Private Sub CloseReaderAll()

        Try
            MyBTLF.Active = False
            RFID.ReaderUnload()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Index 0 closes only the device that Reader_Typ names, so callers must change Reader_Typ only
    ''' after calling it. Index 1 closes both paths. Any other index does nothing, and exceptions
    ''' are swallowed.
    ''' </summary>
    Private Sub CloseReader(ByVal Index As Integer)

        Try
            If Index = 0 Then
                If Reader_Typ = TagReaderTyp.LF_Reader Then
                    MyBTLF.Active = False
                End If
                If Reader_Typ = TagReaderTyp.HF_Reader Then
                    RFID.ReaderUnload()
                End If
                If Reader_Typ = TagReaderTyp.UHF_Reader Then
                    RFID.ReaderUnload()
                End If


            End If

            If Index = 1 Then
                If MyBTLF.Active = True Then MyBTLF.Active = False
                RFID.ReaderUnload()

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs during the Closed event. All steps share one Try, so an exception in an early step
    ''' skips the later ones, including WriteIni and CloseConnection.
    ''' </summary>
    Private Sub CloseAll()
        Try
            CloseReader(0)
            InitTimer.Enabled = False
            WriteIni()
            CloseConnection()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        CloseAll()

    End Sub

    ''' <summary>
    ''' Asks for confirmation before closing; answering No cancels the close, so Closed and CloseAll
    ''' never run.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If MsgBox("Exit Program ?", vbYesNo, Me.Text) = vbNo Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Root comes from the directory of the running assembly's first module and must be set before
    ''' ReadIni uses it. Reader detection is left to InitTimer so that the form and its status
    ''' labels can appear before the slow probing starts.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Root = System.IO.Path.GetDirectoryName( _
            System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName)
        ReadIni()
        lbDBInfo.Text = "Search database..."
        lbDBInfo.Refresh()
        IsDBActive = InitDB()
        lbReaderInfo.Text = "Search Reader..."
        lbReaderInfo.Refresh()
        InitTrigger()
        InitTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Index 0 means no reader was saved, so it tries LF, then HF, then UHF, setting Reader_Typ to
    ''' each in turn and running the index-1 check. It stops at the first check that leaves
    ''' Reader_Typ nonzero. Any index above 0 checks only the type already in Reader_Typ. In both
    ''' cases it first closes both devices and resets the labels.
    ''' </summary>
    Private Sub CheckReaderOnBoard(ByVal index As Integer)
        If index = 0 Then
            Reader_Typ = TagReaderTyp.LF_Reader
            CheckReaderOnBoard(1)
            If Reader_Typ = 0 Then
                Reader_Typ = TagReaderTyp.HF_Reader
                ' Reader_Typ is already HF here, so CloseReader(0) unloads RFID. The check that
                ' follows also calls CloseReader(1), which closes both devices.
                CloseReader(0)
                CheckReaderOnBoard(1)
            Else
                Return
            End If
            If Reader_Typ = 0 Then
                Reader_Typ = TagReaderTyp.UHF_Reader
                CloseReader(0)
                CheckReaderOnBoard(1)
            Else
                Return
            End If
        End If
        If index > 0 Then
            CloseReader(1)
            lbReaderInfo.Text = "Search Reader..."
            lbReaderInfo.Refresh()
            btReaderLF.Text = "Reader Config."
            btReaderLF.Refresh()
            btData.Text = "Read/Write Data"
            btData.Refresh()
            IsReaderActive = False
            If Reader_Typ = TagReaderTyp.LF_Reader Then
                lbReaderTyp.Text = "LF-Reader"

                IsReaderActive = InitReaderLF()
                If IsReaderActive = True Then
                    Thread.Sleep(100)
                    Application.DoEvents()
                    lbReaderInfo.Text = "Reader: " + Trim(fc.MyBTLF.GetVersion)
                    ' A blank or all-space version string leaves the label as "Reader: " only.
                    ' That is treated as no reader: the device is closed while Reader_Typ still
                    ' says LF, and only then is Reader_Typ cleared.
                    If lbReaderInfo.Text = "Reader: " Then
                        lbReaderInfo.Text = "No Reader found"
                        CloseReader(0)
                        Reader_Typ = 0
                        Return
                    End If
                    lbReaderInfo.Refresh()
                    ' A reader that answers but reports no CTS signal keeps Reader_Typ as LF and
                    ' IsReaderActive True. Only the button captions stay generic.
                    If fc.MyBTLF.CTSInfo = False Then
                        lbReaderInfo.Text = "No Signal found"
                        lbReaderInfo.Refresh()
                        Return
                    End If

                    btReaderLF.Text = "LF Reader Config."
                    btReaderLF.Refresh()

                    btData.Text = "LF Read/Write Data"
                    btData.Refresh()

                End If

            End If
            If Reader_Typ = TagReaderTyp.HF_Reader Then
                lbReaderTyp.Text = "HF-Reader"
                IsReaderActive = InitReaderHF()
                If IsReaderActive Then
                    RFID.CheckReaderCTS()
                    ' And does not short-circuit in VB, so IsHF is evaluated even when
                    ' GetReaderInfo fails. The reader counts as HF only when both are True.
                    If RFID.GetReaderInfo(0) And RFID.IsHF Then
                        lbReaderInfo.Text = RFID.InfoReader(2)
                        lbReaderInfo.Refresh()
                        btReaderLF.Text = "HF Reader Config."
                        btReaderLF.Refresh()
                        btData.Text = "HF Read/Write Data"
                        btData.Refresh()
                    Else
                        lbReaderInfo.Text = "No Reader found"
                        lbReaderInfo.Refresh()
                        Reader_Typ = 0
                        ' Gives a second chance after a failed identification: CheckVersionHF
                        ' repeats the query and sets Reader_Typ back to HF if it now succeeds.
                        CheckVersionHF()
                    End If
                    ' Called whenever initialization succeeded, whether or not the reader was
                    ' identified.
                    RFID.GetUID()
                Else
                    lbReaderInfo.Text = "No Reader found"
                    lbReaderInfo.Refresh()
                    Reader_Typ = 0
                End If
            End If
            If Reader_Typ = TagReaderTyp.UHF_Reader Then
                lbReaderTyp.Text = "UHF-Reader"
                IsReaderActive = InitReaderUHF()
                If IsReaderActive Then
                    RFID.CheckReaderCTS()
                    If RFID.GetReaderInfo(0) And RFID.IsUHF Then
                        lbReaderInfo.Text = RFID.InfoReader(2)
                        lbReaderInfo.Refresh()
                        btReaderLF.Text = "UHF Reader Config."
                        btReaderLF.Refresh()
                        btData.Text = "UHF Read/Write Data"
                        btData.Refresh()
                    Else
                        lbReaderInfo.Text = "No Reader found"
                        lbReaderInfo.Refresh()
                        Reader_Typ = 0
                        CheckVersionUHF()
                    End If
                    RFID.GetUID()
                Else
                    lbReaderInfo.Text = "No Reader found"
                    lbReaderInfo.Refresh()
                    Reader_Typ = 0
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Disables itself first so that each enable runs exactly one detection. The saved Reader_Typ
    ''' is passed as the index, so 0 probes all types and a saved type is checked directly.
    ''' Exceptions are swallowed, and Finally always re-enables InitItem so the user can run
    ''' detection again.
    ''' </summary>
    Private Sub InitTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InitTimer.Tick
        InitTimer.Enabled = False

        Thread.Sleep(100)
        Application.DoEvents()
        Try
            'Check Reader and Reader Version
            CheckReaderOnBoard(Reader_Typ)

        Catch ex As Exception
        Finally
            InitItem.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' Repeats the HF identification. On success it restores Reader_Typ to HF; on failure it leaves
    ''' Reader_Typ as the caller set it. It does nothing while IsReaderActive is False.
    ''' </summary>
    Private Sub CheckVersionHF()
        If IsReaderActive Then
            RFID.CheckReaderCTS()
            If RFID.GetReaderInfo(0) And RFID.IsHF Then
                lbReaderInfo.Text = RFID.InfoReader(2)
                lbReaderInfo.Refresh()
                btReaderLF.Text = "HF Reader Config."
                btReaderLF.Refresh()
                btData.Text = "HF Read/Write Data"
                btData.Refresh()
                Reader_Typ = TagReaderTyp.HF_Reader
            Else
                lbReaderInfo.Text = "No Reader found"
                lbReaderInfo.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The UHF counterpart of CheckVersionHF; on success it restores Reader_Typ to UHF.
    ''' </summary>
    Private Sub CheckVersionUHF()
        If IsReaderActive Then
            RFID.CheckReaderCTS()
            If RFID.GetReaderInfo(0) And RFID.IsUHF Then
                lbReaderInfo.Text = RFID.InfoReader(2)
                lbReaderInfo.Refresh()
                btReaderLF.Text = "UHF Reader Config."
                btReaderLF.Refresh()
                btData.Text = "UHF Read/Write Data"
                btData.Refresh()
                Reader_Typ = TagReaderTyp.UHF_Reader
            Else
                lbReaderInfo.Text = "No Reader found"
                lbReaderInfo.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the port name from the stored number, so LFComport 1 gives "COM1". The result is read
    ''' back from Active after activation rather than assumed. An exception shows the message,
    ''' closes both devices and returns False.
    ''' </summary>
    Private Function InitReaderLF() As Boolean
        Dim result As Boolean = False

        Try
            fc.MyBTLF.Comport = "COM" & (LFComport)
            fc.MyBTLF.ShutDownActive = False
            fc.MyBTLF.PowerOnTime = 10000
            fc.MyBTLF.PowerCheck = True
            fc.MyBTLF.Active = True
            result = fc.MyBTLF.Active
        Catch ex As Exception
            MessageBox.Show("ERROR : " & ex.Message, "ERROR")
            CloseReader(1)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Unloads first so that a reader left over from an earlier probe or session is reset before
    ''' Initialize. The result is whatever IsActive reports afterwards.
    ''' </summary>
    Public Function InitReaderHF() As Boolean
        Dim result As Boolean = False

        Try
            RFID.ReaderUnload()
            RFID.Initialize(1)
            result = RFID.IsActive
        Catch ex As Exception
            MessageBox.Show("ERROR : " & ex.Message, "ERROR")
            CloseReader(1)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Runs the same steps as InitReaderHF. Whether the device is UHF is decided later by the IsUHF
    ''' test in CheckReaderOnBoard.
    ''' </summary>
    Public Function InitReaderUHF() As Boolean
        Dim result As Boolean = False

        Try
            RFID.ReaderUnload()
            RFID.Initialize(1)
            result = RFID.IsActive
        Catch ex As Exception
            MessageBox.Show("ERROR : " & ex.Message, "ERROR")
            CloseReader(1)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Closes the data dialog's own child dialog before the data dialog itself, then clears each
    ''' field so the event handlers no longer reach them.
    ''' </summary>
    Private Sub CloseAllForms()
        If frmLFDlg IsNot Nothing Then
            frmLFDlg.Close()
            frmLFDlg.Dispose()
            frmLFDlg = Nothing
        End If
        If frmRFIDDataDlg IsNot Nothing Then
            If frmRFIDDataDlg.frmDataDlg IsNot Nothing Then
                frmRFIDDataDlg.frmDataDlg.Close()
                frmRFIDDataDlg.frmDataDlg.Dispose()
                frmRFIDDataDlg.frmDataDlg = Nothing
            End If
            frmRFIDDataDlg.Close()
            frmRFIDDataDlg.Dispose()
            frmRFIDDataDlg = Nothing
        End If

    End Sub
    Private Sub MyBTLF_PortDown(ByVal sender As Object, ByVal IsDown As Boolean) Handles MyBTLF.PortDown
        Try
            If IsDown Then
                lbPower.Text = "Port Down"
            Else
                lbPower.Text = "Port ON"
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' When the LF reader reports it is ready to shut down, it closes the open dialogs and then
    ''' this form. Close still raises frmMain_Closing, so the exit prompt appears and can cancel the
    ''' shutdown.
    ''' </summary>
    Private Sub MyBTLF_ReadyToShutDown(ByVal Sender As Object, ByVal ReaderDown As Boolean) Handles MyBTLF.ReadyToShutDown
        If ReaderDown = True Then

            Try
                CloseAllForms()
            Catch ex As Exception

            End Try
            Try
                Close()
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Logs reader traffic as "direction data" in the LF dialog, but only while that dialog is open
    ''' and its EventItem is checked.
    ''' </summary>
    Private Sub MyBTLF_TLMData(ByVal Sender As Object, ByVal Direction As String, ByVal Data As String) Handles MyBTLF.TLMData
        If Not (frmLFDlg Is Nothing) Then
            If frmLFDlg.EventItem.Checked = True Then
                frmLFDlg.InfoAdd(Direction & " " & Data)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills in the tag description and reader details for the detected reader type, then shows the
    ''' data dialog modally. For HF, the tag text is chosen by HF_Reader_Typ. A value that matches
    ''' neither branch leaves the dialog's default text in place.
    ''' </summary>
    Private Sub btData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btData.Click

        If Reader_Typ = 0 Then
            Exit Sub
        End If
        frmRFIDDataDlg = New frmRFIDData
        If Reader_Typ = TagReaderTyp.LF_Reader Then
            frmRFIDDataDlg.lbInfo1.Text = TagName
            frmRFIDDataDlg.TagInfo = TagName
            If MyBTLF.Active = True Then
                frmRFIDDataDlg.lbReaderInfo.Text = MyBTLF.GetVersion
            End If
        End If

        If Reader_Typ = TagReaderTyp.HF_Reader Then
            If fc.HF_Reader_Typ = HFReaderTyp.BT_HF Then
                frmRFIDDataDlg.lbInfo1.Text = "ISO 15693 - RW"
                frmRFIDDataDlg.TagInfo = "ISO 15693 - RW"
            End If
            If fc.HF_Reader_Typ = HFReaderTyp.BT_HF_MF Then
                frmRFIDDataDlg.lbInfo1.Text = "ISO 14443 (Mifare) - RW"
                frmRFIDDataDlg.TagInfo = "ISO 14443 (Mifare) - RW"
            End If
            If RFID.IsActive Then
                RFID.CheckReaderCTS()
                If RFID.GetReaderInfo(0) Then
                    frmRFIDDataDlg.lbReaderInfo.Text = RFID.InfoReader(2)
                End If
            End If
        End If

        If Reader_Typ = TagReaderTyp.UHF_Reader Then
            frmRFIDDataDlg.lbInfo1.Text = "EPC Gen 2"
            frmRFIDDataDlg.TagInfo = "EPC Gen 2"
            If RFID.IsActive Then
                RFID.CheckReaderCTS()
                If RFID.GetReaderInfo(0) Then
                    frmRFIDDataDlg.lbReaderInfo.Text = RFID.InfoReader(2)
                End If
            End If
        End If

        frmRFIDDataDlg.ShowDialog()
        If Not frmRFIDDataDlg Is Nothing Then
            frmRFIDDataDlg.Dispose()
            frmRFIDDataDlg = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 1 shows the wait cursor and 0 restores the default. Any other value leaves the cursor
    ''' unchanged.
    ''' </summary>
    Public Sub SC(ByVal Index As Integer)
        If Index = 0 Then System.Windows.Forms.Cursor.Current = Cursors.Default
        If Index = 1 Then System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    End Sub
    ''' <summary>
    ''' COUNT(VarField1) counts only rows whose VarField1 is not null, so three rows with one null
    ''' VarField1 give 2. It needs conn_bar to be open.
    ''' </summary>
    Public Function GetRecordCount() As Integer
        GetRecordCount = 0
        Dim cmd_select As SqlCeCommand = Nothing
        Dim DataRead As SqlCeDataReader = Nothing

        cmd_select = New SqlCeCommand
        cmd_select.Connection = conn_bar
        cmd_select.CommandText = "SELECT COUNT(VarField1) FROM tblDaten"
        DataRead = cmd_select.ExecuteReader()
        DataRead.Read()
        GetRecordCount = DataRead.GetInt32(0)

        DataRead.Close()
        DataRead.Dispose()
        DataRead = Nothing
        cmd_select.Dispose()
        cmd_select = Nothing
        Return GetRecordCount
    End Function

    ''' <summary>
    ''' Keeps the label and MyBTLF.PowerCheck in step with the checkbox. InitReaderLF sets
    ''' PowerCheck to True on every LF initialization, whatever the checkbox shows.
    ''' </summary>
    Private Sub CheckBox1_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckStateChanged
        If CheckBox1.Checked Then
            lbPowerCheck.Text = "Powercheck = ON"
            MyBTLF.PowerCheck = True
        Else
            lbPowerCheck.Text = "Powercheck = OFF"
            MyBTLF.PowerCheck = False
        End If
    End Sub

    Private Sub SetTagTyp(ByVal Value As String)

    End Sub
    ''' <summary>
    ''' The result of ShowDialog is not used: only a MyResult of 1 together with a
    ''' matching password passes the menu item's text to SetTagTyp. Any other outcome ends in "No
    ''' Change Reader".
    ''' </summary>
    Private Sub LFItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The password dialog is disposed in Finally, so its result and text are copied out
        ' beforehand.
        Dim myPass As New frmPass
        Dim i As Integer
        Dim Password As String = ""
        Try
            myPass.txtPassword.Focus()
            myPass.ShowDialog()
            i = myPass.MyResult

            If (i = 1) Then
                Password = myPass.txtPassword.Text
            End If
        Finally
            If Not myPass Is Nothing Then
                myPass.Dispose()
                myPass = Nothing
            End If
        End Try
        If i = 1 Then
            If Password = "<ADMIN_PASSWORD>" Then
                MsgBox("Change Reader successful")
                SetTagTyp(CType(sender, MenuItem).Text)
                Return
            End If
        End If
        MsgBox("No Change Reader")
    End Sub

    ''' <summary>
    ''' Uses the same password gate and messages as LFItem_Click, passing the clicked menu item's
    ''' text to SetTagTyp.
    ''' </summary>
    Private Sub HFItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myPass As New frmPass
        Dim i As Integer
        Dim Password As String = ""
        Try
            myPass.txtPassword.Focus()
            myPass.ShowDialog()
            i = myPass.MyResult

            If (i = 1) Then
                Password = myPass.txtPassword.Text
            End If
        Finally
            If Not myPass Is Nothing Then
                myPass.Dispose()
                myPass = Nothing
            End If
        End Try
        If i = 1 Then
            If Password = "<ADMIN_PASSWORD>" Then
                MsgBox("Change Reader successful")
                SetTagTyp(CType(sender, MenuItem).Text)
                Return
            End If
        End If
        MsgBox("No Change Reader")
    End Sub


    ''' <summary>
    ''' Keeps only the most recent text reported by RFID; each event overwrites the previous one.
    ''' </summary>
    Private Sub RFID_GetReaderText(ByVal Info_Text As String) Handles RFID.GetReaderText
        errortext = Info_Text
    End Sub

    ''' <summary>
    ''' The menu item stays disabled until InitTimer_Tick re-enables it in its Finally block, so a
    ''' second detection cannot be queued while one is waiting or running.
    ''' </summary>
    Private Sub InitItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InitItem.Click
        InitItem.Enabled = False
        InitTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Only toggles the check mark. PlaySound reads it on each call, and WriteIni saves it when the
    ''' form closes.
    ''' </summary>
    Private Sub SoundItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoundItem.Click
        SoundItem.Checked = Not SoundItem.Checked
    End Sub

    ''' <summary>
    ''' The same password gate as LFItem_Click, for the UHF menu item.
    ''' </summary>
    Private Sub UHFItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myPass As New frmPass
        Dim i As Integer
        Dim Password As String = ""
        Try
            myPass.txtPassword.Focus()
            myPass.ShowDialog()
            i = myPass.MyResult

            If (i = 1) Then
                Password = myPass.txtPassword.Text
            End If
        Finally
            If Not myPass Is Nothing Then
                myPass.Dispose()
                myPass = Nothing
            End If
        End Try
        If i = 1 Then
            If Password = "<ADMIN_PASSWORD>" Then
                MsgBox("Change Reader successful")
                SetTagTyp(CType(sender, MenuItem).Text)
                Return
            End If
        End If
        MsgBox("No Change Reader")
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' Shows the form title with a fixed second line in an information box.
        MsgBox(Me.Text + vbCrLf + "29.04.2011", vbOKOnly + vbInformation)
    End Sub
End Class
