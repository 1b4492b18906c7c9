''' <summary>
''' The program's start. Every form reaches the main form through fc.
''' </summary>
Public Module Start
    Public fc As frmMain

    Public Sub Main()
        fc = New frmMain
        Application.Run(fc)
    End Sub
End Module
