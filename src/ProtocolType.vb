''' <summary>
''' The protocol of the composer tab selected on the TX Protocol tab.
''' </summary>
Public Enum ProtocolType
    LegacyMR
    BitSequence
    EasyCodeMode
    SetupMode
End Enum
