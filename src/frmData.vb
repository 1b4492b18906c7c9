''' <summary>
''' Shows the record count and the rows of tblDaten; frmRFIDData fills it from its Data menu.
''' </summary>
Public Class frmData

End Class
