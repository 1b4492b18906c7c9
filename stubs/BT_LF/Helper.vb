' Part of the stand-in for the reader makers' driver library (BT_LF): its reader and tag types.
Namespace Helper
    ''' <summary>The reader types, as frmMain's Reader_Typ numbers them.</summary>
    Public Enum TagReaderTyp
        LF_Reader = 1
        HF_Reader = 2
        UHF_Reader = 3
    End Enum

    ''' <summary>LF tag types, as frmLF numbers them.</summary>
    Public Enum TagTyp
        Manchester_Tag = 1
        Temic_Tag = 3
        TIRIS_TAG = 4
    End Enum
End Namespace
