' EldeBex.define: the parent-application kinds that frmMain.ReadIndex.vb/frmMain.ReadValList.vb compare with geOyaType
' (the same values as mdlMain.genmOyaType: 0 reads Val_Ind, 1 reads Val_IndD).
Namespace Global.EldeBex.define
    Friend Enum eOyaType
        OYA_HOUJIN = 0
        eValloc = 1
    End Enum
End Namespace
