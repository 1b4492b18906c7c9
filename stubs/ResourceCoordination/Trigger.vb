' Stand-in for the handheld's trigger hardware and its SDK (Symbol.ResourceCoordination): the
' keys F1 to F4 stand for TRIGGER1 to TRIGGER4. A key press in any window of the program raises
' Stage1Notify and then Stage2Notify with that trigger, as a trigger press does.

Public Enum TriggerID
    ALL_TRIGGERS = 0
    TRIGGER1 = 1
    TRIGGER2 = 2
    TRIGGER3 = 3
    TRIGGER4 = 4
End Enum

Public Class TriggerDevice
    Friend ID As TriggerID

    Public Sub New(ByVal ID As TriggerID, ByVal Triggers As System.Collections.ArrayList)
        Me.ID = ID
    End Sub
End Class

Public Class TriggerEventArgs
    Inherits EventArgs

    Private mID As TriggerID

    Public Sub New(ByVal ID As TriggerID)
        mID = ID
    End Sub

    Public ReadOnly Property TriggerID() As TriggerID
        Get
            Return mID
        End Get
    End Property
End Class

Public Class Trigger
    Implements IMessageFilter

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const VK_F1 As Integer = &H70
    Private Device As TriggerDevice

    Public Delegate Sub TriggerEventHandler(ByVal sender As Object, ByVal e As TriggerEventArgs)
    Public Event Stage1Notify As TriggerEventHandler
    Public Event Stage2Notify As TriggerEventHandler

    Public Sub New(ByVal Device As TriggerDevice)
        Me.Device = Device
        Application.AddMessageFilter(Me)
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Dim key As Integer = m.WParam.ToInt32 - VK_F1
        If m.Msg <> WM_KEYDOWN Or key < 0 Or key > 3 Then Return False
        Dim e As New TriggerEventArgs(CType(key + 1, TriggerID))
        If Device.ID <> TriggerID.ALL_TRIGGERS And Device.ID <> e.TriggerID Then Return False
        RaiseEvent Stage1Notify(Me, e)
        RaiseEvent Stage2Notify(Me, e)
        Return False
    End Function
End Class
