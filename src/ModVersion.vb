' Holds the program's version number as a public string constant.
Imports BELDATOR.KSPBAS1
Module ModVersion

    Public Const GC_VerNo As String = "1.0.0"

End Module
