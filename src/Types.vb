''' <summary>
''' Two enumerations: Richting with four members, Type with three.
''' </summary>
Public Enum Richting
    LINKS
    RECHTS
    BOVEN
    ONDER
End Enum

Public Enum Type
    EASY
    MEDIUM
    STRONG
End Enum
