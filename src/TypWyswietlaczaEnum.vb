''' <summary>
''' Supported customer display models, one member per device type or variant.
''' </summary>
Public Enum TypWyswietlaczaEnum
    PT_CD7220
    ELZAB_OM
    ACLAS_CD5240
    ACLAS_CD8
    POSNET_POS
    POSNET_POS_2
    VD1220
End Enum
